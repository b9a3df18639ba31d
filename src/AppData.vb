' The page's shared state: its connection, the SQL it reads its settings with, the SQL it runs
' last, and the settings themselves, read once on first use.
Public Class AppData
    Public Shared Connection As SqlConnection
    Public Shared CommandText As String
    Public Shared SqlText As String
    Private Shared cachedDataSet As DataSet

    Public Shared ReadOnly Property CachedData As DataSet
        Get
            If cachedDataSet Is Nothing Then
                Dim adapter As SqlDataAdapter = SingletonHolder23.Invoke(SingletonHolder23.Instance)
                Dim data As DataSet = SingletonHolder73.Invoke(SingletonHolder73.Instance)
                SingletonHolder25.Invoke(adapter, SingletonHolder24.Invoke(CommandText, Connection, SingletonHolder24.Instance), SingletonHolder25.Instance)
                SingletonHolder26.Invoke(adapter, data, SingletonHolder26.Instance)
                cachedDataSet = data
            End If
            Return cachedDataSet
        End Get
    End Property

    Public Shared Function ToText(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then
            Return ""
        End If
        Return value.ToString()
    End Function

    Public Shared Function ToScriptText(ByVal message As String) As String
        Return SingletonHolder10.Invoke(message, StaticHolder.ev(ChrW(24)), StaticHolder.ev(""), SingletonHolder10.Instance)
    End Function
End Class
