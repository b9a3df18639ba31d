' The framework calls behind the page's SingletonHolderNN calls: each holder keeps its delegates
' in Shared fields, and its one Shared method calls the delegate it is handed with the other arguments.

Friend Class SingletonHolder03
    ''' <summary>
    ''' Each Shared delegate field here is Public and writable, so callers hand Invoke whatever
    ''' delegate the field holds at that moment. This one reads
    ''' ConfigurationManager.ConnectionStrings afresh on every call and caches nothing.
    ''' </summary>
    Public Shared Instance As Func(Of ConnectionStringSettingsCollection) = Function() ConfigurationManager.ConnectionStrings

    ''' <summary>
    ''' Invoke never reads the Shared field. It calls only the delegate passed as its last argument,
    ''' so callers pass Instance explicitly, as AppData does with SingletonHolder23.Instance. A
    ''' Nothing delegate throws NullReferenceException.
    ''' </summary>
    Public Shared Function Invoke(ByVal instance As Func(Of ConnectionStringSettingsCollection)) As ConnectionStringSettingsCollection
        Return instance()
    End Function
End Class

Friend Class SingletonHolder04
    ''' <summary>
    ''' Looks the entry up by name. The collection's string indexer returns Nothing for an unknown
    ''' name, and SingletonHolder05.ConnectionString then throws NullReferenceException on that
    ''' Nothing.
    ''' </summary>
    Public Shared Instance As Func(Of ConnectionStringSettingsCollection, String, ConnectionStringSettings) = Function(c, name) c(name)

    Public Shared Function Invoke(ByVal c As ConnectionStringSettingsCollection, ByVal name As String, ByVal instance As Func(Of ConnectionStringSettingsCollection, String, ConnectionStringSettings)) As ConnectionStringSettings
        Return instance(c, name)
    End Function
End Class

Friend Class SingletonHolder05
    ''' <summary>
    ''' The three delegates share the one generic Invoke, and T is inferred from x. So Invoke(ex,
    ''' SingletonHolder05.Message) yields ex.Message, and a delegate whose parameter type does not
    ''' fit x fails to compile.
    ''' </summary>
    Public Shared ConnectionString As Func(Of ConnectionStringSettings, String) = Function(s) s.ConnectionString
    Public Shared Message As Func(Of Exception, String) = Function(ex) ex.Message
    Public Shared ColumnName As Func(Of DataColumn, String) = Function(column) column.ColumnName

    Public Shared Function Invoke(Of T)(ByVal x As T, ByVal instance As Func(Of T, String)) As String
        Return instance(x)
    End Function
End Class

Friend Class SingletonHolder06
    ''' <summary>
    ''' Builds a new, closed connection on every call. The caller owns it and must open it, check it
    ''' with SingletonHolder19 and close it through SingletonHolder20.
    ''' </summary>
    Public Shared Instance As Func(Of String, SqlConnection) = Function(s) New SqlConnection(s)

    Public Shared Function Invoke(ByVal s As String, ByVal instance As Func(Of String, SqlConnection)) As SqlConnection
        Return instance(s)
    End Function
End Class

Friend Class SingletonHolder07
    Public Shared Instance As Func(Of HttpRequest, NameValueCollection) = Function(request) request.QueryString

    Public Shared Function Invoke(ByVal request As HttpRequest, ByVal instance As Func(Of HttpRequest, NameValueCollection)) As NameValueCollection
        Return instance(request)
    End Function
End Class

Friend Class SingletonHolder08
    ''' <summary>
    ''' A missing key gives Nothing. A key sent more than once gives its values joined by commas, so
    ''' a query of a=1&amp;a=2 reads as 1,2.
    ''' </summary>
    Public Shared Instance As Func(Of NameValueCollection, String, String) = Function(c, key) c(key)

    Public Shared Function Invoke(ByVal c As NameValueCollection, ByVal key As String, ByVal instance As Func(Of NameValueCollection, String, String)) As String
        Return instance(c, key)
    End Function
End Class

