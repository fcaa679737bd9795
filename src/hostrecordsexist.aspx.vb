Imports Telerik.Web.UI

Partial Class hosts_hostrecordsexist
    Inherits System.Web.UI.Page

#Region " Page Init / Load etc "
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        litHead.Text = "<title>" & Branding.GetProductName("Passwords") & "</title>"
    End Sub

    Protected Sub Page_PreInit(sender As Object, e As EventArgs) Handles Me.PreInit
        ' Runs at PreInit, the earliest page event, before any control is loaded or rendered.
        CommonControls.CheckPageIsAccessedOverHTTPS()
    End Sub

#End Region

End Class
