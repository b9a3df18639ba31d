' Builds a data-entry page at runtime from cached metadata rows selected by a datum name read from
' the request, runs lookup queries to fill it, and saves its input as a new table row. Page_Load
' reads four request values and calls BuildControls, which adds a caption and an input control for
' each flagged metadata row, then a paged grid. On the first request, and whenever a dynamic
' control changes, SearchDatum takes field-authority rows, has BuildSqlText turn each into
' parameterized SQL, and either binds the grid or pushes first-row values into the matching
' controls. SaveButton_Click inserts the flagged controls' values through DbSave, then
' ClearTextBox resets the inputs. drRight and sqlParameters are shared page fields, and
' AppData.Connection is opened before and closed after each command.
Imports System.Data.SqlClient
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports C1.Web.Wijmo.Controls.C1GridView

Partial Public Class ReportView
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filter value for every metadata selection on this page; set in Page_Load before
    ''' BuildControls runs, so every later method sees the same datum.
    ''' </summary>
    Dim sDatumName As String
    Dim sIdFieldName As String
    Dim sAllowedFunction1 As String
    Dim sTableDefine As String
    ''' <summary>
    ''' Table name placed directly after INSERT INTO in the statement DbSave builds; taken from the
    ''' request in Page_Load.
    ''' </summary>
    Dim sUploadFunction As String
    Dim sConnection As String
    Dim bIsAdmin As Boolean
    Dim bHasAllowedFunction1 As Boolean
    ''' <summary>
    ''' Metadata rows for the current datum. Each method selects them again before use, so none
    ''' depends on another having filled this field first.
    ''' </summary>
    Dim drRight() As DataRow
    ''' <summary>
    ''' Rows that drive SearchDatum. Which rows are selected depends on the channel; a channel other
    ''' than 1 or 4 leaves whatever an earlier call stored here.
    ''' </summary>
    Dim drFieldauth() As DataRow
    ''' <summary>
    ''' Rebuilt by every BuildSqlText call and attached by SearchDatum to the select command built
    ''' from that same text, so the two must run as a pair for each query.
    ''' </summary>
    Dim sqlParameters As List(Of SqlParameter)