Friend Class SingletonHolder10
    ''' <summary>
    ''' Uses the Visual Basic Replace with binary comparison, so every occurrence of a is replaced:
    ''' Replace("a-b-c", "-", "+") is "a+b+c". A Nothing s gives Nothing back.
    ''' </summary>
    Public Shared Instance As Func(Of String, String, String, String) = Function(s, a, b) Replace(s, a, b)

    Public Shared Function Invoke(ByVal s As String, ByVal a As String, ByVal b As String, ByVal instance As Func(Of String, String, String, String)) As String
        Return instance(s, a, b)
    End Function
End Class

Friend Class SingletonHolder12
    ''' <summary>
    ''' This overload adds no script tags, so script must carry its own. A second registration with
    ''' the same type and key in one request is ignored, and the script reaches only full-page
    ''' responses.
    ''' </summary>
    Public Shared Instance As Action(Of ClientScriptManager, Type, String, String) = Sub(cs, t, key, script) cs.RegisterStartupScript(t, key, script)

    Public Shared Sub Invoke(ByVal cs As ClientScriptManager, ByVal t As Type, ByVal key As String, ByVal script As String, ByVal instance As Action(Of ClientScriptManager, Type, String, String))
        instance(cs, t, key, script)
    End Sub
End Class

Friend Class SingletonHolder15
    ''' <summary>
    ''' The ScriptManager form also reaches the browser in UpdatePanel partial postbacks when ctl
    ''' sits inside the panel being refreshed. Passing tags as True wraps script in script tags.
    ''' </summary>
    Public Shared Instance As Action(Of Control, Type, String, String, Boolean) = Sub(ctl, t, key, script, tags) ScriptManager.RegisterStartupScript(ctl, t, key, script, tags)

    Public Shared Sub Invoke(ByVal ctl As Control, ByVal t As Type, ByVal key As String, ByVal script As String, ByVal tags As Boolean, ByVal instance As Action(Of Control, Type, String, String, Boolean))
        instance(ctl, t, key, script, tags)
    End Sub
End Class

Friend Class SingletonHolder16
    Public Shared Instance As Func(Of DataSet, DataTableCollection) = Function(ds) ds.Tables

    Public Shared Function Invoke(ByVal ds As DataSet, ByVal instance As Func(Of DataSet, DataTableCollection)) As DataTableCollection
        Return instance(ds)
    End Function
End Class

Friend Class SingletonHolder17
    ''' <summary>
    ''' CollectionCount takes any InternalDataCollectionBase, such as a DataTableCollection or
    ''' DataColumnCollection, while RowCount is typed for DataRowCollection. NewPageIndex reads the
    ''' target page that C1GridView copies out of the GridView paging arguments.
    ''' </summary>
    Public Shared CollectionCount As Func(Of InternalDataCollectionBase, Integer) = Function(c) c.Count
    Public Shared RowCount As Func(Of DataRowCollection, Integer) = Function(rows) rows.Count
    Public Shared NewPageIndex As Func(Of C1GridViewPageEventArgs, Integer) = Function(e) e.NewPageIndex

    Public Shared Function Invoke(Of T)(ByVal x As T, ByVal instance As Func(Of T, Integer)) As Integer
        Return instance(x)
    End Function
End Class

Friend Class SingletonHolder19
    ''' <summary>
    ''' Reports the connection state, such as Closed or Open, so a caller can test it before calling
    ''' SingletonHolder20.Open.
    ''' </summary>
    Public Shared Instance As Func(Of SqlConnection, ConnectionState) = Function(conn) conn.State

    Public Shared Function Invoke(ByVal conn As SqlConnection, ByVal instance As Func(Of SqlConnection, ConnectionState)) As ConnectionState
        Return instance(conn)
    End Function
End Class

