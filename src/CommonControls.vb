Public NotInheritable Class CommonControls
    ''' <summary>
    ''' Redirects a request not made over HTTPS to the same address over https, on the port that the
    ''' HttpsPort setting names (443 where it is not set), and ends it there.
    ''' </summary>
    Public Shared Sub CheckPageIsAccessedOverHTTPS()
        Dim context As HttpContext = HttpContext.Current
        If context.Request.IsSecureConnection Then Return
        Dim secureAddress As New UriBuilder(context.Request.Url)
        secureAddress.Scheme = Uri.UriSchemeHttps
        secureAddress.Port = CInt(If(ConfigurationManager.AppSettings("HttpsPort"), "443"))
        context.Response.Redirect(secureAddress.Uri.AbsoluteUri, True)
    End Sub
End Class
