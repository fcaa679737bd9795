' Builds the full control tree for a pop-up page that lists the password records tied to one host
' and asks whether to delete them along with the host. FrameworkInitialize calls BuildControlTree,
' which adds the head (styles, script links, window-resize script) and then the form (script and
' Ajax managers, an Ajax panel holding a ten-column grid, and a footer with Yes and Close links).
' Each Build method creates a control, stores it in the matching field of hosts_hostrecordsexist
' so Page_Load, RadGrid1_NeedDataSource and YesButton_Click can reach it, and appends it to its
' parent in render order. Grid cells use templates whose DataBinding handlers HTML-encode row
' fields; the string resource and file dependencies are shared across all instances and loaded
' once.
Imports System.Globalization
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI

Namespace ASP
    Public Class hosts_hostrecordsexist_aspx
        Inherits Global.hosts_hostrecordsexist
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Shared by every instance of the page, so the resource read and dependency setup in the
        ''' constructor run only on the first construction in the process.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource, read once, so FrameworkInitialize can point this
        ''' instance at it before any render delegate calls WriteUTF8ResourceString.
        ''' </summary>
        Private Shared stringResource As Object
        ''' <summary>
        ''' The markup and code-behind paths wrapped once and re-registered on each instance in
        ''' FrameworkInitialize, so a change to either file invalidates the compiled page.
        ''' </summary>
        Private Shared wrappedFileDependencies As Object

        ''' <summary>
        ''' Sets the page's app-relative path, fills the shared resource and dependency fields on
        ''' first use, and raises the script timeout for this request.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/hosts/hostrecordsexist.aspx"
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                ' A VB array declared with upper bound 1 has two slots, one for the markup path
                ' and one for the code-behind path.
                Dim dependencies(1) As String
                dependencies(0) = "~/hosts/hostrecordsexist.aspx"
                dependencies(1) = "~/hosts/hostrecordsexist.aspx.vb"
                wrappedFileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' ScriptTimeout is counted in seconds, so 30000000 allows about 347 days (30000000 /
            ' 86400) before the request is cut off.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops ASP.NET from wiring Page_Load-style handlers by name; the
        ''' code-behind attaches them with Handles clauses.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

#Region " Head "

        ''' <summary>
        ''' Builds a stylesheet link tag; the "~/" prefix on the href is resolved against the
        ''' application root when the link renders.
        ''' </summary>
        Private Function BuildStyleSheetLink(href As String) As HtmlLink
            Dim link As New HtmlLink()
            link.Href = href
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        ''' <summary>
        ''' Stores the literal in litHead so Page_Load can later fill it with the title tag built
        ''' from the product name.
        ''' </summary>
        Private Function BuildLitHead() As Literal
            Dim headLiteral As New Literal()
            litHead = headLiteral
            headLiteral.ID = "litHead"
            Return headLiteral
        End Function

        ''' <summary>
        ''' Returns an unnamed code block whose whole output comes from RenderSkinCodeBlock instead
        ''' of from child controls.
        ''' </summary>
        Private Function BuildSkinCodeBlock() As RadCodeBlock
            Dim codeBlock As New RadCodeBlock()
            ' The render delegate replaces normal child rendering, so anything added to this block
            ' as a child would not appear.
            codeBlock.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderSkinCodeBlock))
            Return codeBlock
        End Function

        ''' <summary>
        ''' Writes the first 349 units of the page's string resource, then the URL of the Metro
        ''' action sprite served from the RadGrid assembly, then 440 units starting at offset 349.
        ''' This puts the URL exactly between the two resource pieces.
        ''' </summary>
        Private Sub RenderSkinCodeBlock(writer As HtmlTextWriter, parameterContainer As Control)
            Me.WriteUTF8ResourceString(writer, 0, 349, True)
            ' GetWebResourceUrl builds a web-resource URL for the named embedded image, so the
            ' sprite loads from the Telerik assembly without a copy on disk.
            writer.Write(Telerik.Web.SkinRegistrar.GetWebResourceUrl(Me.Page, GetType(RadGrid), "Telerik.Web.UI.Skins.Metro.Common.radActionsSprite.png"))
            Me.WriteUTF8ResourceString(writer, 349, 440, True)
        End Sub

        ''' <summary>
        ''' Builds the code block that holds the page's client script: it resizes and centres the
        ''' hosting RadWindow once the DOM is ready, and supplies the close, confirm and
        ''' close-and-refresh functions used by the footer links and by YesButton_Click.
        ''' </summary>
        Private Function BuildRadCodeBlock2() As RadCodeBlock
            Dim codeBlock As New RadCodeBlock()
            RadCodeBlock2 = codeBlock
            codeBlock.ID = "RadCodeBlock2"
            Dim parser As IParserAccessor = codeBlock
            ' ResizeWindow sets the window height from #innerPageContainer plus 75. With a 500 px
            ' container the required height is 575; in an 800 px browser the window becomes 575
            ' tall. In a 500 px browser overflow is turned on, the container grows to 575 and the
            ' window is set to 480 (500 - 20). Close_Window and CloseWindowRefreshHosts close the
            ' window with "Confirmed", and the latter first calls WindowCloseEvent in the
            ' top-level 'shell_frame' frame.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf &
                "<script type=""text/javascript"">" & vbCrLf &
                vbCrLf &
                "    $(document).ready(function () {" & vbCrLf &
                "        ResizeWindow();" & vbCrLf &
                "    });" & vbCrLf &
                vbCrLf &
                "    //Automatically resize the window based on the different browser types" & vbCrLf &
                "    function ResizeWindow() {" & vbCrLf &
                "        //Get the Rad Window" & vbCrLf &
                "        var oWindow = GetRadWindow();" & vbCrLf &
                "        var BrowserHeight = $(window.top).height();" & vbCrLf &
                "        var x = $('#innerPageContainer').outerHeight();" & vbCrLf &
                "        var requiredHeight = x + 75; //Add extra height for the footer" & vbCrLf &
                vbCrLf &
                "        if (requiredHeight > BrowserHeight) {" & vbCrLf &
                vbCrLf &
                "            //Since the RadWindow is higher than the browser window, we need to allow overflow to occur" & vbCrLf &
                "            changecss('html', 'overflow', 'auto')" & vbCrLf &
                "            changecss('body', 'overflow', 'auto')" & vbCrLf &
                "            changecss('form', 'overflow', 'auto')" & vbCrLf &
                "            $('#innerPageContainer').height(requiredHeight); //Give the innerpage a little more height so we can see the entire page when scrolling occurs" & vbCrLf &
                "            oWindow.set_height(BrowserHeight - 20);" & vbCrLf &
                "        }" & vbCrLf &
                "        else {" & vbCrLf &
                "            oWindow.set_height(requiredHeight);" & vbCrLf &
                "        }" & vbCrLf &
                vbCrLf &
                "        oWindow.center();" & vbCrLf &
                "    }" & vbCrLf &
                "        " & vbCrLf &
                "    //This code is used to provide a reference to the radwindow ""wrapper""" & vbCrLf &
                "    function GetRadWindow() {" & vbCrLf &
                "        var oWindow = null;" & vbCrLf &
                "        if (window.radWindow) oWindow = window.radWindow;" & vbCrLf &
                "        else if (window.frameElement.radWindow) oWindow = window.frameElement.radWindow;" & vbCrLf &
                "        return oWindow;" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "    function Close_Window() {" & vbCrLf &
                "        var oWindow = GetRadWindow();" & vbCrLf &
                "        oWindow.close(""Confirmed"");" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "    function confirmDelete() {" & vbCrLf &
                vbCrLf &
                "        var alertMessage = ""Are you sure you want to delete the Host and all associated Password records?"";" & vbCrLf &
                "        var proceed = confirm(alertMessage);" & vbCrLf &
                "        if (!proceed) {" & vbCrLf &
                "            return false;" & vbCrLf &
                "        }" & vbCrLf &
                "        else {" & vbCrLf &
                "            return true;" & vbCrLf &
                "        }" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "    function CloseWindowRefreshHosts() {" & vbCrLf &
                "        top.frames['shell_frame'].WindowCloseEvent();" & vbCrLf &
                "        var oWindow = GetRadWindow();" & vbCrLf &
                "        oWindow.close(""Confirmed"");" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "</script>" & vbCrLf))
            Return codeBlock
        End Function

        ''' <summary>
        ''' Builds the head element and fills it in the order the browser needs: inline styles,
        ''' theme stylesheets, script references, an empty title, the title literal, the skin block
        ''' and the page script.
        ''' </summary>
        Private Function BuildHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim parser As IParserAccessor = head
            ' The inline rules give html, body and form auto overflow and full height, and size
            ' the loading image and the style1 class.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf &
                "<style type=""text/css"">" & vbCrLf &
                "html,body,form " & vbCrLf &
                "    { " & vbCrLf &
                "    /* We need to change the autoflow here compare to stylesheet-7000.css as we are using a table to wrap all content so the Password Strength image will scroll with the page. " & vbCrLf &
                "        To ensure the image scrolls we need 'position: absolute' on the wrapping table */" & vbCrLf &
                "    overflow: auto; " & vbCrLf &
                "    padding: 0;" & vbCrLf &
                "    margin: 0;" & vbCrLf &
                "    height: 100%; " & vbCrLf &
                "} " & vbCrLf &
                vbCrLf &
                ".loadingImage" & vbCrLf &
                "{" & vbCrLf &
                vbTab & "float: left;" & vbCrLf &
                vbTab & "padding-top: 5px;" & vbCrLf &
                vbTab & "padding-left: 5px;" & vbCrLf &
                "}" & vbCrLf &
                ".style1" & vbCrLf &
                vbTab & "{" & vbCrLf &
                vbTab & vbTab & "height: 25px;" & vbCrLf &
                vbTab & vbTab & "width: 25px;" & vbCrLf &
                vbTab & "}" & vbCrLf &
                "</style>" & vbCrLf &
                " " & vbCrLf &
                vbTab))
            ' The two theme stylesheets follow the inline style block, so rules of equal
            ' specificity in them take precedence over the inline ones.
            parser.AddParsedSubObject(BuildStyleSheetLink("~/App_Themes/stylesheet-8000.css"))
            parser.AddParsedSubObject(BuildStyleSheetLink("~/App_Themes/Menu.Metro.css"))
            ' jQuery must load before RadCodeBlock2, whose script calls $(document).ready and
            ' other jQuery functions.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/jquery-1.12.4.min.js""></script>" & vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/cs_library-8397.min.js""></script>" & vbCrLf))
            ' The HtmlTitle is left empty; the visible title comes from the litHead literal that
            ' Page_Load fills.
            parser.AddParsedSubObject(New HtmlTitle())
            parser.AddParsedSubObject(BuildLitHead())
            parser.AddParsedSubObject(BuildSkinCodeBlock())
            ' Added last in the head, after the script references it depends on.
            parser.AddParsedSubObject(BuildRadCodeBlock2())
            Return head
        End Function

