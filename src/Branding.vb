Public NotInheritable Class Branding
    ''' <summary>
    ''' The product's name as pages show it, such as in a page title.
    ''' </summary>
    Public Shared Function GetProductName(name As String) As String
        Return name
    End Function
End Class
