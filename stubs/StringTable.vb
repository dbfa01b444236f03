' Stand-in for StringResources.StringTable, the store that hides this program's own strings.
' It decodes nothing: every id gives a placeholder that names the id (see README.md).
Namespace Global.StringResources
    Public NotInheritable Class StringTable
        Public Shared Function GetString(id As Integer) As String
            Return GfVYcw6Lte(id)
        End Function

        Public Shared Function GfVYcw6Lte(id As Integer) As String
            Return "StringTable#" & id
        End Function
    End Class
End Namespace
