''' <summary>
''' The pop-up for one host as a browser holds it: the last page that it got, whose form it posts
''' back as __doPostBack does.
''' </summary>
Public Class PopUp
    Public Const Site As String = "https://127.0.0.1:8443"
    Private Shared ReadOnly Client As HttpClient = CreateClient()
    Public ReadOnly Url As String
    Public Property Html As String

    Private Shared Function CreateClient() As HttpClient
        ' The site's certificate is self-signed, made when it starts.
        Return New HttpClient(New HttpClientHandler() With {.AllowAutoRedirect = False, .ServerCertificateCustomValidationCallback = Function(request, certificate, chain, errors) True})
    End Function

    Public Shared Function Fetch(address As String) As HttpResponseMessage
        Return Client.GetAsync(address).Result
    End Function

    Private Shared Function Read(response As HttpResponseMessage) As String
        Dim text As String = response.Content.ReadAsStringAsync().Result
        Assert.True(response.StatusCode = HttpStatusCode.OK, text)
        Return text
    End Function

    Public Sub New(hostId As String)
        Url = Site & "/hosts/hostrecordsexist.aspx?HostID=" & hostId
        Html = Read(Fetch(Url))
    End Sub

    Public Sub PostBack(target As String, Optional argument As String = "", Optional changedField As String = Nothing, Optional changedValue As String = Nothing)
        Dim fields As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input [^>]*>")
            fields(Regex.Match(input.Value, "name=""([^""]+)""").Groups(1).Value) = WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        fields("__EVENTTARGET") = target
        fields("__EVENTARGUMENT") = argument
        If changedField IsNot Nothing Then fields(changedField) = changedValue
        Html = Read(Client.PostAsync(Url, New FormUrlEncodedContent(fields)).Result)
    End Sub

    ''' <summary>Types the text into a column's filter box, which then posts back.</summary>
    Public Sub Filter(column As String, text As String)
        PostBack("RadGrid1$Filter_" & column, "", "RadGrid1$Filter_" & column, text)
    End Sub

    ''' <summary>The cells of the grid's rows on this page, as HTML.</summary>
    Public Function Rows() As List(Of String())
        Return Regex.Matches(Html, "<tr id=""RadGrid1_Item.*?</tr>", RegexOptions.Singleline).Cast(Of Match)().Select(
            Function(row) Regex.Matches(row.Value, "<td[^>]*>(.*?)</td>", RegexOptions.Singleline).Cast(Of Match)().Select(Function(cell) cell.Groups(1).Value.Trim()).ToArray()).ToList()
    End Function

    Public Function Titles() As String()
        Return Rows().Select(Function(cells) WebUtility.HtmlDecode(cells(2))).ToArray()
    End Function

    ''' <summary>The rows of every page, going to the next page until there is none.</summary>
    Public Function Pages() As List(Of List(Of String()))
        Dim result As New List(Of List(Of String())) From {Rows()}
        While Html.Contains("Page$Next")
            PostBack("RadGrid1", "Page$Next")
            result.Add(Rows())
        End While
        Return result
    End Function
End Class
