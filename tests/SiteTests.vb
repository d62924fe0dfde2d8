Imports System.Collections.Specialized
Imports System.Net
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>Uses the site that start.sh serves, as a browser does.</summary>
Public Class SiteTests
    Private Const Site As String = "http://127.0.0.1:8080/"
    Private ReadOnly Web As New WebClient With {.Encoding = Text.Encoding.UTF8}
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own title; the ampersand
    ''' checks that the title is HTML-encoded on output and decoded on input.
    ''' </summary>
    Private ReadOnly Title As String = "Tom & Jerry " & Guid.NewGuid().ToString()

    ''' <summary>Posts the page's form as shown, hidden fields included, after change.</summary>
    Private Function Submit(ByVal page As String, ByVal change As Action(Of NameValueCollection)) As String
        Dim form As New NameValueCollection
        ' Group 1 is the tag name, group 2 its attributes, and group 3 a textarea's body up to the
        ' next tag; one line break right after the tag is skipped, because HTML drops it too.
        For Each m As Match In Regex.Matches(Web.DownloadString(Site & page), "<(input|textarea)([^>]*)>\r?\n?([^<]*)")
            ' An input without a value attribute yields an empty string here, and so it is still
            ' posted.
            Dim value = If(m.Groups(1).Value = "input", Regex.Match(m.Groups(2).Value, "value=""([^""]*)").Groups(1).Value, m.Groups(3).Value)
            ' Hidden fields such as view state and the Save button are collected here too, so the
            ' post replays the page's state and its click.
            form(Regex.Match(m.Groups(2).Value, "name=""([^""]*)").Groups(1).Value) = WebUtility.HtmlDecode(value)
        Next
        change(form)
        ' The values are posted form-encoded, and the redirect is followed, so the body returned
        ' is the page the redirect leads to.
        Return Text.Encoding.UTF8.GetString(Web.UploadValues(Site & page, form))
    End Function

    ''' <summary>Adds an entry titled Title in Add mode, where the links hide.</summary>
    Private Function Add(ByVal page As String) As String
        Assert.DoesNotContain("<a ", Web.DownloadString(Site & page & "?mode=add"))
        Return Submit(page & "?mode=add", Sub(form)
                ' The key ends with the control's own ID after the container's prefix; Single
                ' fails unless exactly one entry box is on the add page.
                form(form.AllKeys.Single(Function(k) k.EndsWith("$title0"))) = Title
                form(form.AllKeys.Single(Function(k) k.EndsWith("$text0"))) = Title & " text"
            End Sub)
    End Function

    Private Function Shown(ByVal title As String) As String
        Return "<h3>" & WebUtility.HtmlEncode(title) & "</h3>"
    End Function

    <Fact>
    Public Sub WebForm1ListsEveryEntryWithBothLinks()
        Add("WebForm1.aspx")
        Dim page = Web.DownloadString(Site & "WebForm1.aspx")
        Assert.Contains("href=""WebForm1.aspx?mode=add""", page)
        Assert.Contains("href=""BlogClient_DT.aspx""", page)
        ' The date pattern accepts a timestamp such as digits and dashes, a space, digits and
        ' colons, then Z.
        Assert.Matches(Regex.Escape(Shown(Title)) & "<i>[\d-]+ [\d:]+Z</i><p>" & Regex.Escape(WebUtility.HtmlEncode(Title & " text")) & "</p>", page)
    End Sub

    <Fact>
    Public Sub AddingOnWebForm1ReturnsToTheListShowingTheEntry()
        Assert.Contains(Shown(Title), Add("WebForm1.aspx"))
    End Sub

    <Fact>
    Public Sub EditingOnBlogClientDTChangesTheEntry()
        Add("WebForm1.aspx")
        Assert.Contains(WebUtility.HtmlEncode(Title & " new text"), Submit("BlogClient_DT.aspx", Sub(form)
                ' Single holds because Title is unique to this test, so only the entry just added
                ' has it as a value.
                Dim key = form.AllKeys.Single(Function(k) form(k) = Title)
                form(key) = Title & " changed"
                ' The text box shares the title box's index, so a key ending in "$title3" maps to
                ' one ending in "$text3".
                form(key.Replace("title", "text")) = Title & " new text"
            End Sub))
        Dim page = Web.DownloadString(Site & "WebForm1.aspx")
        Assert.Contains(Shown(Title & " changed"), page)
        Assert.Contains("<p>" & WebUtility.HtmlEncode(Title & " new text") & "</p>", page)
        ' The old title being gone shows the edit changed the entry in place.
        Assert.DoesNotContain(Shown(Title), page)
    End Sub

    <Fact>
    Public Sub AddingOnBlogClientDTShowsOnBothPages()
        Assert.Contains(WebUtility.HtmlEncode(Title & " text"), Add("BlogClient_DT.aspx"))
        Assert.Contains(Shown(Title), Web.DownloadString(Site & "WebForm1.aspx"))
    End Sub

End Class