Friend Class SingletonHolder20
    ''' <summary>
    ''' Open throws InvalidOperationException on a connection that is already open, whereas Close on
    ''' a closed one does nothing. DataBind renders whatever SingletonHolder59 last assigned as the
    ''' grid's DataSource.
    ''' </summary>
    Public Shared Open As Action(Of SqlConnection) = Sub(conn) conn.Open()
    Public Shared Close As Action(Of SqlConnection) = Sub(conn) conn.Close()
    Public Shared DataBind As Action(Of C1GridView) = Sub(grid) grid.DataBind()

    Public Shared Sub Invoke(Of T)(ByVal x As T, ByVal instance As Action(Of T))
        instance(x)
    End Sub
End Class

Friend Class SingletonHolder23
    ''' <summary>
    ''' AppData's cache builds its query in a fixed order. It takes this adapter and a DataSet from
    ''' SingletonHolder73, then a command from SingletonHolder24 that SingletonHolder25 sets as
    ''' SelectCommand, then Fill through SingletonHolder26. Filling before SelectCommand is set
    ''' throws InvalidOperationException.
    ''' </summary>
    Public Shared Instance As Func(Of SqlDataAdapter) = Function() New SqlDataAdapter()

    Public Shared Function Invoke(ByVal instance As Func(Of SqlDataAdapter)) As SqlDataAdapter
        Return instance()
    End Function
End Class

Friend Class SingletonHolder24
    ''' <summary>
    ''' Only pairs the SQL text with the connection. Nothing runs and the connection is not opened
    ''' here.
    ''' </summary>
    Public Shared Instance As Func(Of String, SqlConnection, SqlCommand) = Function(text, conn) New SqlCommand(text, conn)

    Public Shared Function Invoke(ByVal text As String, ByVal conn As SqlConnection, ByVal instance As Func(Of String, SqlConnection, SqlCommand)) As SqlCommand
        Return instance(text, conn)
    End Function
End Class

Friend Class SingletonHolder25
    Public Shared Instance As Action(Of SqlDataAdapter, SqlCommand) = Sub(a, cmd) a.SelectCommand = cmd

    Public Shared Sub Invoke(ByVal a As SqlDataAdapter, ByVal cmd As SqlCommand, ByVal instance As Action(Of SqlDataAdapter, SqlCommand))
        instance(a, cmd)
    End Sub
End Class

Friend Class SingletonHolder26
    ''' <summary>
    ''' Fill opens a closed connection and closes it again afterwards, but leaves an already open
    ''' one open. Each result set becomes a table named Table, Table1 and so on, and the row count
    ''' Fill returns is dropped. An exception from Fill leaves AppData.cachedDataSet Nothing, so the
    ''' next read of CachedData runs the query again.
    ''' </summary>
    Public Shared Instance As Action(Of SqlDataAdapter, DataSet) = Sub(a, ds) a.Fill(ds)

    Public Shared Sub Invoke(ByVal a As SqlDataAdapter, ByVal ds As DataSet, ByVal instance As Action(Of SqlDataAdapter, DataSet))
        instance(a, ds)
    End Sub
End Class

Friend Class SingletonHolder27
    ''' <summary>
    ''' An index past the last table throws IndexOutOfRangeException. With Fill's naming, index 0 is
    ''' the table called Table.
    ''' </summary>
    Public Shared Instance As Func(Of DataTableCollection, Integer, DataTable) = Function(tables, i) tables(i)

    Public Shared Function Invoke(ByVal tables As DataTableCollection, ByVal i As Integer, ByVal instance As Func(Of DataTableCollection, Integer, DataTable)) As DataTable
        Return instance(tables, i)
    End Function
End Class

Friend Class SingletonHolder28
    ''' <summary>
    ''' Three setters share one generic Invoke, chosen by the type of x: a DataColumn rename,
    ''' TextBox text or ListItem text.
    ''' </summary>
    Public Shared SetColumnName As Action(Of DataColumn, String) = Sub(column, s) column.ColumnName = s
    Public Shared SetText As Action(Of TextBox, String) = Sub(box, s) box.Text = s
    Public Shared SetItemText As Action(Of ListItem, String) = Sub(item, s) item.Text = s

    Public Shared Sub Invoke(Of T)(ByVal x As T, ByVal s As String, ByVal instance As Action(Of T, String))
        instance(x, s)
    End Sub
End Class

Friend Class SingletonHolder29
    ''' <summary>
    ''' Unlike the integer lookup in SingletonHolder27, an unknown table name returns Nothing
    ''' instead of throwing.
    ''' </summary>
    Public Shared Instance As Func(Of DataTableCollection, String, DataTable) = Function(tables, name) tables(name)

    Public Shared Function Invoke(ByVal tables As DataTableCollection, ByVal name As String, ByVal instance As Func(Of DataTableCollection, String, DataTable)) As DataTable
        Return instance(tables, name)
    End Function
End Class

Friend Class SingletonHolder31
    ''' <summary>
    ''' RowItem throws ArgumentException for a column the row's table lacks, and returns DBNull for
    ''' a null field, which AppData.ToText turns into an empty string. ViewStateItem returns Nothing
    ''' for a key never stored.
    ''' </summary>
    Public Shared RowItem As Func(Of DataRow, String, Object) = Function(row, key) row(key)
    Public Shared ViewStateItem As Func(Of StateBag, String, Object) = Function(state, key) state(key)

    Public Shared Function Invoke(Of T)(ByVal x As T, ByVal key As String, ByVal instance As Func(Of T, String, Object)) As Object
        Return instance(x, key)
    End Function