#End Region

#Region " Grid columns "

        ''' <summary>
        ''' Each row's TreePath cell holds a single data-bound literal that BindTreePath fills when
        ''' the row binds.
        ''' </summary>
        Private Sub BuildTreePathTemplate(container As Control)
            ' A literal with one static slot and one data-bound slot; only the bound slot gets a
            ' value, so the cell shows just the encoded field.
            Dim boundLiteral As New DataBoundLiteralControl(1, 1)
            boundLiteral.TemplateControl = Me
            AddHandler boundLiteral.DataBinding, AddressOf BindTreePath
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(boundLiteral)
        End Sub

        ''' <summary>
        ''' Runs on each row's data binding; Eval reads TreePath from the current row, so it only
        ''' works inside a bound grid item.
        ''' </summary>
        Public Sub BindTreePath(sender As Object, e As EventArgs)
            Dim boundLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' HtmlEncode makes any markup in the value display as literal text.
            boundLiteral.SetDataBoundString(0, HttpUtility.HtmlEncode(Eval("TreePath").ToString()))
        End Sub

        ''' <summary>
        ''' Builds the TreePath column: a template column that sorts, filters and uses that field as
        ''' its data key.
        ''' </summary>
        Private Function BuildTreePathColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            ' The template builder calls BuildTreePathTemplate once for each row container the
            ' grid creates.
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTreePathTemplate), Nothing)
            column.DataField = "TreePath"
            column.UniqueName = "TreePath"
            column.SortExpression = "TreePath"
            column.HeaderText = "TreePath"
            column.DataType = GetType(String)
            ' Filtering posts back as soon as the filter box changes, and the default match is
            ' Contains (a substring), not an exact match.
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        ''' <summary>
        ''' Same layout as the TreePath template: one bound literal filled by BindPasswordList.
        ''' </summary>
        Private Sub BuildPasswordListTemplate(container As Control)
            Dim boundLiteral As New DataBoundLiteralControl(1, 1)
            boundLiteral.TemplateControl = Me
            AddHandler boundLiteral.DataBinding, AddressOf BindPasswordList
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(boundLiteral)
        End Sub

        ''' <summary>
        ''' Encodes the PasswordList field of the current row into the cell text.
        ''' </summary>
        Public Sub BindPasswordList(sender As Object, e As EventArgs)
            Dim boundLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            boundLiteral.SetDataBoundString(0, HttpUtility.HtmlEncode(Eval("PasswordList").ToString()))
        End Sub

        Private Function BuildPasswordListColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildPasswordListTemplate), Nothing)
            column.DataField = "PasswordList"
            column.UniqueName = "PasswordList"
            column.SortExpression = "PasswordList"
            column.HeaderText = "Password List"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        ''' <summary>
        ''' One bound literal per Title cell, filled by BindTitle during row binding.
        ''' </summary>
        Private Sub BuildTitleTemplate(container As Control)
            Dim boundLiteral As New DataBoundLiteralControl(1, 1)
            boundLiteral.TemplateControl = Me
            AddHandler boundLiteral.DataBinding, AddressOf BindTitle
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(boundLiteral)
        End Sub

        Public Sub BindTitle(sender As Object, e As EventArgs)
            Dim boundLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            boundLiteral.SetDataBoundString(0, HttpUtility.HtmlEncode(Eval("Title").ToString()))
        End Sub

        Private Function BuildTitleColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildTitleTemplate), Nothing)
            column.DataField = "Title"
            column.UniqueName = "Title"
            column.SortExpression = "Title"
            column.HeaderText = "Title"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        Private Sub BuildUserNameTemplate(container As Control)
            ' Two static slots wrap the bound slot, so the cell renders as an opening floated div,
            ' the encoded user name, then the closing div.
            Dim boundLiteral As New DataBoundLiteralControl(2, 1)
            boundLiteral.TemplateControl = Me
            boundLiteral.SetStaticString(0, vbCrLf & "                                <div style=""margin-right: 16px; float: left;"">" & vbCrLf & "                                    ")
            boundLiteral.SetStaticString(1, vbCrLf & "                                </div>" & vbCrLf & "                            ")
            AddHandler boundLiteral.DataBinding, AddressOf BindUserName
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(boundLiteral)
        End Sub

        ''' <summary>
        ''' Fills the user name slot; the check and the shown text come from the same UserName field
        ''' of the row, read two ways.
        ''' </summary>
        Public Sub BindUserName(sender As Object, e As EventArgs)
            Dim boundLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            ' BindingContainer is the grid row, whose DataItem is the record being bound.
            Dim container As GridItem = CType(boundLiteral.BindingContainer, GridItem)
            ' IIf evaluates both branches, so Eval runs even when the result is "&nbsp;". An empty
            ' user name renders as "&nbsp;" instead of an empty div.
            boundLiteral.SetDataBoundString(0, Convert.ToString(IIf(HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "UserName").ToString()) = "", "&nbsp;", HttpUtility.HtmlEncode(Eval("UserName").ToString())), CultureInfo.CurrentCulture))
        End Sub

        ''' <summary>
        ''' Unlike the three columns before it, this one has no DataType and aligns header and cells
        ''' to the left.
        ''' </summary>
        Private Function BuildUserNameColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildUserNameTemplate), Nothing)
            column.UniqueName = "UserName"
            column.DataField = "UserName"
            column.SortExpression = "UserName"
            column.HeaderText = "User Name"
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        ''' <summary>
        ''' Adds, in order, a whitespace literal, a 14 px host or domain icon, and a literal with
        ''' the encoded DomainOrHost text; the image and text are bound by separate handlers.
        ''' </summary>
        Private Sub BuildDomainOrHostTemplate(container As Control)
            Dim spacer As New LiteralControl(vbCrLf & "                                ")
            spacer.TemplateControl = Me

            Dim domainHostImage As New Image()
            domainHostImage.TemplateControl = Me
            ' Applies any skin defined for Image before the properties below are set, so these
            ' explicit values win.
            domainHostImage.ApplyStyleSheetSkin(Me)
            domainHostImage.ID = "DomainHostImage"
            domainHostImage.BorderWidth = New Unit(0, UnitType.Pixel)
            domainHostImage.Width = New Unit(14, UnitType.Pixel)
            domainHostImage.Height = New Unit(14, UnitType.Pixel)
            CType(domainHostImage, IAttributeAccessor).SetAttribute("style", "vertical-align: top;")
            ' The image gets its URL and visibility when the row binds, not when it is built.
            AddHandler domainHostImage.DataBinding, AddressOf BindDomainHostImage

            Dim boundLiteral As New DataBoundLiteralControl(2, 1)
            boundLiteral.TemplateControl = Me
            boundLiteral.SetStaticString(0, vbCrLf & "                                    ")
            boundLiteral.SetStaticString(1, vbCrLf & "                                </div>" & vbCrLf & "                            ")
            AddHandler boundLiteral.DataBinding, AddressOf BindDomainOrHost

            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(spacer)
            parser.AddParsedSubObject(domainHostImage)
            parser.AddParsedSubObject(boundLiteral)
        End Sub

        ''' <summary>
        ''' Picks the icon from ADDomainNetBIOS and hides it when DomainOrHost is empty. An empty
        ''' NetBIOS name gives the hosts icon; any other value gives the Active Directory icon.
        ''' </summary>
        Public Sub BindDomainHostImage(sender As Object, e As EventArgs)
            Dim boundImage As Image = CType(sender, Image)
            Dim container As GridItem = CType(boundImage.BindingContainer, GridItem)
            ' The check runs on the HTML-encoded value, which is empty only when the raw value is
            ' empty, so encoding does not change which icon is picked.
            boundImage.ImageUrl = Convert.ToString(IIf(HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "ADDomainNetBIOS").ToString()) = "", "~/images/black-hosts-16.png", "~/images/black-active-directory-16.png"), CultureInfo.CurrentCulture)
            ' CBool turns the strings "false" and "true" into the matching Boolean, so a row with
            ' no DomainOrHost value shows no icon.
            boundImage.Visible = CBool(IIf(HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "DomainOrHost").ToString()) = "", "false", "true"))
        End Sub

        ''' <summary>
        ''' Writes the encoded DomainOrHost text, or "&amp;nbsp;" when it is empty, into the
        ''' literal's single bound slot.
        ''' </summary>
        Public Sub BindDomainOrHost(sender As Object, e As EventArgs)
            Dim boundLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As GridItem = CType(boundLiteral.BindingContainer, GridItem)
            boundLiteral.SetDataBoundString(0, Convert.ToString(IIf(HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "DomainOrHost").ToString()) = "", "&nbsp;", HttpUtility.HtmlEncode(Eval("DomainOrHost").ToString())), CultureInfo.CurrentCulture))
        End Sub

        ''' <summary>
        ''' The only column apart from the dependency ones that sets AllowFiltering explicitly; here
        ''' it is True, matching the grid-wide setting.
        ''' </summary>
        Private Function BuildDomainOrHostColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildDomainOrHostTemplate), Nothing)
            column.UniqueName = "DomainOrHost"
            column.DataField = "DomainOrHost"
            column.SortExpression = "DomainOrHost"
            column.HeaderText = "Domain or Host"
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            column.AllowFiltering = True
            Return column
        End Function

        ''' <summary>
        ''' Lays out the account-type cell as an icon followed by the account-type text, and
        ''' installs RenderAccountTypeTemplate so the text can be left out at render time.
        ''' </summary>
        Private Sub BuildAccountTypeTemplate(container As Control)
            Dim accountTypeImage As New Image()
            accountTypeImage.TemplateControl = Me
            accountTypeImage.ApplyStyleSheetSkin(Me)
            accountTypeImage.ID = "AccountTypeImage"
            accountTypeImage.BorderWidth = New Unit(0, UnitType.Pixel)
            CType(accountTypeImage, IAttributeAccessor).SetAttribute("Style", "vertical-align: text-top;")
            AddHandler accountTypeImage.DataBinding, AddressOf BindAccountTypeImage

            Dim boundLiteral As New DataBoundLiteralControl(2, 1)
            boundLiteral.TemplateControl = Me
            ' Only the trailing static slot is set, so the account type text is followed by a
            ' space and indentation.
            boundLiteral.SetStaticString(1, " " & vbCrLf & "                                ")
            AddHandler boundLiteral.DataBinding, AddressOf BindAccountType

            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(accountTypeImage)
            parser.AddParsedSubObject(boundLiteral)
            ' With a render delegate set, the container no longer renders its children itself;
            ' RenderAccountTypeTemplate decides what to write.
            container.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderAccountTypeTemplate))
        End Sub

        ''' <summary>
        ''' Writes whitespace, the icon (child 0), more whitespace and, when allowed, the text
        ''' literal (child 1). The indexes depend on the order in which BuildAccountTypeTemplate
        ''' added the two children.
        ''' </summary>
        Private Sub RenderAccountTypeTemplate(writer As HtmlTextWriter, parameterContainer As Control)
            writer.Write(vbCrLf & "                                ")
            parameterContainer.Controls(0).RenderControl(writer)
            writer.Write(vbCrLf & "                                ")
            ' The account-type text is written only when the "ShowAccountTypeLabel" session value
            ' compares equal to True; otherwise the cell shows the icon alone.
            If Session("ShowAccountTypeLabel") = True Then
                parameterContainer.Controls(1).RenderControl(writer)
            End If
        End Sub

        ''' <summary>
        ''' Sets the account-type icon and its tooltip from the row.
        ''' </summary>
        Public Sub BindAccountTypeImage(sender As Object, e As EventArgs)
            Dim boundImage As Image = CType(sender, Image)
            Dim container As GridItem = CType(boundImage.BindingContainer, GridItem)
            ' An empty ImageFileName falls back to the spacer image; otherwise the encoded file
            ' name is added to the lookup-image folder, so "server.png" becomes
            ' "~/images/LookupImages/server.png".
            boundImage.ImageUrl = Convert.ToString(IIf(HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "ImageFileName").ToString()) = "", "~/images/spacer.gif", "~/images/LookupImages/" & HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "ImageFileName").ToString())), CultureInfo.CurrentCulture)
            ' The title attribute gives the icon a hover tooltip with the encoded account type.
            CType(boundImage, IAttributeAccessor).SetAttribute("title", HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "AccountType").ToString()))
        End Sub

        ''' <summary>
        ''' Fills the text slot that RenderAccountTypeTemplate may or may not write.
        ''' </summary>
        Public Sub BindAccountType(sender As Object, e As EventArgs)
            Dim boundLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As GridItem = CType(boundLiteral.BindingContainer, GridItem)
            ' An empty account type renders as "&nbsp;". Or, unlike OrElse, always evaluates both
            ' of its operands.
            boundLiteral.SetDataBoundString(0, Convert.ToString(IIf(HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "AccountType").ToString()) Is DBNull.Value Or HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "AccountType").ToString()) = "", "&nbsp;", HttpUtility.HtmlEncode(Eval("AccountType"))), CultureInfo.CurrentCulture))
        End Sub

        Private Function BuildAccountTypeColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildAccountTypeTemplate), Nothing)
            column.DataField = "AccountType"
            column.UniqueName = "AccountType"
            column.SortExpression = "AccountType"
            column.HeaderText = "Account Type"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Left
            Return column
        End Function

        ''' <summary>
        ''' Leading and trailing static slots add indentation around the encoded description.
        ''' </summary>
        Private Sub BuildDescriptionTemplate(container As Control)
            Dim boundLiteral As New DataBoundLiteralControl(2, 1)
            boundLiteral.TemplateControl = Me
            boundLiteral.SetStaticString(0, vbCrLf & "                                ")
            boundLiteral.SetStaticString(1, "                                            " & vbCrLf & "                            ")
            AddHandler boundLiteral.DataBinding, AddressOf BindDescription
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(boundLiteral)
        End Sub

        ''' <summary>
        ''' Shows the encoded description, with "&amp;nbsp;" in place of an empty value so the cell
        ''' keeps its content.
        ''' </summary>
        Public Sub BindDescription(sender As Object, e As EventArgs)
            Dim boundLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim container As GridItem = CType(boundLiteral.BindingContainer, GridItem)
            ' An empty description renders as "&nbsp;". The same Or rule applies, so both operands
            ' are always evaluated.
            boundLiteral.SetDataBoundString(0, Convert.ToString(IIf(HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "Description").ToString()) Is DBNull.Value Or HttpUtility.HtmlEncode(DataBinder.Eval(container.DataItem, "Description").ToString()) = "", "&nbsp;", HttpUtility.HtmlEncode(Eval("Description"))), CultureInfo.CurrentCulture))
        End Sub

        Private Function BuildDescriptionColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildDescriptionTemplate), Nothing)
            column.DataField = "Description"
            column.UniqueName = "Description"
            column.SortExpression = "Description"
            column.HeaderText = "Description"
            column.DataType = GetType(String)
            column.AutoPostBackOnFilter = True
            column.CurrentFilterFunction = GridKnownFunction.Contains
            Return column
        End Function

        ''' <summary>
        ''' One bound literal per cell, filled from DependencyType by BindDependencyType.
        ''' </summary>
        Private Sub BuildDependencyTypeTemplate(container As Control)
            Dim boundLiteral As New DataBoundLiteralControl(1, 1)
            boundLiteral.TemplateControl = Me
            AddHandler boundLiteral.DataBinding, AddressOf BindDependencyType
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(boundLiteral)
        End Sub

        Public Sub BindDependencyType(sender As Object, e As EventArgs)
            Dim boundLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            boundLiteral.SetDataBoundString(0, HttpUtility.HtmlEncode(Eval("DependencyType").ToString()))
        End Sub

        ''' <summary>
        ''' A fixed, narrow, centred column that cannot be moved or filtered, unlike the text
        ''' columns before it.
        ''' </summary>
        Private Function BuildDependencyTypeColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildDependencyTypeTemplate), Nothing)
            column.DataField = "DependencyType"
            column.UniqueName = "DependencyType"
            column.SortExpression = "DependencyType"
            column.HeaderText = "Dependency Type"
            column.DataType = GetType(String)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            ' The header width is 50 px; wider cell text can still widen the column, since only
            ' the header width is set.
            column.HeaderStyle.Width = New Unit(50, UnitType.Pixel)
            column.Reorderable = False
            column.AllowFiltering = False
            Return column
        End Function

        ''' <summary>
        ''' One bound literal per cell, filled from DependencyName.
        ''' </summary>
        Private Sub BuildDependencyNameTemplate(container As Control)
            Dim boundLiteral As New DataBoundLiteralControl(1, 1)
            boundLiteral.TemplateControl = Me
            AddHandler boundLiteral.DataBinding, AddressOf BindDependencyName
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(boundLiteral)
        End Sub

        Public Sub BindDependencyName(sender As Object, e As EventArgs)
            Dim boundLiteral As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            boundLiteral.SetDataBoundString(0, HttpUtility.HtmlEncode(Eval("DependencyName").ToString()))
        End Sub

        ''' <summary>
        ''' Same layout rules as the dependency type column: 50 px header, centred, fixed position,
        ''' no filter.
        ''' </summary>
        Private Function BuildDependencyNameColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildDependencyNameTemplate), Nothing)
            column.DataField = "DependencyName"
            column.UniqueName = "DependencyName"
            column.SortExpression = "DependencyName"
            column.HeaderText = "Dependency Name"
            column.DataType = GetType(String)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            column.HeaderStyle.Width = New Unit(50, UnitType.Pixel)
            column.Reorderable = False
            column.AllowFiltering = False
            Return column
        End Function

        ''' <summary>
        ''' Lays out the recycle-bin cell as a single middle-aligned icon followed by whitespace.
        ''' </summary>
        Private Sub BuildDeletedTemplate(container As Control)
            Dim deletedImage As New Image()
            deletedImage.TemplateControl = Me
            deletedImage.ApplyStyleSheetSkin(Me)
            deletedImage.ID = "DeletedImage"
            deletedImage.BorderWidth = New Unit(0, UnitType.Pixel)
            CType(deletedImage, IAttributeAccessor).SetAttribute("Style", "vertical-align: middle;")
            AddHandler deletedImage.DataBinding, AddressOf BindDeletedImage

            Dim spacer As New LiteralControl(vbCrLf & "                            ")
            spacer.TemplateControl = Me

            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(deletedImage)
            parser.AddParsedSubObject(spacer)
        End Sub

        ''' <summary>
        ''' Shows no.png when the Deleted value's text is exactly "False" and yes.png for any other
        ''' text, including "True" and the empty text of a missing value.
        ''' </summary>
        Public Sub BindDeletedImage(sender As Object, e As EventArgs)
            Dim boundImage As Image = CType(sender, Image)
            Dim container As GridItem = CType(boundImage.BindingContainer, GridItem)
            boundImage.ImageUrl = Convert.ToString(IIf(DataBinder.Eval(container.DataItem, "Deleted").ToString() = "False", "/images/no.png", "/images/yes.png"), CultureInfo.CurrentCulture)
        End Sub

        Private Function BuildDeletedColumn() As GridTemplateColumn
            Dim column As New GridTemplateColumn()
            column.ItemTemplate = New CompiledBindableTemplateBuilder(New BuildTemplateMethod(AddressOf BuildDeletedTemplate), Nothing)
            column.DataField = "Deleted"
            column.UniqueName = "Deleted"
            column.SortExpression = "Deleted"
            column.HeaderText = "Recycle Bin"
            ' Typed as Boolean, so the grid handles sorting and filtering on this column as
            ' Boolean values rather than text.
            column.DataType = GetType(Boolean)
            column.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
            column.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            column.HeaderStyle.Width = New Unit(100, UnitType.Pixel)
            Return column
        End Function

        ''' <summary>
        ''' The order of these calls sets the left-to-right order of the ten grid columns.
        ''' </summary>
        Private Sub BuildGridColumns(columns As GridColumnCollection)
            columns.Add(BuildTreePathColumn())
            columns.Add(BuildPasswordListColumn())
            columns.Add(BuildTitleColumn())
            columns.Add(BuildUserNameColumn())
            columns.Add(BuildDomainOrHostColumn())
            columns.Add(BuildAccountTypeColumn())
            columns.Add(BuildDescriptionColumn())
            columns.Add(BuildDependencyTypeColumn())
            columns.Add(BuildDependencyNameColumn())
            columns.Add(BuildDeletedColumn())
        End Sub

#End Region

#Region " Grid "

        ''' <summary>
        ''' Sets the row keys and pager style before adding the columns.
        ''' </summary>
        Private Sub BuildMasterTableView(tableView As GridTableView)
            ' DataKeyNames keeps these fields for each row on the server, so they can be read back
            ' by row index after a postback.
            tableView.DataKeyNames = New String() {"PasswordID", "Title", "PasswordList", "Description", "UserName", "TreePath", "AccountType", "HostID"}
            ' ClientDataKeyNames exposes the same fields to client-side grid code for each row.
            tableView.ClientDataKeyNames = New String() {"PasswordID", "Title", "PasswordList", "Description", "UserName", "TreePath", "AccountType", "HostID"}
            ' The NextPrev pager shows only previous and next links, with no page numbers.
            tableView.PagerStyle.Mode = GridPagerMode.NextPrev
            BuildGridColumns(tableView.Columns)
        End Sub

        ''' <summary>
        ''' Lets users drag columns to reorder them, applied on the server rather than on the
        ''' client, and highlights rows on hover; column and row resizing are turned off.
        ''' </summary>
        Private Sub BuildClientSettings(settings As GridClientSettings)
            settings.AllowColumnsReorder = True
            ' With client reordering off, a column drag is applied on the server, which rebinds
            ' the grid through NeedDataSource.
            settings.ReorderColumnsOnClient = False
            settings.ColumnsReorderMethod = GridClientSettings.GridColumnsReorderMethod.Reorder
            settings.EnableRowHoverStyle = True
            settings.Resizing.AllowResizeToFit = True
            settings.Resizing.AllowColumnResize = False
            settings.Resizing.AllowRowResize = False
            settings.Resizing.ResizeGridOnColumnResize = False
            settings.Resizing.ClipCellContentOnResize = False
            settings.Resizing.EnableRealTimeResize = False
        End Sub

        ''' <summary>
        ''' Gives the filter drop-down the Metro skin and a 200 ms OutQuint collapse animation.
        ''' </summary>
        Private Sub BuildFilterMenu(menu As GridFilterMenu)
            menu.Skin = "Metro"
            menu.EnableTheming = True
            menu.CollapseAnimation.Type = AnimationType.OutQuint
            menu.CollapseAnimation.Duration = 200
        End Sub

        ''' <summary>
        ''' Builds the records grid and stores it in RadGrid1, which lets the code-behind's
        ''' NeedDataSource handler supply its rows.
        ''' </summary>
        Private Function BuildRadGrid1() As RadGrid
            Dim grid As New RadGrid()
            RadGrid1 = grid
            ' The skin is applied before the explicit settings below, so those settings override
            ' anything the skin sets.
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "RadGrid1"
            grid.AllowPaging = True
            grid.AllowSorting = True
            grid.Skin = "Metro"
            grid.AutoGenerateColumns = False
            ' Turns on the filter row; each column's AutoPostBackOnFilter and Contains settings
            ' decide how its filter acts.
            grid.AllowFilteringByColumn = True
            CType(grid, IAttributeAccessor).SetAttribute("AllowColumnResize", "True")
            grid.ShowStatusBar = True
            ' With LINQ expressions off, the grid applies paging, sorting and filtering to the
            ' DataTable without LINQ.
            grid.EnableLinqExpressions = False
            grid.AllowMultiRowSelection = False
            ' Five rows per page, so 12 records take three pages (5, 5, 2).
            grid.PageSize = 5
            BuildMasterTableView(grid.MasterTableView)
            ' Filtering compares text without regard to case, so "Admin" matches "admin".
            grid.GroupingSettings.CaseSensitive = False
            BuildClientSettings(grid.ClientSettings)
            BuildFilterMenu(grid.FilterMenu)
            Return grid
        End Function

#End Region

#Region " Form "

        ''' <summary>
        ''' An empty hidden field stored in hdnBtnPostback.
        ''' </summary>
        Private Function BuildHdnBtnPostback() As HiddenField
            Dim hidden As New HiddenField()
            hdnBtnPostback = hidden
            hidden.ID = "hdnBtnPostback"
            Return hidden
        End Function

        ''' <summary>
        ''' The script manager must come before the Ajax manager and panel in the form, since they
        ''' rely on it for partial-page updates.
        ''' </summary>
        Private Function BuildRadScriptManager1() As RadScriptManager
            Dim scriptManager As New RadScriptManager()
            RadScriptManager1 = scriptManager
            scriptManager.ID = "RadScriptManager1"
            ' Partial postbacks can take up to 3600 seconds, one hour, before the client gives up.
            scriptManager.AsyncPostBackTimeout = 3600
            Return scriptManager
        End Function

        ''' <summary>
        ''' Builds the Ajax manager stored in RadAjaxManager1; it is added after the script manager,
        ''' which it depends on.
        ''' </summary>
        Private Function BuildRadAjaxManager1() As RadAjaxManager
            Dim ajaxManager As New RadAjaxManager()
            RadAjaxManager1 = ajaxManager
            ajaxManager.ApplyStyleSheetSkin(Me)
            ajaxManager.ID = "RadAjaxManager1"
            ' The timeout is set as a markup-style attribute string, not through a typed property.
            CType(ajaxManager, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
            Return ajaxManager
        End Function

        ''' <summary>
        ''' The host icon shown before the page heading.
        ''' </summary>
        Private Function BuildImage2() As Image
            Dim titleImage As New Image()
            Image2 = titleImage
            titleImage.ApplyStyleSheetSkin(Me)
            titleImage.ID = "Image2"
            titleImage.ImageUrl = "~/images/black-hosts-16.png"
            titleImage.ImageAlign = ImageAlign.Baseline
            Return titleImage
        End Function

        ''' <summary>
        ''' Wraps the heading, prompt and grid in an Ajax panel, so grid paging, sorting and
        ''' filtering update only the panel.
        ''' </summary>
        Private Function BuildMainPanel() As RadAjaxPanel
            Dim panel As New RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            panel.Width = New Unit(100, UnitType.Percentage)
            panel.Height = New Unit(100, UnitType.Percentage)
            panel.CssClass = "mainPanel"
            Dim parser As IParserAccessor = panel
            ' Opens #innerPageContainer, the element whose outer height ResizeWindow measures to
            ' size the pop-up, so its content sets the window height.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & vbTab &
                "<div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf &
                "            <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf &
                vbTab & "<div class=""title"">"))
            parser.AddParsedSubObject(BuildImage2())
            parser.AddParsedSubObject(New LiteralControl("&nbsp;&nbsp;Host Records Exist</div> " & vbCrLf &
                vbTab & "<div class=""line"" style=""width: 260px;""></div>  " & vbCrLf &
                vbCrLf &
                vbTab & "This Host has one or more associated Password records, which are detailed below. Do you wish to delete these Password records, and the Host record now?<br /><br />" & vbCrLf &
                vbCrLf &
                "            "))
            ' The grid sits inside the two container divs, so its height counts toward the window
            ' height.
            parser.AddParsedSubObject(BuildRadGrid1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "</div>" & vbCrLf & "            </div>" & vbCrLf & vbTab & vbTab))
            Return panel
        End Function

        ''' <summary>
        ''' Builds the Yes link; its click handler deletes the records.
        ''' </summary>
        Private Function BuildYesButton() As LinkButton
            Dim button As New LinkButton()
            YesButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "YesButton"
            button.CssClass = "stLink2"
            button.CausesValidation = False
            ' Returning the confirm result from onclick stops the postback when the user cancels,
            ' so YesButton_Click runs only after a confirmed OK.
            button.OnClientClick = "return confirmDelete();"
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Yes - Delete All Records"))
            Return button
        End Function

        ''' <summary>
        ''' Builds the Close link, which shuts the pop-up through Close_Window.
        ''' </summary>
        Private Function BuildNoButton() As LinkButton
            Dim button As New LinkButton()
            NoButton = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "NoButton"
            button.CssClass = "stLink2"
            button.CausesValidation = False
            ' Close_Window closes the hosting RadWindow with the argument "Confirmed".
            button.OnClientClick = "Close_Window();"
            CType(button, IAttributeAccessor).SetAttribute("style", "margin-right: 22px;")
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(New LiteralControl("Close"))
            Return button
        End Function

        ''' <summary>
        ''' Builds the form and fills it in order: hidden field, script manager, Ajax manager, the
        ''' outer container with the Ajax panel, and the footer with the Yes and Close links.
        ''' </summary>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            parser.AddParsedSubObject(BuildHdnBtnPostback())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            ' Must be added before the Ajax manager and panel that depend on it.
            parser.AddParsedSubObject(BuildRadScriptManager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab))
            parser.AddParsedSubObject(BuildRadAjaxManager1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbTab & " <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & vbTab & vbTab))
            parser.AddParsedSubObject(BuildMainPanel())
            ' The footer sits outside MainPanel, so the two links are not inside the Ajax panel.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "         " & vbCrLf & "     <div id=""popupFooter"" class=""popupFooter"">" & vbCrLf & "         "))
            parser.AddParsedSubObject(BuildYesButton())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "         "))
            parser.AddParsedSubObject(BuildNoButton())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "        " & vbTab & vbTab & vbCrLf & vbTab & "</div>" & vbCrLf))
            Return form
        End Function

#End Region

        ''' <summary>
        ''' Sets view-state encryption, initialises the culture, then writes the doctype and html
        ''' tag, the head, the body with the form, and the closing tags, in that order.
        ''' </summary>
        Private Sub BuildControlTree(pageControl As hosts_hostrecordsexist_aspx)
            ' Always encrypts this page's view state, which includes the data keys that
            ' DataKeyNames keeps for each row.
            pageControl.ViewStateEncryptionMode = System.Web.UI.ViewStateEncryptionMode.Always
            ' InitializeCulture runs before any control is created, so culture-sensitive setup in
            ' the tree below uses the request's culture.
            InitializeCulture()
            Dim parser As IParserAccessor = pageControl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildHead1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & vbTab))
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>"))
        End Sub

        ''' <summary>
        ''' The page framework calls this once for each instance before the page lifecycle starts;
        ''' the order of the steps below matters.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' Points this instance at the shared resource before the tree is built, so
            ' RenderSkinCodeBlock can read it when it renders.
            Me.SetStringResourcePointer(stringResource, 0)
            ' Builds the whole control tree, which fills the control fields used by the
            ' code-behind handlers.
            BuildControlTree(Me)
            ' Registers the markup and code-behind files as dependencies of this compiled page.
            AddWrappedFileDependencies(wrappedFileDependencies)
            ' Set after the tree is built; on this page it assigns the ValidateRequestMode
            ' property that the code-behind declares.
            ValidateRequestMode = System.Web.UI.ValidateRequestMode.Disabled
        End Sub

        ''' <summary>
        ''' Returns a fixed value that identifies this page type.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -2052420325
        End Function

        ''' <summary>
        ''' Passes the request straight to the base page handler with no extra work.
        ''' </summary>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
