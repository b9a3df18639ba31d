' Stand-in for the page's string holder: ev hands each string back exactly as it is written.
' It decodes nothing, so every name the page looks up by a hidden string stays hidden.
Friend Class StaticHolder
    Public Shared Function ev(ByVal s As String) As String
        Return s
    End Function
End Class