End Class

Friend Class SingletonHolder33
    ''' <summary>
    ''' Filters with DataColumn expression syntax, for example Id = 3. No match gives an empty
    ''' array, and a malformed filter throws while it is parsed.
    ''' </summary>
    Public Shared Instance As Func(Of DataTable, String, DataRow()) = Function(table, filter) table.Select(filter)

    Public Shared Function Invoke(ByVal table As DataTable, ByVal filter As String, ByVal instance As Func(Of DataTable, String, DataRow())) As DataRow()
        Return instance(table, filter)
    End Function
End Class

Friend Class SingletonHolder38
    ''' <summary>
    ''' Controls added at run time to an UpdatePanel go into this container's Controls, not the
    ''' panel's own.
    ''' </summary>
    Public Shared Instance As Func(Of UpdatePanel, Control) = Function(panel) panel.ContentTemplateContainer

    Public Shared Function Invoke(ByVal panel As UpdatePanel, ByVal instance As Func(Of UpdatePanel, Control)) As Control
        Return instance(panel)
    End Function
End Class

Friend Class SingletonHolder39
    ''' <summary>
    ''' Removing a control that is not a child of the collection leaves the collection unchanged.
    ''' </summary>
    Public Shared Instance As Action(Of ControlCollection, Control) = Sub(controls, c) controls.Remove(c)

    Public Shared Sub Invoke(ByVal controls As ControlCollection, ByVal c As Control, ByVal instance As Action(Of ControlCollection, Control))
        instance(controls, c)
    End Sub
End Class

Friend Class SingletonHolder40
    ''' <summary>
    ''' A new TextBox has no ID and renders only once it is added to a collection, for example with
    ''' SingletonHolder83.
    ''' </summary>
    Public Shared Instance As Func(Of TextBox) = Function() New TextBox()

    Public Shared Function Invoke(ByVal instance As Func(Of TextBox)) As TextBox
        Return instance()
    End Function
End Class

Friend Class SingletonHolder45
    Public Shared SetSelectedIndex As Action(Of DropDownList, Integer) = Sub(list, n) list.SelectedIndex = n
    ''' <summary>
    ''' A new PageIndex shows only after the grid is bound again with SingletonHolder20.DataBind.
    ''' </summary>
    Public Shared SetPageIndex As Action(Of C1GridView, Integer) = Sub(grid, n) grid.PageIndex = n

    Public Shared Sub Invoke(Of T)(ByVal x As T, ByVal n As Integer, ByVal instance As Action(Of T, Integer))
        instance(x, n)
    End Sub
End Class

Friend Class SingletonHolder46
    ''' <summary>
    ''' Returns the fixed LightGray color on every call.
    ''' </summary>
    Public Shared Instance As Func(Of Color) = Function() Color.LightGray

    Public Shared Function Invoke(ByVal instance As Func(Of Color)) As Color
        Return instance()
    End Function
End Class

Friend Class SingletonHolder47
    ''' <summary>
    ''' LateSet assigns the member named name on target at run time and takes the value as the last
    ''' element of arguments. t gives the type when a Shared member is set, and an unknown member
    ''' throws MissingMemberException.
    ''' </summary>
    Public Shared Instance As Action(Of Object, Type, String, Object(), String(), Type()) = AddressOf NewLateBinding.LateSet

    Public Shared Sub Invoke(ByVal target As Object, ByVal t As Type, ByVal name As String, ByVal arguments As Object(), ByVal argumentNames As String(), ByVal typeArguments As Type(), ByVal instance As Action(Of Object, Type, String, Object(), String(), Type()))
        instance(target, t, name, arguments, argumentNames, typeArguments)
    End Sub
