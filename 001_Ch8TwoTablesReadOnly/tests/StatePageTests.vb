Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Jobs 1 and 2 through the site that ./start 001 serves, as a browser uses the page: one
''' client keeps the session cookie, and a change of state posts the page's hidden fields back.
''' </summary>
Public Class StatePageTests
    Private Const PageUrl As String = "http://127.0.0.1:8081/Ch8_Two_Tables_Read_OnlyForm.aspx"
    Private ReadOnly client As New HttpClient()

    ''' <summary>
    ''' Imitates the browser's postback: it posts every hidden input back decoded, then marks
    ''' ddlState as the event source with the new code; the pattern only matches inputs whose
    ''' attributes run type, name, id, value in that order.
    ''' </summary>
    Private Function ChooseState(ByVal page As String, ByVal stateCode As String) As String
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(page, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            ' Values are decoded here because FormUrlEncodedContent encodes them again.
            fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        fields("__EVENTTARGET") = "ddlState"
        fields("ddlState") = stateCode
        Dim response As HttpResponseMessage = client.PostAsync(PageUrl, New FormUrlEncodedContent(fields)).Result
        Dim html As String = response.Content.ReadAsStringAsync().Result
        ' The response body is the failure message, so a server error page shows in the test
        ' output.
        Assert.True(response.IsSuccessStatusCode, html)
        Return html
    End Function

    Private Shared Function StateCodes(ByVal page As String) As String()
        ' Takes every option on the page, in page order, whatever select it belongs to.
        Return Regex.Matches(page, "<option[^>]*value=""([^""]*)""").Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    Private Shared Function StateName(ByVal page As String) As String
        ' Yields an empty string when the txtStateCode input or its value is absent.
        Dim textBox As String = Regex.Match(page, "<input[^>]*name=""txtStateCode""[^>]*>").Value
        Return WebUtility.HtmlDecode(Regex.Match(textBox, "value=""([^""]*)""").Groups(1).Value)
    End Function

    ' The Last Name of each guest row in dgGuests; the first row is the grid's header.
    Private Shared Function GuestLastNames(ByVal page As String) As String()
        ' Singleline lets the lazy match span lines, ending at the first closing table tag.
        Dim grid As String = Regex.Match(page, "<table[^>]*id=""dgGuests"".*?</table>", RegexOptions.Singleline).Value
        ' An empty match means dgGuests was not rendered.
        Assert.NotEqual("", grid)
        Return Regex.Matches(grid, "<tr>\s*<td>([^<]*)</td>").Skip(1).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact()> Public Sub FirstLoadListsTheStatesAndShowsTheFirstStateWithItsGuests()
        Dim page As String = client.GetStringAsync(PageUrl).Result

        Assert.Equal(New String() {"CA", "NV", "OR"}, StateCodes(page))
        Assert.Equal("California", StateName(page))
        Assert.Equal(New String() {"Alvarez", "Baker"}, GuestLastNames(page))
    End Sub

    <Fact()> Public Sub ChoosingAStateShowsItsNameAndOnlyItsGuests()
        Dim page As String = ChooseState(client.GetStringAsync(PageUrl).Result, "OR")
        Assert.Equal("Oregon", StateName(page))
        Assert.Equal(New String() {"Nguyen"}, GuestLastNames(page))

        ' Posts from the previous response, so the second change carries the hidden fields the
        ' first one returned.
        page = ChooseState(page, "NV")
        Assert.Equal("Nevada", StateName(page))
        ' Nevada has no guests, yet dgGuests must still render, because GuestLastNames asserts the
        ' grid exists.
        Assert.Empty(GuestLastNames(page))
    End Sub
End Class
