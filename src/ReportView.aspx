<%@ Page AutoEventWireup="true" Inherits="BrivaLia.ReportView" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>ReportView</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager" runat="server" />
        <asp:UpdatePanel ID="ResultPanel" runat="server">
            <ContentTemplate>
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:Button ID="SaveButton" runat="server" Text="保存" />
        <asp:Button ID="客户查询" runat="server" Text="客户查询" />
    </form>
</body>
</html>