#Region " Page_Load"

    ''' <summary>
    ''' Runs on every request, postbacks included. The dynamic controls are recreated each time so
    ''' ASP.NET can restore their posted values and raise their change events.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try
            ' The connection object is created only while AppData.Connection is still Nothing.
            ' Later requests reuse it, and each command opens and closes it around its own work.
            If AppData.Connection Is Nothing Then
                Dim connectionString As String = SingletonHolder05.Invoke(SingletonHolder04.Invoke(SingletonHolder03.Invoke(SingletonHolder03.Instance), StaticHolder.ev("hg{}"), SingletonHolder04.Instance), SingletonHolder05.ConnectionString)
                ' A second configured value is read through the same call chain under a different
                ' key and stored in AppData.CommandText.
                AppData.CommandText = SingletonHolder05.Invoke(SingletonHolder04.Invoke(SingletonHolder03.Invoke(SingletonHolder03.Instance), StaticHolder.ev("jv{"), SingletonHolder04.Instance), SingletonHolder05.ConnectionString)
                AppData.Connection = SingletonHolder06.Invoke(connectionString, SingletonHolder06.Instance)
            End If

            ' Four request values are read through the same chain, each under its own key.
            ' sDatumName must be set here before BuildControls, because every metadata selection
            ' filters on it.
            sDatumName = SingletonHolder08.Invoke(SingletonHolder07.Invoke(Request, SingletonHolder07.Instance), StaticHolder.ev("mv{"), SingletonHolder08.Instance)
            sAllowedFunction1 = SingletonHolder08.Invoke(SingletonHolder07.Invoke(Request, SingletonHolder07.Instance), StaticHolder.ev("kfoz"), SingletonHolder08.Instance)
            sTableDefine = SingletonHolder08.Invoke(SingletonHolder07.Invoke(Request, SingletonHolder07.Instance), StaticHolder.ev("rp{z"), SingletonHolder08.Instance)
            sIdFieldName = SingletonHolder08.Invoke(SingletonHolder07.Invoke(Request, SingletonHolder07.Instance), StaticHolder.ev("v{"), SingletonHolder08.Instance)
            BuildControls()

        Catch ex As Exception
            ' The exception message goes through AppData.ToScriptText before it is joined into the
            ' script text registered on the page.
            Dim message As String = AppData.ToScriptText(SingletonHolder05.Invoke(ex, SingletonHolder05.Message))
            SingletonHolder12.Invoke(ClientScript, ClientScript.GetType(), StaticHolder.ev("RFL\MVOK" & ChrW(14)), StaticHolder.ev(ChrW(3) & "L\MVOK" & ChrW(1) & "t}zMMPMrLX" & ChrW(23) & ChrW(24)) & message & StaticHolder.ev(""), SingletonHolder12.Instance)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Adds one caption and one input per metadata row whose flag is 1. Type codes 0 and 5 with
    ''' size 27 or more get a DropDownList; every other flagged row gets a TextBox. For example,
    ''' type 5 with size 30 gives a list, type 0 with size 10 gives a text box, and type 1 of any
    ''' size gives a text box. Control IDs are the rows' field names, which DbSave, ClearTextBox and
    ''' BuildSqlText later look up with FindControl.
    ''' </summary>
    Private Sub BuildControls()
        Try
            ' The selection filter is sDatumName wrapped in constant text on both sides, so only
            ' rows for this datum are returned.
            drRight = SingletonHolder33.Invoke(SingletonHolder29.Invoke(SingletonHolder16.Invoke(AppData.CachedData, SingletonHolder16.Instance), StaticHolder.ev("lfl`ivzh`k~}szyvzs{"), SingletonHolder29.Instance), StaticHolder.ev("") & sDatumName & StaticHolder.ev(ChrW(24)), SingletonHolder33.Instance)
            Dim container As Control = SingletonHolder38.Invoke(ResultPanel, SingletonHolder38.Instance)

            ' An empty selection adds no field controls, but the grid is still added after the
            ' loop.
            For i As Integer = 0 To drRight.Count - 1
                ' CInt fails on a missing or non-numeric value. Control then jumps to the Catch,
                ' so the rest of the controls and the grid are not added on that request.
                Dim flagValue As Integer = CInt(SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("k~}szkfoz"), SingletonHolder31.RowItem))
                Dim typeCode As Integer = CInt(SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("{~k~kfozv{"), SingletonHolder31.RowItem))
                Dim controlName As String = SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("yvzs{q~rz"), SingletonHolder31.RowItem).ToString()
                Dim sizeValue As Integer = CInt(SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("{vrv{"), SingletonHolder31.RowItem))

                If flagValue = 1 Then
                    Dim caption As New Label()
                    caption.Text = AppData.ToText(SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("yvzs{~sv~l"), SingletonHolder31.RowItem))
                    container.Controls.Add(caption)

                    ' Or evaluates both sides, which does no harm here. Size 27 is the dividing
                    ' line that ClearTextBox also uses when it chooses which control type to cast
                    ' to.
                    If (typeCode = 0 Or typeCode = 5) AndAlso sizeValue >= 27 Then
                        Dim listControl As DropDownList = SingletonHolder48.Invoke(SingletonHolder48.Instance)
                        listControl.ID = controlName
                        listControl.AutoPostBack = True
                        ' AutoPostBack together with this handler makes any change post back and
                        ' re-run SearchDatum on channel 4.
                        AddHandler listControl.SelectedIndexChanged, AddressOf DynamicControl_Changed
                        container.Controls.Add(listControl)
                    Else
                        Dim editBox As TextBox = SingletonHolder40.Invoke(SingletonHolder40.Instance)
                        editBox.ID = controlName
                        editBox.AutoPostBack = True
                        AddHandler editBox.TextChanged, AddressOf DynamicControl_Changed
                        container.Controls.Add(editBox)
                    End If
                End If
            Next

            ' The grid is added after all field controls. Its ID is the constant that SearchDatum
            ' uses to find it again through form1.FindControl.
            Dim grid As New C1GridView()
            grid.ID = StaticHolder.ev("")
            grid.AllowPaging = True
            AddHandler grid.PageIndexChanging, AddressOf OnGridPageIndexChanging
            container.Controls.Add(grid)

            ' The initial search runs only on the first request. After that the grid keeps its
            ' data through ViewState, and searches run from DynamicControl_Changed.
            If Not IsPostBack Then
                SearchDatum(1, "")
            End If

        Catch ex As Exception
            Dim message As String = AppData.ToScriptText(SingletonHolder05.Invoke(ex, SingletonHolder05.Message))
            SingletonHolder15.Invoke(ResultPanel, Me.GetType(), StaticHolder.ev("RFL\MVOK" & ChrW(14)), StaticHolder.ev("t}zMMPMrLX" & ChrW(23) & ChrW(24)) & message & StaticHolder.ev(""), True, SingletonHolder15.Instance)
        End Try
    End Sub


    ''' <summary>
    ''' DbSave shows its own failures on the client, so nothing else is done with the returned text
    ''' here.
    ''' </summary>
    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Dim errString As String
        errString = DbSave()
    End Sub

    Private Function DbSave() As String
        Try
            drRight = SingletonHolder33.Invoke(SingletonHolder29.Invoke(SingletonHolder16.Invoke(AppData.CachedData, SingletonHolder16.Instance), StaticHolder.ev("lfl`ivzh`k~}szyvzs{"), SingletonHolder29.Instance), StaticHolder.ev("") & sDatumName & StaticHolder.ev(ChrW(24)), SingletonHolder33.Instance)
            Dim command As SqlCommand = SingletonHolder24.Invoke("", AppData.Connection, SingletonHolder24.Instance)
            Dim columnNames As New List(Of String)
            Dim parameterNames As New List(Of String)

            For i As Integer = 0 To drRight.Count - 1
                If CInt(SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("k~}szkfoz"), SingletonHolder31.RowItem)) = 1 Then
                    Dim fieldName As Object = SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("yvzs{q~rz"), SingletonHolder31.RowItem)
                    ' The control is found through form1 by the field name, so it must be
                    ' reachable from form1 under the ID that BuildControls gave it.
                    Dim controlValue As String = CStr(SingletonHolder84.Invoke(form1.FindControl(CStr(fieldName)), Nothing, StaticHolder.ev("kZGK"), New Object() {}, Nothing, Nothing, Nothing, SingletonHolder84.Instance))
                    ' The index comes from the count of names added so far, so the numbers stay
                    ' consecutive even when rows in between are skipped.
                    Dim parameterName As String = "@p" & parameterNames.Count
                    command.Parameters.AddWithValue(parameterName, controlValue)
                    columnNames.Add(CStr(fieldName))
                    parameterNames.Add(parameterName)
                End If
            Next

            command.CommandText = "INSERT INTO " & sTableDefine & " (" & String.Join(", ", columnNames) & ") VALUES (" & String.Join(", ", parameterNames) & ")"
            ' The open call runs only when the state reads Closed, so a connection that is already
            ' open is reused as it stands.
            If SingletonHolder19.Invoke(AppData.Connection, SingletonHolder19.Instance) = ConnectionState.Closed Then
                SingletonHolder20.Invoke(AppData.Connection, SingletonHolder20.Open)
            End If
            command.ExecuteNonQuery()
            SingletonHolder20.Invoke(AppData.Connection, SingletonHolder20.Close)

            ' Inputs are cleared only after the insert has run without throwing.
            ClearTextBox()
            Return ""

        Catch ex As Exception
            Dim message As String = AppData.ToScriptText(SingletonHolder05.Invoke(ex, SingletonHolder05.Message))
            SingletonHolder15.Invoke(ResultPanel, Me.GetType(), StaticHolder.ev("RFL\MVOK" & ChrW(14)), StaticHolder.ev("t}zMMPMrLX" & ChrW(23) & ChrW(24)) & message & StaticHolder.ev(""), True, SingletonHolder15.Instance)
            Return message
        End Try
    End Function

    ''' <summary>
    ''' Resets the input of each flagged row that is not read-only. Type codes 0 and 5 follow the
    ''' size-27 rule from BuildControls: below 27 the text box is set, and at 27 or more the list is
    ''' moved back to index 0. Codes 1, 2 and 3 reset a text box, and any other code is left alone.
    ''' CType on a control of another type throws, which ends the loop in the Catch.
    ''' </summary>
    Private Sub ClearTextBox()

        Try
            drRight = SingletonHolder33.Invoke(SingletonHolder29.Invoke(SingletonHolder16.Invoke(AppData.CachedData, SingletonHolder16.Instance), StaticHolder.ev("lfl`ivzh`k~}szyvzs{"), SingletonHolder29.Instance), StaticHolder.ev("") & sDatumName & StaticHolder.ev(ChrW(24)), SingletonHolder33.Instance)

            For i As Integer = 0 To drRight.Count - 1
                Dim flagValue As Integer = CInt(SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("k~}szkfoz"), SingletonHolder31.RowItem))
                Dim typeCode As Integer = CInt(SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("{~k~kfozv{"), SingletonHolder31.RowItem))
                Dim controlName As String = SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("yvzs{q~rz"), SingletonHolder31.RowItem).ToString()
                ' CBool fails on a missing value, which also ends the loop early.
                Dim isReadOnly As Boolean = CBool(SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("vlqpk|sz~m"), SingletonHolder31.RowItem))
                Dim sizeValue As Integer = CInt(SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("{vrv{"), SingletonHolder31.RowItem))

                If flagValue = 1 Then
                    If typeCode = 0 Or typeCode = 5 Then
                        If sizeValue < 27 Then
                            ' Lookup goes through the page rather than form1. A Nothing result is
                            ' skipped by the check that follows.
                            Dim editBox As TextBox = CType(Me.FindControl(controlName), TextBox)
                            If editBox IsNot Nothing AndAlso Not isReadOnly Then
                                SingletonHolder28.Invoke(editBox, StaticHolder.ev(""), SingletonHolder28.SetText)
                            End If
                        Else
                            Dim listControl As DropDownList = CType(Me.FindControl(controlName), DropDownList)
                            If listControl IsNot Nothing Then
                                If Not isReadOnly Then
                                    SingletonHolder45.Invoke(listControl, 0, SingletonHolder45.SetSelectedIndex)
                                End If
                            End If
                        End If
                    ElseIf typeCode = 1 Or typeCode = 2 Then
                        Dim editBox As TextBox = CType(Me.FindControl(controlName), TextBox)
                        If editBox IsNot Nothing Then
                            If Not isReadOnly Then
                                SingletonHolder28.Invoke(editBox, StaticHolder.ev(""), SingletonHolder28.SetText)
                            End If
                        End If
                    ElseIf typeCode = 3 Then
                        Dim editBox As TextBox = CType(Me.FindControl(controlName), TextBox)
                        If editBox IsNot Nothing AndAlso Not isReadOnly Then
                            SingletonHolder28.Invoke(editBox, StaticHolder.ev(""), SingletonHolder28.SetText)
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            Dim message As String = AppData.ToScriptText(SingletonHolder05.Invoke(ex, SingletonHolder05.Message))
            SingletonHolder15.Invoke(ResultPanel, Me.GetType(), StaticHolder.ev("RFL\MVOK" & ChrW(14)), StaticHolder.ev("t}zMMPMrLX" & ChrW(23) & ChrW(24)) & message & StaticHolder.ev(""), True, SingletonHolder15.Instance)
        End Try

    End Sub

    ''' <summary>
    ''' Channel 1 selects field-authority rows by datum name alone. Channel 4 selects them by datum
    ''' name and ikCode together. For each row, the source field and table text is turned into SQL
    ''' by BuildSqlText and run. The result then either binds the grid or fills the controls whose
    ''' IDs appear in the column names. If drFieldauth is still Nothing, Count throws and the Catch
    ''' reports it.
    ''' </summary>
    Private Sub SearchDatum(ByVal channel As Integer, ByVal ikCode As String)
        Try
            If channel = 1 Then
                drFieldauth = SingletonHolder33.Invoke(SingletonHolder29.Invoke(SingletonHolder16.Invoke(AppData.CachedData, SingletonHolder16.Instance), StaticHolder.ev("lfl`ypmrjs~"), SingletonHolder29.Instance), StaticHolder.ev("mv{" & ChrW(2) & ChrW(24)) & sDatumName & StaticHolder.ev(""), SingletonHolder33.Instance)
            ElseIf channel = 4 Then
                drFieldauth = SingletonHolder33.Invoke(SingletonHolder29.Invoke(SingletonHolder16.Invoke(AppData.CachedData, SingletonHolder16.Instance), StaticHolder.ev(""), SingletonHolder29.Instance), StaticHolder.ev("") & sDatumName & StaticHolder.ev("") & ikCode & StaticHolder.ev(ChrW(24)), SingletonHolder33.Instance)
            End If

            For i As Integer = 0 To drFieldauth.Count - 1
                Dim sourceField As String = CStr(SingletonHolder31.Invoke(drFieldauth(i), StaticHolder.ev("ypmrjs~|pqkzqk"), SingletonHolder31.RowItem))
                Dim sourceTable As String = CStr(SingletonHolder31.Invoke(drFieldauth(i), StaticHolder.ev(""), SingletonHolder31.RowItem))
                Dim isGrid As Boolean = CBool(SingletonHolder31.Invoke(drFieldauth(i), StaticHolder.ev("vlyvss{zk~vs"), SingletonHolder31.RowItem))

                ' The field and table text are joined with a constant separator, and BuildSqlText
                ' rewrites the result. That call also refills sqlParameters for the command built
                ' just below.
                AppData.SqlText = BuildSqlText(AppData.ToText(sourceField) & StaticHolder.ev(ChrW(31)) & AppData.ToText(sourceTable)) & StaticHolder.ev(ChrW(4))

                If AppData.SqlText <> StaticHolder.ev("") Then
                    If SingletonHolder19.Invoke(AppData.Connection, SingletonHolder19.Instance) = ConnectionState.Closed Then
                        SingletonHolder20.Invoke(AppData.Connection, SingletonHolder20.Open)
                    End If

                    ' A new adapter and DataSet are made for each field-authority row. The
                    ' parameters added here are new SqlParameter objects from this iteration's
                    ' BuildSqlText call, which matters because ADO.NET lets a parameter belong to
                    ' only one command's collection at a time.
                    Dim adapter As SqlDataAdapter = SingletonHolder23.Invoke(SingletonHolder23.Instance)
                    Dim resultSet As DataSet = SingletonHolder73.Invoke(SingletonHolder73.Instance)
                    SingletonHolder25.Invoke(adapter, SingletonHolder24.Invoke(AppData.SqlText, AppData.Connection, SingletonHolder24.Instance), SingletonHolder25.Instance)
                    adapter.SelectCommand.Parameters.AddRange(sqlParameters.ToArray())
                    SingletonHolder26.Invoke(adapter, resultSet, SingletonHolder26.Instance)
                    SingletonHolder20.Invoke(AppData.Connection, SingletonHolder20.Close)

                    ' Only the first table of the filled DataSet is used.
                    Dim resultTable As DataTable = SingletonHolder27.Invoke(SingletonHolder16.Invoke(resultSet, SingletonHolder16.Instance), 0, SingletonHolder27.Instance)

                    If isGrid Then
                        Dim grid As C1GridView = CType(form1.FindControl(StaticHolder.ev("")), C1GridView)
                        If grid IsNot Nothing Then
                            ' drRight is selected again here because its field names and captions
                            ' drive the column renaming below.
                            drRight = SingletonHolder33.Invoke(SingletonHolder29.Invoke(SingletonHolder16.Invoke(AppData.CachedData, SingletonHolder16.Instance), StaticHolder.ev("lfl`ivzh`k~}szyvzs{"), SingletonHolder29.Instance), StaticHolder.ev("") & sDatumName & StaticHolder.ev(ChrW(24)), SingletonHolder33.Instance)
                            SingletonHolder59.Invoke(grid, resultTable, SingletonHolder59.Instance)
                            ' The table is saved in ViewState so OnGridPageIndexChanging can
                            ' rebind each page without running the query again.
                            SingletonHolder70.Invoke(Me.ViewState, StaticHolder.ev("{zk~vsl"), resultTable, SingletonHolder70.Instance)

                            ' Each column is visited once for every metadata row, so a column's
                            ' name can be rewritten several times. Each pass works on the name
                            ' left by the previous pass, so row order decides the final header.
                            ' Two rows and three columns make twelve rewrite calls.
                            For j As Integer = 0 To drRight.Count - 1
                                For k As Integer = 0 To SingletonHolder17.Invoke(SingletonHolder52.Invoke(resultTable, SingletonHolder52.Instance), SingletonHolder17.CollectionCount) - 1
                                    Dim column As DataColumn
                                    Dim columnText As String
                                    Dim labelRow As DataRow
                                    Dim arguments As Object()
                                    Dim copyBack As Boolean()
                                    Dim result As Object

                                    column = SingletonHolder74.Invoke(SingletonHolder52.Invoke(resultTable, SingletonHolder52.Instance), k, SingletonHolder74.Instance)
                                    columnText = SingletonHolder05.Invoke(SingletonHolder74.Invoke(SingletonHolder52.Invoke(resultTable, SingletonHolder52.Instance), k, SingletonHolder74.Instance), SingletonHolder05.ColumnName)
                                    labelRow = drRight(j)
                                    arguments = New Object() {SingletonHolder31.Invoke(drRight(j), StaticHolder.ev("yvzs{q~rz"), SingletonHolder31.RowItem) & StaticHolder.ev("Gyq"), SingletonHolder31.Invoke(labelRow, StaticHolder.ev("yvzs{~sv~l"), SingletonHolder31.RowItem)}
                                    copyBack = New Boolean() {False, True}
                                    ' The column name is rewritten by a late-bound call whose
                                    ' arguments are the field name plus a constant suffix and the
                                    ' row's caption. The text returned becomes the new column
                                    ' name.
                                    result = SingletonHolder84.Invoke(columnText, Nothing, StaticHolder.ev("mZOS^\Z"), arguments, Nothing, Nothing, copyBack, SingletonHolder84.Instance)
                                    ' When the second copy-back flag is still set after the call,
                                    ' the value left in arguments(1) is written back into the
                                    ' caption column of that metadata row.
                                    If copyBack(1) Then
                                        SingletonHolder85.Invoke(labelRow, StaticHolder.ev("yvzs{~sv~l"), arguments(1), SingletonHolder85.Instance)
                                    End If
                                    SingletonHolder28.Invoke(column, CStr(result), SingletonHolder28.SetColumnName)

                                    ' A second pass does the same with a different suffix, so both
                                    ' spellings of a field's column are renamed.
                                    column = SingletonHolder74.Invoke(SingletonHolder52.Invoke(resultTable, SingletonHolder52.Instance), k, SingletonHolder74.Instance)
                                    columnText = SingletonHolder05.Invoke(SingletonHolder74.Invoke(SingletonHolder52.Invoke(resultTable, SingletonHolder52.Instance), k, SingletonHolder74.Instance), SingletonHolder05.ColumnName)
                                    labelRow = drRight(j)
                                    arguments = New Object() {SingletonHolder31.Invoke(drRight(j), StaticHolder.ev("yvzs{q~rz"), SingletonHolder31.RowItem) & StaticHolder.ev("Gys"), SingletonHolder31.Invoke(labelRow, StaticHolder.ev("yvzs{~sv~l"), SingletonHolder31.RowItem)}
                                    copyBack = New Boolean() {False, True}
                                    result = SingletonHolder84.Invoke(columnText, Nothing, StaticHolder.ev("mZOS^\Z"), arguments, Nothing, Nothing, copyBack, SingletonHolder84.Instance)
                                    If copyBack(1) Then
                                        SingletonHolder85.Invoke(labelRow, StaticHolder.ev("yvzs{~sv~l"), arguments(1), SingletonHolder85.Instance)
                                    End If
                                    SingletonHolder28.Invoke(column, CStr(result), SingletonHolder28.SetColumnName)
                                Next
                            Next

                            ' Binding happens after the renaming, so the grid shows the rewritten
                            ' names.
                            SingletonHolder20.Invoke(grid, SingletonHolder20.DataBind)
                        End If
                    Else
                        For k As Integer = 0 To SingletonHolder17.Invoke(SingletonHolder52.Invoke(resultTable, SingletonHolder52.Instance), SingletonHolder17.CollectionCount) - 1
                            Dim columnName As String = SingletonHolder05.Invoke(SingletonHolder74.Invoke(SingletonHolder52.Invoke(resultTable, SingletonHolder52.Instance), k, SingletonHolder74.Instance), SingletonHolder05.ColumnName)
                            ' The column name is split on "x". The first piece is the control ID
                            ' and the second is the mode. "Namex1" gives control "Name" with mode
                            ' "1". A name with no "x" makes nameParts(1) throw, and the Catch then
                            ' ends the whole search.
                            Dim nameParts As String() = SingletonHolder75.Invoke(columnName, New Char() {"x"c}, SingletonHolder75.Instance)
                            Dim controlId As String = nameParts(0)
                            Dim controlMode As String = nameParts(1)
                            Dim target As Object = form1.FindControl(controlId)

                            ' Only the first result row feeds the controls, and only when there is
                            ' at least one row.
                            If SingletonHolder17.Invoke(SingletonHolder76.Invoke(resultTable, SingletonHolder76.Instance), SingletonHolder17.RowCount) > 0 Then
                                Dim fieldValue As Object = SingletonHolder31.Invoke(SingletonHolder77.Invoke(SingletonHolder76.Invoke(resultTable, SingletonHolder76.Instance), 0, SingletonHolder77.Instance), columnName, SingletonHolder31.RowItem)

                                If target IsNot Nothing Then
                                    If controlMode = StaticHolder.ev("yq") Then
                                        ' The column's first-row value is assigned to a property
                                        ' of the target through a late-bound set.
                                        SingletonHolder47.Invoke(target, Nothing, StaticHolder.ev("kZGK"), New Object() {fieldValue}, Nothing, Nothing, SingletonHolder47.Instance)

                                    ElseIf controlMode = StaticHolder.ev("ys") Then
                                        SingletonHolder47.Invoke(target, Nothing, StaticHolder.ev("kZGK"), New Object() {fieldValue}, Nothing, Nothing, SingletonHolder47.Instance)
                                        ' This mode also sets two more properties: one to a new
                                        ' object from SingletonHolder46 and one to False.
                                        SingletonHolder47.Invoke(target, Nothing, StaticHolder.ev("}^\T|PSPM"), New Object() {SingletonHolder46.Invoke(SingletonHolder46.Instance)}, Nothing, Nothing, SingletonHolder47.Instance)
                                        SingletonHolder47.Invoke(target, Nothing, StaticHolder.ev("zQ^]SZ["), New Object() {False}, Nothing, Nothing, SingletonHolder47.Instance)

                                    ElseIf controlMode = StaticHolder.ev("~q") OrElse controlMode = StaticHolder.ev("~s") Then
                                        ' Lookup modes run the first-row value itself as SQL on
                                        ' the same adapter. No parameters are attached to this new
                                        ' command.
                                        If SingletonHolder19.Invoke(AppData.Connection, SingletonHolder19.Instance) = ConnectionState.Closed Then
                                            SingletonHolder20.Invoke(AppData.Connection, SingletonHolder20.Open)
                                        End If

                                        Dim lookupSet As DataSet = SingletonHolder73.Invoke(SingletonHolder73.Instance)
                                        AppData.SqlText = CStr(StaticHolder.ev("") & fieldValue)
                                        SingletonHolder25.Invoke(adapter, SingletonHolder24.Invoke(AppData.SqlText, AppData.Connection, SingletonHolder24.Instance), SingletonHolder25.Instance)
                                        SingletonHolder26.Invoke(adapter, lookupSet, SingletonHolder26.Instance)
                                        SingletonHolder20.Invoke(AppData.Connection, SingletonHolder20.Close)

                                        ' The lookup feeds the target only when it returns a table
                                        ' with a row. The value comes from column index 1, so the
                                        ' lookup query must return at least two columns.
                                        If SingletonHolder17.Invoke(SingletonHolder16.Invoke(lookupSet, SingletonHolder16.Instance), SingletonHolder17.CollectionCount) > 0 AndAlso SingletonHolder17.Invoke(SingletonHolder76.Invoke(SingletonHolder27.Invoke(SingletonHolder16.Invoke(lookupSet, SingletonHolder16.Instance), 0, SingletonHolder27.Instance), SingletonHolder76.Instance), SingletonHolder17.RowCount) > 0 Then
                                            SingletonHolder47.Invoke(target, Nothing, StaticHolder.ev("kZGK"), New Object() {SingletonHolder79.Invoke(SingletonHolder77.Invoke(SingletonHolder76.Invoke(SingletonHolder27.Invoke(SingletonHolder16.Invoke(lookupSet, SingletonHolder16.Instance), 0, SingletonHolder27.Instance), SingletonHolder76.Instance), 0, SingletonHolder77.Instance), 1, SingletonHolder79.Instance)}, Nothing, Nothing, SingletonHolder47.Instance)
                                        End If

                                        If controlMode = StaticHolder.ev("~s") Then
                                            SingletonHolder47.Invoke(target, Nothing, StaticHolder.ev("}^\T|PSPM"), New Object() {SingletonHolder46.Invoke(SingletonHolder46.Instance)}, Nothing, Nothing, SingletonHolder47.Instance)
                                            SingletonHolder47.Invoke(target, Nothing, StaticHolder.ev("zQ^]SZ["), New Object() {False}, Nothing, Nothing, SingletonHolder47.Instance)
                                        End If

                                        lookupSet = Nothing

                                    ElseIf controlMode = StaticHolder.ev("|q") OrElse controlMode = StaticHolder.ev("|s") Then
                                        ' The target's position in the panel is saved before it is
                                        ' removed, so the new list can be inserted at the same
                                        ' spot and the layout order stays the same.
                                        Dim controlIndex As Integer = SingletonHolder80.Invoke(SingletonHolder38.Invoke(ResultPanel, SingletonHolder38.Instance).Controls, CType(target, Control), SingletonHolder80.Instance)
                                        SingletonHolder39.Invoke(SingletonHolder38.Invoke(ResultPanel, SingletonHolder38.Instance).Controls, CType(target, Control), SingletonHolder39.Instance)

                                        Dim listControl As DropDownList = SingletonHolder48.Invoke(SingletonHolder48.Instance)
                                        listControl.ID = controlId

                                        ' One item is added per result row, taken from this
                                        ' column. Three result rows give a list with three items.
                                        For r As Integer = 0 To SingletonHolder17.Invoke(SingletonHolder76.Invoke(resultTable, SingletonHolder76.Instance), SingletonHolder17.RowCount) - 1
                                            Dim item As ListItem = SingletonHolder81.Invoke(SingletonHolder81.Instance)
                                            SingletonHolder28.Invoke(item, CStr(SingletonHolder31.Invoke(SingletonHolder77.Invoke(SingletonHolder76.Invoke(resultTable, SingletonHolder76.Instance), r, SingletonHolder77.Instance), columnName, SingletonHolder31.RowItem)), SingletonHolder28.SetItemText)
                                            SingletonHolder82.Invoke(SingletonHolder49.Invoke(listControl, SingletonHolder49.Instance), item, SingletonHolder82.Instance)
                                        Next

                                        SingletonHolder83.Invoke(SingletonHolder38.Invoke(ResultPanel, SingletonHolder38.Instance).Controls, controlIndex, listControl, SingletonHolder83.Instance)
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next

        Catch ex As Exception
            Dim message As String = AppData.ToScriptText(SingletonHolder05.Invoke(ex, SingletonHolder05.Message))
            SingletonHolder15.Invoke(ResultPanel, Me.GetType(), StaticHolder.ev("RFL\MVOK" & ChrW(14)), StaticHolder.ev("t}zMMPMrLX" & ChrW(23) & ChrW(24)) & message & StaticHolder.ev(""), True, SingletonHolder15.Instance)
        End Try

    End Sub

    ''' <summary>
    ''' Resets sqlParameters, then rewrites sqlText once for each metadata row. Four rewrites turn
    ''' table-qualified and bare references to a field into one common form. For a flagged row, that
    ''' form is then replaced by the next parameter name, and the control's current text is stored
    ''' as that parameter's value. Later substitutions adjust the characters around the parameter.
    ''' The returned text is valid only with the parameters built in the same call.
    ''' </summary>
    Private Function BuildSqlText(ByVal sqlText As String) As String
        Dim result As String = sqlText
        sqlParameters = New List(Of SqlParameter)

        drRight = SingletonHolder33.Invoke(SingletonHolder29.Invoke(SingletonHolder16.Invoke(AppData.CachedData, SingletonHolder16.Instance), StaticHolder.ev("lfl`ivzh`k~}szyvzs{"), SingletonHolder29.Instance), StaticHolder.ev("") & sDatumName & StaticHolder.ev(ChrW(24)), SingletonHolder33.Instance)

        For i As Integer = 0 To drRight.Count - 1
            Dim fieldName As Object = SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("yvzs{q~rz"), SingletonHolder31.RowItem)
            Dim tableName As Object = SingletonHolder31.Invoke(drRight(i), StaticHolder.ev(""), SingletonHolder31.RowItem)
            Dim flagValue As Object = SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("k~}szkfoz"), SingletonHolder31.RowItem)
            Dim typeCode As Object = SingletonHolder31.Invoke(drRight(i), StaticHolder.ev("{~k~kfozv{"), SingletonHolder31.RowItem)

            ' Each rewrite works on the text left by the one before it, so the order of these four
            ' calls matters.
            result = CStr(SingletonHolder84.Invoke(result, Nothing, StaticHolder.ev("mZOS^\Z"), New Object() {StaticHolder.ev("") & fieldName & StaticHolder.ev("bG"), fieldName & StaticHolder.ev("G")}, Nothing, Nothing, Nothing, SingletonHolder84.Instance))
            result = CStr(SingletonHolder84.Invoke(result, Nothing, StaticHolder.ev("mZOS^\Z"), New Object() {StaticHolder.ev("") & tableName & StaticHolder.ev("b" & ChrW(17) & "d") & fieldName & StaticHolder.ev("bG"), fieldName & StaticHolder.ev("G")}, Nothing, Nothing, Nothing, SingletonHolder84.Instance))
            result = CStr(SingletonHolder84.Invoke(result, Nothing, StaticHolder.ev("mZOS^\Z"), New Object() {StaticHolder.ev("") & tableName & StaticHolder.ev(ChrW(17)) & fieldName & StaticHolder.ev("G"), fieldName & StaticHolder.ev("G")}, Nothing, Nothing, Nothing, SingletonHolder84.Instance))
            result = CStr(SingletonHolder84.Invoke(result, Nothing, StaticHolder.ev("mZOS^\Z"), New Object() {StaticHolder.ev("") & tableName & StaticHolder.ev(ChrW(17)) & fieldName & StaticHolder.ev(""), StaticHolder.ev("") & fieldName & StaticHolder.ev("b")}, Nothing, Nothing, Nothing, SingletonHolder84.Instance))

            If flagValue = 1 Then
                Dim controlValue As String = CStr(SingletonHolder84.Invoke(form1.FindControl(CStr(fieldName)), Nothing, StaticHolder.ev("kZGK"), New Object() {}, Nothing, Nothing, Nothing, SingletonHolder84.Instance))
                ' Parameters are numbered in the order of flagged rows. If rows 1 and 3 are
                ' flagged, they get @p0 and @p1.
                Dim parameterName As String = "@p" & sqlParameters.Count

                If typeCode = 1 OrElse typeCode = 2 Then
                    ' For type codes 1 and 2, an empty control value is sent as "0" rather than as
                    ' an empty string.
                    If controlValue = StaticHolder.ev("") Then
                        controlValue = CStr(0)
                    End If
                    result = SingletonHolder10.Invoke(result, CStr(StaticHolder.ev("") & tableName & StaticHolder.ev("b" & ChrW(17) & "d") & fieldName & StaticHolder.ev("b")), parameterName, SingletonHolder10.Instance)
                    result = SingletonHolder10.Invoke(result, CStr(StaticHolder.ev("") & fieldName & StaticHolder.ev("b")), parameterName, SingletonHolder10.Instance)
                Else
                    ' All other type codes get the parameter name wrapped in constant delimiter
                    ' text instead of standing bare.
                    result = SingletonHolder10.Invoke(result, CStr(StaticHolder.ev("") & tableName & StaticHolder.ev("b" & ChrW(17) & "d") & fieldName & StaticHolder.ev("b")), StaticHolder.ev(ChrW(24)) & parameterName & StaticHolder.ev(ChrW(24)), SingletonHolder10.Instance)
                    result = SingletonHolder10.Invoke(result, CStr(StaticHolder.ev("") & fieldName & StaticHolder.ev("b")), StaticHolder.ev(ChrW(24)) & parameterName & StaticHolder.ev(ChrW(24)), SingletonHolder10.Instance)
                End If
                ' The value is always passed as a String, so its SQL type is inferred from a
                ' string value.
                sqlParameters.Add(New SqlParameter(parameterName, controlValue))

                ' These five substitutions each work on the previous output and rewrite the
                ' delimiter text around the parameter name, so their order decides the final shape
                ' of the text.
                result = SingletonHolder10.Invoke(result, parameterName & StaticHolder.ev(ChrW(24) & ChrW(26)), StaticHolder.ev(ChrW(26)) & parameterName & StaticHolder.ev(ChrW(26)), SingletonHolder10.Instance)
                result = SingletonHolder10.Invoke(result, StaticHolder.ev(ChrW(26) & ChrW(24)) & parameterName & StaticHolder.ev(ChrW(24)), StaticHolder.ev(ChrW(26)) & parameterName, SingletonHolder10.Instance)
                result = SingletonHolder10.Invoke(result, StaticHolder.ev(ChrW(24)) & parameterName & StaticHolder.ev(ChrW(24) & ChrW(26)), parameterName & StaticHolder.ev(ChrW(26)), SingletonHolder10.Instance)
                result = SingletonHolder10.Invoke(result, StaticHolder.ev(ChrW(24) & ChrW(26)) & parameterName & StaticHolder.ev(ChrW(24)), StaticHolder.ev(ChrW(26)) & parameterName, SingletonHolder10.Instance)
                result = SingletonHolder10.Invoke(result, StaticHolder.ev("") & parameterName & StaticHolder.ev(""), StaticHolder.ev(ChrW(26) & ChrW(31)) & parameterName & StaticHolder.ev(ChrW(31) & ChrW(26)), SingletonHolder10.Instance)
                If Not (typeCode = 1 OrElse typeCode = 2) Then
                    ' For type codes other than 1 and 2, every remaining occurrence of the
                    ' parameter name is replaced by a form with "+" on both sides, inside the
                    ' delimiter text.
                    result = SingletonHolder10.Invoke(result, parameterName, StaticHolder.ev(ChrW(24)) & "+" & parameterName & "+" & StaticHolder.ev(ChrW(24)), SingletonHolder10.Instance)
                End If
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Sets the page index given by the event, then rebinds from the table saved in ViewState by
    ''' SearchDatum, so paging never runs the query again.
    ''' </summary>
    Protected Sub OnGridPageIndexChanging(ByVal sender As Object, ByVal e As C1GridViewPageEventArgs)
        Dim grid As C1GridView = CType(sender, C1GridView)
        SingletonHolder45.Invoke(grid, SingletonHolder17.Invoke(e, SingletonHolder17.NewPageIndex), SingletonHolder45.SetPageIndex)
        SingletonHolder59.Invoke(grid, SingletonHolder31.Invoke(Me.ViewState, StaticHolder.ev("{zk~vsl"), SingletonHolder31.ViewStateItem), SingletonHolder59.Instance)
        SingletonHolder20.Invoke(grid, SingletonHolder20.DataBind)
    End Sub

    ''' <summary>
    ''' A late-bound property of the changed control is passed as ikCode, and SearchDatum runs on
    ''' channel 4 with rows selected by datum name and that value.
    ''' </summary>
    Private Sub DynamicControl_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        SearchDatum(4, CStr(SingletonHolder84.Invoke(sender, Nothing, StaticHolder.ev("v{"), New Object() {}, Nothing, Nothing, Nothing, SingletonHolder84.Instance)))
    End Sub

End Class
