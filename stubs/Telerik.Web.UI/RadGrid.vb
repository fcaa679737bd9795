' Stands in for the commercial Telerik.Web.UI library's RadGrid, which no registry here serves, with
' only the members that the page calls. It asks for its rows through NeedDataSource on every request,
' then filters, sorts and pages them through a DataView and instantiates each column's ItemTemplate
' into the cells of one GridItem a row. Sort, page and filter are kept across postbacks. The client
' settings, the filter menu, ShowStatusBar and ClientDataKeyNames are kept as settings only.
Imports System.Text.RegularExpressions

Namespace Telerik.Web.UI
    Public Enum GridKnownFunction
        NoFilter
        Contains
    End Enum

    Public Enum GridPagerMode
        NextPrev
    End Enum

    Public Enum AnimationType
        None
        OutQuint
    End Enum

    Public Class GridTemplateColumn
        Public Property ItemTemplate As ITemplate
        Public Property DataField As String
        Public Property UniqueName As String
        Public Property SortExpression As String
        Public Property HeaderText As String
        Public Property DataType As Type = GetType(String)
        Public ReadOnly Property HeaderStyle As New TableItemStyle()
        Public ReadOnly Property ItemStyle As New TableItemStyle()
        Public Property AutoPostBackOnFilter As Boolean
        Public Property CurrentFilterFunction As GridKnownFunction
        Public Property AllowFiltering As Boolean = True
        Public Property Reorderable As Boolean = True
    End Class

    Public Class GridColumnCollection
        Inherits ObjectModel.Collection(Of GridTemplateColumn)
    End Class

    Public Class GridPagerStyle
        Public Property Mode As GridPagerMode
    End Class

    Public Class GridTableView
        Public Property DataKeyNames As String()
        Public Property ClientDataKeyNames As String()
        Public ReadOnly Property PagerStyle As New GridPagerStyle()
        Public ReadOnly Property Columns As New GridColumnCollection()
    End Class

    Public Class GridResizing
        Public Property AllowResizeToFit As Boolean
        Public Property AllowColumnResize As Boolean
        Public Property AllowRowResize As Boolean
        Public Property ResizeGridOnColumnResize As Boolean
        Public Property ClipCellContentOnResize As Boolean
        Public Property EnableRealTimeResize As Boolean
    End Class

    Public Class GridClientSettings
        Public Enum GridColumnsReorderMethod
            Swap
            Reorder
        End Enum

        Public Property AllowColumnsReorder As Boolean
        Public Property ReorderColumnsOnClient As Boolean
        Public Property ColumnsReorderMethod As GridColumnsReorderMethod
        Public Property EnableRowHoverStyle As Boolean
        Public ReadOnly Property Resizing As New GridResizing()
    End Class

    Public Class AnimationSettings
        Public Property Type As AnimationType
        Public Property Duration As Integer
    End Class

    Public Class GridFilterMenu
        Public Property Skin As String
        Public Property EnableTheming As Boolean
        Public ReadOnly Property CollapseAnimation As New AnimationSettings()
    End Class

    Public Class GridGroupingSettings
        Public Property CaseSensitive As Boolean = True
    End Class

    ''' <summary>One row of the current page: the naming and binding container of its cells.</summary>
    Public Class GridItem
        Inherits TableRow
        Implements INamingContainer, IDataItemContainer

        Public Sub New(dataItem As Object, dataItemIndex As Integer, displayIndex As Integer)
            _DataItem = dataItem
            _DataItemIndex = dataItemIndex
            _DisplayIndex = displayIndex
        End Sub

        Public ReadOnly Property DataItem As Object Implements IDataItemContainer.DataItem
        Public ReadOnly Property DataItemIndex As Integer Implements IDataItemContainer.DataItemIndex
        Public ReadOnly Property DisplayIndex As Integer Implements IDataItemContainer.DisplayIndex
    End Class

    Public Class RadGrid
        Inherits WebControl
        Implements INamingContainer, IPostBackEventHandler

        Public Property AllowPaging As Boolean
        Public Property AllowSorting As Boolean
        Public Property Skin As String
        Public Property AutoGenerateColumns As Boolean = True
        Public Property AllowFilteringByColumn As Boolean
        Public Property ShowStatusBar As Boolean
        Public Property EnableLinqExpressions As Boolean = True
        Public Property AllowMultiRowSelection As Boolean
        Public Property PageSize As Integer = 10
        Public Property DataSource As Object
        Public ReadOnly Property MasterTableView As New GridTableView()
        Public ReadOnly Property GroupingSettings As New GridGroupingSettings()
        Public ReadOnly Property ClientSettings As New GridClientSettings()
        Public ReadOnly Property FilterMenu As New GridFilterMenu()

        ''' <summary>Raised when the grid needs its rows; the handler sets DataSource to a DataTable.</summary>
        Public Event NeedDataSource As EventHandler

        Private ReadOnly filterBoxes As New Dictionary(Of GridTemplateColumn, TextBox)
        Private ReadOnly items As New List(Of GridItem)
        Private pageCount As Integer

        Private Property SortExpression As String
            Get
                Return CStr(ViewState("SortExpression"))
            End Get
            Set(value As String)
                ViewState("SortExpression") = value
            End Set
        End Property

        Private Property SortDescending As Boolean
            Get
                Return CBool(If(ViewState("SortDescending"), False))
            End Get
            Set(value As Boolean)
                ViewState("SortDescending") = value
            End Set
        End Property

        Private Property CurrentPageIndex As Integer
            Get
                Return CInt(If(ViewState("CurrentPageIndex"), 0))
            End Get
            Set(value As Integer)
                ViewState("CurrentPageIndex") = value
            End Set
        End Property

        ''' <summary>The filter boxes exist before postback data is loaded, so that they keep their text.</summary>
        Protected Overrides Sub OnInit(e As EventArgs)
            MyBase.OnInit(e)
            If Not AllowFilteringByColumn Then Return
            For Each column In MasterTableView.Columns
                If Not column.AllowFiltering Then Continue For
                Dim box As New TextBox() With {.ID = "Filter_" & column.UniqueName, .AutoPostBack = column.AutoPostBackOnFilter, .CssClass = "rgFilterBox"}
                ' A new filter starts again at the first page.
                AddHandler box.TextChanged, Sub() CurrentPageIndex = 0
                filterBoxes.Add(column, box)
                Controls.Add(box)
            Next
        End Sub

        Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim command As String() = eventArgument.Split("$"c)
            If command(0) = "Sort" Then
                SortDescending = command(1) = SortExpression AndAlso Not SortDescending
                SortExpression = command(1)
            ElseIf command(0) = "Page" Then
                CurrentPageIndex += If(command(1) = "Next", 1, -1)
            End If
        End Sub

        ''' <summary>A DataColumn-style expression keeping the rows whose value contains the text, matched as written.</summary>
        Private Shared Function ContainsExpression(column As DataColumn, text As String) As String
            Dim field As String = "[" & column.ColumnName & "]"
            If column.DataType IsNot GetType(String) Then field = "Convert(" & field & ", 'System.String')"
            Return field & " LIKE '%" & Regex.Replace(text, "[\[\]*%]", "[$0]").Replace("'", "''") & "%'"
        End Function

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ' Here the grid raises NeedDataSource on every PreRender, so the rows are fetched
            ' again on every request. The Telerik RadGrid raises it only when it has to bind, such
            ' as on the first load or after a sort, page or filter command.
            RaiseEvent NeedDataSource(Me, EventArgs.Empty)
            ' This stub accepts only a DataTable, and any other DataSource fails this cast. The
            ' Telerik RadGrid also binds other enumerable sources.
            Dim table As DataTable = CType(DataSource, DataTable)
            table.CaseSensitive = GroupingSettings.CaseSensitive
            Dim view As New DataView(table)
            Dim filters As New List(Of String)
            For Each pair In filterBoxes
                If pair.Value.Text <> "" AndAlso pair.Key.CurrentFilterFunction = GridKnownFunction.Contains Then
                    filters.Add(ContainsExpression(table.Columns(pair.Key.DataField), pair.Value.Text))
                End If
            Next
            view.RowFilter = String.Join(" AND ", filters)
            If AllowSorting AndAlso Not String.IsNullOrEmpty(SortExpression) Then
                view.Sort = "[" & SortExpression & "]" & If(SortDescending, " DESC", " ASC")
            End If

            Dim first As Integer = 0
            Dim size As Integer = view.Count
            If AllowPaging Then
                pageCount = Math.Max(1, CInt(Math.Ceiling(view.Count / PageSize)))
                CurrentPageIndex = Math.Max(0, Math.Min(CurrentPageIndex, pageCount - 1))
                first = CurrentPageIndex * PageSize
                size = Math.Min(PageSize, view.Count - first)
            End If
            For index As Integer = first To first + size - 1
                Dim item As New GridItem(view(index), index, index - first) With {.ID = "Item" & (index - first), .CssClass = If((index - first) Mod 2 = 0, "rgRow", "rgAltRow")}
                items.Add(item)
                Controls.Add(item)
                For Each column In MasterTableView.Columns
                    Dim cell As New TableCell()
                    cell.ApplyStyle(column.ItemStyle)
                    item.Cells.Add(cell)
                    column.ItemTemplate.InstantiateIn(cell)
                Next
                item.DataBind()
            Next
        End Sub

        Private Sub RenderPostBackLink(writer As HtmlTextWriter, argument As String, text As String)
            writer.AddAttribute(HtmlTextWriterAttribute.Href, Page.ClientScript.GetPostBackClientHyperlink(Me, argument))
            writer.RenderBeginTag(HtmlTextWriterTag.A)
            writer.WriteEncodedText(text)
            writer.RenderEndTag()
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            Dim columns As GridColumnCollection = MasterTableView.Columns
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "RadGrid RadGrid_" & Skin)
            writer.RenderBeginTag(HtmlTextWriterTag.Div)
            writer.AddAttribute(HtmlTextWriterAttribute.Class, "rgMasterTable")
            writer.RenderBeginTag(HtmlTextWriterTag.Table)
            writer.RenderBeginTag(HtmlTextWriterTag.Thead)
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)
            For Each column In columns
                column.HeaderStyle.AddAttributesToRender(writer)
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "rgHeader")
                writer.RenderBeginTag(HtmlTextWriterTag.Th)
                If AllowSorting AndAlso Not String.IsNullOrEmpty(column.SortExpression) Then
                    RenderPostBackLink(writer, "Sort$" & column.SortExpression, column.HeaderText)
                    If column.SortExpression = SortExpression Then
                        writer.Write("<span class=""" & If(SortDescending, "rgSortDesc", "rgSortAsc") & """></span>")
                    End If
                Else
                    writer.WriteEncodedText(column.HeaderText)
                End If
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
            If AllowFilteringByColumn Then
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "rgFilterRow")
                writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                For Each column In columns
                    writer.RenderBeginTag(HtmlTextWriterTag.Td)
                    If filterBoxes.ContainsKey(column) Then filterBoxes(column).RenderControl(writer)
                    writer.RenderEndTag()
                Next
                writer.RenderEndTag()
            End If
            writer.RenderEndTag()
            writer.RenderBeginTag(HtmlTextWriterTag.Tbody)
            For Each item In items
                item.RenderControl(writer)
            Next
            writer.RenderEndTag()
            If AllowPaging Then
                writer.AddAttribute(HtmlTextWriterAttribute.Class, "rgPager")
                writer.RenderBeginTag(HtmlTextWriterTag.Tr)
                writer.AddAttribute(HtmlTextWriterAttribute.Colspan, columns.Count.ToString())
                writer.RenderBeginTag(HtmlTextWriterTag.Td)
                If CurrentPageIndex > 0 Then RenderPostBackLink(writer, "Page$Prev", "Previous")
                writer.Write(" <span class=""rgInfoPart"">Page " & (CurrentPageIndex + 1) & " of " & pageCount & "</span> ")
                If CurrentPageIndex < pageCount - 1 Then RenderPostBackLink(writer, "Page$Next", "Next")
                writer.RenderEndTag()
                writer.RenderEndTag()
            End If
            writer.RenderEndTag()
            writer.RenderEndTag()
        End Sub
    End Class
End Namespace
