' Stands in for the commercial Telerik.Web.UI library, which no registry here serves: the page's
' code block, script manager, AJAX manager and panel, and the skin registrar, with only the members
' that the page calls. What is the library's browser side (partial updates, skins' scripts) is not
' rebuilt: postbacks are whole-page.
<Assembly: WebResource("Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png", "image/png")>

Namespace Telerik.Web
    Public NotInheritable Class SkinRegistrar
        ''' <summary>The URL of a skin image embedded in the assembly of the given type.</summary>
        Public Shared Function GetWebResourceUrl(page As Page, type As Type, resourceName As String) As String
            Return page.ClientScript.GetWebResourceUrl(type, resourceName)
        End Function
    End Class
End Namespace

Namespace Telerik.Web.UI
    ''' <summary>Renders its parsed children as they are.</summary>
    Public Class RadCodeBlock
        Inherits Control
    End Class

    Public Class RadScriptManager
        Inherits Control

        Public Property AsyncPostBackTimeout As Integer
    End Class

    ''' <summary>Takes its settings as raw attributes and renders nothing.</summary>
    Public Class RadAjaxManager
        Inherits WebControl

        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    ''' <summary>A panel whose parsed children render inside it.</summary>
    Public Class RadAjaxPanel
        Inherits Panel
    End Class
End Namespace