End Class

Friend Class SingletonHolder48
    Public Shared Instance As Func(Of DropDownList) = Function() New DropDownList()

    Public Shared Function Invoke(ByVal instance As Func(Of DropDownList)) As DropDownList
        Return instance()
    End Function
End Class

Friend Class SingletonHolder49
    ''' <summary>
    ''' Works for any ListControl, so a DropDownList from SingletonHolder48 passes straight in.
    ''' </summary>
    Public Shared Instance As Func(Of ListControl, ListItemCollection) = Function(list) list.Items

    Public Shared Function Invoke(ByVal list As ListControl, ByVal instance As Func(Of ListControl, ListItemCollection)) As ListItemCollection
        Return instance(list)
    End Function
End Class

Friend Class SingletonHolder52
    Public Shared Instance As Func(Of DataTable, DataColumnCollection) = Function(table) table.Columns

    Public Shared Function Invoke(ByVal table As DataTable, ByVal instance As Func(Of DataTable, DataColumnCollection)) As DataColumnCollection
        Return instance(table)
    End Function
End Class

Friend Class SingletonHolder59
    ''' <summary>
    ''' Assigning DataSource shows nothing by itself; the grid reads it on
    ''' SingletonHolder20.DataBind.
    ''' </summary>
    Public Shared Instance As Action(Of C1GridView, Object) = Sub(grid, data) grid.DataSource = data

    Public Shared Sub Invoke(ByVal grid As C1GridView, ByVal data As Object, ByVal instance As Action(Of C1GridView, Object))
        instance(grid, data)
    End Sub
End Class

Friend Class SingletonHolder70
    ''' <summary>
    ''' Values stored here go into view state and come back on postback through
    ''' SingletonHolder31.ViewStateItem, so they must be serializable.
    ''' </summary>
    Public Shared Instance As Action(Of StateBag, String, Object) = Sub(state, key, value) state(key) = value

    Public Shared Sub Invoke(ByVal state As StateBag, ByVal key As String, ByVal value As Object, ByVal instance As Action(Of StateBag, String, Object))
        instance(state, key, value)
    End Sub
End Class

Friend Class SingletonHolder73
    ''' <summary>
    ''' Gives a fresh, empty DataSet on each call; AppData fills one and keeps it as its cache.
    ''' </summary>
    Public Shared Instance As Func(Of DataSet) = Function() New DataSet()

    Public Shared Function Invoke(ByVal instance As Func(Of DataSet)) As DataSet
        Return instance()
    End Function
End Class

Friend Class SingletonHolder74
    ''' <summary>
    ''' Takes columns by ordinal. An index outside 0 to Count - 1 throws IndexOutOfRangeException.
    ''' </summary>
    Public Shared Instance As Func(Of DataColumnCollection, Integer, DataColumn) = Function(columns, k) columns(k)

    Public Shared Function Invoke(ByVal columns As DataColumnCollection, ByVal k As Integer, ByVal instance As Func(Of DataColumnCollection, Integer, DataColumn)) As DataColumn
        Return instance(columns, k)
    End Function
End Class

Friend Class SingletonHolder75
    ''' <summary>
    ''' Splits at each of the given characters, and adjacent separators yield empty entries. So
    ''' "a,,b" split on a comma gives a, an empty entry and b.
    ''' </summary>
    Public Shared Instance As Func(Of String, Char(), String()) = Function(s, chars) s.Split(chars)

    Public Shared Function Invoke(ByVal s As String, ByVal chars As Char(), ByVal instance As Func(Of String, Char(), String())) As String()
        Return instance(s, chars)
    End Function
End Class

Friend Class SingletonHolder76
    Public Shared Instance As Func(Of DataTable, DataRowCollection) = Function(table) table.Rows

    Public Shared Function Invoke(ByVal table As DataTable, ByVal instance As Func(Of DataTable, DataRowCollection)) As DataRowCollection
        Return instance(table)
    End Function
End Class

Friend Class SingletonHolder77
    ''' <summary>
    ''' Takes rows by position. A position at or past Count throws IndexOutOfRangeException.
    ''' </summary>
    Public Shared Instance As Func(Of DataRowCollection, Integer, DataRow) = Function(rows, i) rows(i)

    Public Shared Function Invoke(ByVal rows As DataRowCollection, ByVal i As Integer, ByVal instance As Func(Of DataRowCollection, Integer, DataRow)) As DataRow
        Return instance(rows, i)
    End Function
