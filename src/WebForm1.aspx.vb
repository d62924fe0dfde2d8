Public Class WebForm1
    Inherits System.Web.UI.Page

    Protected WithEvents Link1 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Link2 As System.Web.UI.WebControls.HyperLink
    Protected WithEvents Blog1 As BlogControl.Blog

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' This runs on every request, postbacks included, so the query string picks the mode each
    ''' time.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Set the mode of this blog control
        'to either Add (when directed with the proper QueryString)
        'or Display (when first loaded to allow user to change an existing entry.
        If Request.QueryString("mode") = "add" Then
            ' Mode is given as text here rather than an enum, so a misspelt value is not caught
            ' when compiling.
            Me.Blog1.Mode = "Add"
            Link1.Visible = False
            Link2.Visible = False
        Else
            Me.Blog1.Mode = "Display"
            Link1.Visible = True
            Link2.Visible = True
        End If

    End Sub

End Class
