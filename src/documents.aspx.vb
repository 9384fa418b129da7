' Stand-in for the application's documents page: fills the session and opens the dialog.
Public Class documents
  Inherits System.Web.UI.Page

  Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
    For Each Name As String In {"DocumentID", "PasswordID", "PasswordListID", "Title", "PasswordList", "LinkID"}
      Session(Name) = Request.QueryString(Name)
    Next

    Response.Redirect("editdocument.aspx?PasswordListDocument=" & (LCase(Request.QueryString("PasswordListDocument")) = "true") & "&Folder=" & Server.UrlEncode(Request.QueryString("Folder")))
  End Sub
End Class
