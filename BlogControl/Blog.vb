Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Enum BlogMode
    Add
    Edit
End Enum

''' <summary>
''' A blog kept in App_Data/blog.xml: Mode "Add" adds an entry, "Edit" edits them all, any other
''' lists them. Mode is read at the control's Load, after the page's, and the post after that.
''' </summary>
Public Class Blog
    Inherits Control
    Implements INamingContainer

    Public Property Mode As String
    ''' <summary>
    ''' Root of the loaded XML; an entry created in Add mode is appended here, so saving this root
    ''' writes the new entry along with the old ones.
    ''' </summary>
    Private entries As XElement
    ''' <summary>
    ''' Holds the same XElement objects that sit under entries, so text written to them in
    ''' Save_Click reaches the file when entries is saved; index i pairs with the text box IDs
    ''' "title" &amp; i and "text" &amp; i.
    ''' </summary>
    Private ReadOnly editing As New List(Of XElement)
    Private path As String

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        path = Context.Server.MapPath("~/App_Data/blog.xml")
        ' With no file yet, an empty blog root is used, so Edit shows only a Save button and Add
        ' starts the first entry.
        entries = If(IO.File.Exists(path), XElement.Load(path), <blog/>)
        If Mode = "Add" Then
            ' The "u" format gives a sortable universal time ending in Z.
            editing.Add(<entry posted=<%= DateTime.UtcNow.ToString("u") %>><title/><text/></entry>)
            entries.Add(editing(0))
        ElseIf Mode = "Edit" Then
            editing.AddRange(entries.<entry>)
        Else
            For Each entry In entries.<entry>
                Controls.Add(New LiteralControl(String.Format("<h3>{0}</h3><i>{1}</i><p>{2}</p>",
                    HttpUtility.HtmlEncode(entry.<title>.Value), entry.@posted, HttpUtility.HtmlEncode(entry.<text>.Value))))
            Next
            ' In list mode there are no text boxes or Save button, so a post has nothing to save.
            Return
        End If
        ' The boxes are rebuilt with the same IDs on every load, so posted values are restored
        ' into them before the Click handler reads them.
        For i = 0 To editing.Count - 1
            Controls.Add(New TextBox With {.ID = "title" & i, .Text = editing(i).<title>.Value})
            Controls.Add(New TextBox With {.ID = "text" & i, .Text = editing(i).<text>.Value, .TextMode = TextBoxMode.MultiLine})
            Controls.Add(New LiteralControl("<br/>"))
        Next
        Dim save As New Button With {.ID = "save", .Text = "Save"}
        AddHandler save.Click, AddressOf Save_Click
        Controls.Add(save)
    End Sub

    Private Sub Save_Click(ByVal sender As Object, ByVal e As EventArgs)
        For i = 0 To editing.Count - 1
            editing(i).<title>.Value = CType(FindControl("title" & i), TextBox).Text
            editing(i).<text>.Value = CType(FindControl("text" & i), TextBox).Text
        Next
        ' Creates App_Data when it does not exist yet, since the first save may run before the
        ' file does.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        entries.Save(path)
        ' Request.Path has no query string, and the redirect turns the post into a plain GET of
        ' that path.
        Page.Response.Redirect(Page.Request.Path)
    End Sub

End Class

''' <summary>The blog control with its mode typed as BlogMode.</summary>
Public Class Blog_DT
    Inherits Blog

    Public Shadows WriteOnly Property Mode As BlogMode
        Set(ByVal value As BlogMode)
            ' An enum's ToString gives its member name, "Add" or "Edit", which is the exact text
            ' OnLoad compares.
            MyBase.Mode = value.ToString()
        End Set
    End Property

End Class