End Class

Friend Class SingletonHolder79
    ''' <summary>
    ''' Reads a field by column ordinal and gives DBNull for nulls, as the name lookup in
    ''' SingletonHolder31 does.
    ''' </summary>
    Public Shared Instance As Func(Of DataRow, Integer, Object) = Function(row, i) row(i)

    Public Shared Function Invoke(ByVal row As DataRow, ByVal i As Integer, ByVal instance As Func(Of DataRow, Integer, Object)) As Object
        Return instance(row, i)
    End Function
End Class

Friend Class SingletonHolder80
    ''' <summary>
    ''' Returns -1 when c is not in the collection.
    ''' </summary>
    Public Shared Instance As Func(Of ControlCollection, Control, Integer) = Function(controls, c) controls.IndexOf(c)

    Public Shared Function Invoke(ByVal controls As ControlCollection, ByVal c As Control, ByVal instance As Func(Of ControlCollection, Control, Integer)) As Integer
        Return instance(controls, c)
    End Function
End Class

Friend Class SingletonHolder81
    Public Shared Instance As Func(Of ListItem) = Function() New ListItem()

    Public Shared Function Invoke(ByVal instance As Func(Of ListItem)) As ListItem
        Return instance()
    End Function
End Class

Friend Class SingletonHolder82
    ''' <summary>
    ''' Appends without checking for duplicates, so equal items can be added twice.
    ''' </summary>
    Public Shared Instance As Action(Of ListItemCollection, ListItem) = Sub(items, item) items.Add(item)

    Public Shared Sub Invoke(ByVal items As ListItemCollection, ByVal item As ListItem, ByVal instance As Action(Of ListItemCollection, ListItem))
        instance(items, item)
    End Sub
End Class

Friend Class SingletonHolder83
    ''' <summary>
    ''' Inserts c at index i and shifts later controls up by one. An index read with
    ''' SingletonHolder80 before removal through SingletonHolder39 therefore lets a new control take
    ''' the old one's place.
    ''' </summary>
    Public Shared Instance As Action(Of ControlCollection, Integer, Control) = Sub(controls, i, c) controls.AddAt(i, c)

    Public Shared Sub Invoke(ByVal controls As ControlCollection, ByVal i As Integer, ByVal c As Control, ByVal instance As Action(Of ControlCollection, Integer, Control))
        instance(controls, i, c)
    End Sub
End Class

Friend Class SingletonHolder84
    ''' <summary>
    ''' LateGet reads a property or calls a method named name on target at run time. copyBack marks
    ''' the arguments whose ByRef results are written back into arguments.
    ''' </summary>
    Public Shared Instance As Func(Of Object, Type, String, Object(), String(), Type(), Boolean(), Object) = AddressOf NewLateBinding.LateGet

    Public Shared Function Invoke(ByVal target As Object, ByVal t As Type, ByVal name As String, ByVal arguments As Object(), ByVal argumentNames As String(), ByVal typeArguments As Type(), ByVal copyBack As Boolean(), ByVal instance As Func(Of Object, Type, String, Object(), String(), Type(), Boolean(), Object)) As Object
        Return instance(target, t, name, arguments, argumentNames, typeArguments, copyBack)
    End Function
End Class

Friend Class SingletonHolder85
    ''' <summary>
    ''' Setting a column the table lacks throws ArgumentException, as does a value that cannot be
    ''' converted to the column's type.
    ''' </summary>
    Public Shared Instance As Action(Of DataRow, String, Object) = Sub(row, key, value) row(key) = value

    Public Shared Sub Invoke(ByVal row As DataRow, ByVal key As String, ByVal value As Object, ByVal instance As Action(Of DataRow, String, Object))
        instance(row, key, value)
    End Sub
End Class
