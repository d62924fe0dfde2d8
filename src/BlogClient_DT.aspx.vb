Public Class BlogClient_DT
	Inherits System.Web.UI.Page

	Protected WithEvents Link1 As System.Web.UI.WebControls.HyperLink
	Protected WithEvents Blog_DT1 As BlogControl.Blog_DT
	Protected WithEvents Link2 As System.Web.UI.WebControls.HyperLink

	Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
		' CODEGEN: This method call is required by the Web Form Designer
		' Do not modify it using the code editor.
		InitializeComponent()
	End Sub

	''' <summary>
	''' This runs on every request, postbacks included, so the query string picks the mode each
	''' time.
	''' </summary>
	Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		'Set the mode of this blog control
		'to either Add (when directed with the proper QueryString)
		'or Edit (when first loaded to allow user to change an existing entry.
		If Request.QueryString("mode") = "add" Then
			Me.Blog_DT1.Mode = BlogControl.BlogMode.Add
			' Both links hide in Add mode and show otherwise, so they change as a pair.
			Link1.Visible = False
			Link2.Visible = False
		Else
			Me.Blog_DT1.Mode = BlogControl.BlogMode.Edit
			Link1.Visible = True
			Link2.Visible = True
		End If

	End Sub

#Region " Web Form Designer Generated Code "

	'This call is required by the Web Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

	End Sub

#End Region

End Class
