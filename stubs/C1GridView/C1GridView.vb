' Stand-in for ComponentOne's C1GridView, which no package registry serves: an ASP.NET GridView
' underneath, with the paging event and arguments that the report page calls.
Namespace C1.Web.Wijmo.Controls.C1GridView

    Public Class C1GridViewPageEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public Sub New(ByVal newPageIndex As Integer)
            Me.NewPageIndex = newPageIndex
        End Sub

        Public ReadOnly Property NewPageIndex As Integer
    End Class

    Public Delegate Sub C1GridViewPageEventHandler(ByVal sender As Object, ByVal e As C1GridViewPageEventArgs)

    Public Class C1GridView
        Inherits System.Web.UI.WebControls.GridView

        Public Shadows Event PageIndexChanging As C1GridViewPageEventHandler

        Protected Overrides Sub OnPageIndexChanging(ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)
            Dim args As New C1GridViewPageEventArgs(e.NewPageIndex)
            RaiseEvent PageIndexChanging(Me, args)
            e.Cancel = args.Cancel
        End Sub
    End Class

End Namespace
