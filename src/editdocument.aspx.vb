' Edits the name and description of a stored document. On first load it calls
' Common.QuerySessionStatus with the request path, adds page styling, and fills the text boxes
' from the row whose DocumentID matches the session value. The PasswordListDocument query-string
' flag picks between a password list's documents and a password's documents, both when loading and
' when saving. A password document is saved once from session values, or once for each password
' sharing the session LinkID when one is set. After saving, a startup script closes the window and
' rebinds its caller.
Imports System.Data.OleDb
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Telerik.Web.UI
Imports System.Configuration
Imports Passwordstate

Public Class passwords_documents_editdocument
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

  Protected WithEvents litHead As Global.System.Web.UI.WebControls.Literal
  Protected WithEvents RadCodeBlock1 As Global.Telerik.Web.UI.RadCodeBlock
  Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead
  Protected WithEvents RadScriptManager1 As Global.Telerik.Web.UI.RadScriptManager
  Protected WithEvents RadAjaxManager1 As Global.Telerik.Web.UI.RadAjaxManager
  Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image
  Protected WithEvents RadCodeBlock3 As Global.Telerik.Web.UI.RadCodeBlock
  Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
  Protected WithEvents DocumentName As Global.System.Web.UI.WebControls.TextBox
  Protected WithEvents FileNameDIV As Global.System.Web.UI.HtmlControls.HtmlGenericControl
  Protected WithEvents Label7 As Global.System.Web.UI.WebControls.Label
  Protected WithEvents Description As Global.System.Web.UI.WebControls.TextBox
  Protected WithEvents MyFieldSet As Global.System.Web.UI.HtmlControls.HtmlGenericControl
  Protected WithEvents SaveButton As Global.System.Web.UI.WebControls.LinkButton
  Protected WithEvents CancelButton As Global.System.Web.UI.WebControls.LinkButton
  Protected WithEvents MainPanel As Global.Telerik.Web.UI.RadAjaxPanel
  Protected WithEvents SaveChangesButton As Global.System.Web.UI.WebControls.LinkButton
  Protected WithEvents HiddenDocumentName As Global.System.Web.UI.WebControls.TextBox
  Protected WithEvents HiddenDescription As Global.System.Web.UI.WebControls.TextBox
  Protected WithEvents LinkID As Global.System.Web.UI.WebControls.TextBox
  Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

  Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
    ' Fields load only on the first request, so a postback from Save keeps the user's edits
    ' instead of overwriting them with the stored values.
    If Not Page.IsPostBack Then
      Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

      litHead.Text = Environment.NewLine & Common.ReturnCSSStyling()
      
      PopulateFields()
      
      LinkID.Text = Session("LinkID")

      DocumentName.Focus()
    End If
  End Sub


  Sub PopulateFields()
    Dim dataReader As OleDbDataReader = Nothing
    Dim sql As String = ""

    ' The OLE DB provider name is put in front of the configured connection string, so that string
    ' must not name a provider of its own.
    Dim myConnection As OleDbConnection = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
    ' The command is created with empty SQL and replaced later, so the Finally block always has a
    ' command to dispose.
    Dim myCommand As OleDbCommand = New OleDbCommand(sql, myConnection)
    myConnection.Open()
    Try
      sql = "SELECT DocumentName, DocumentDescription "

      ' The query-string text is converted to a Boolean, so a value of True reads from
      ' PasswordListDocuments and False reads from PasswordDocuments.
      If Request.QueryString("PasswordListDocument") Then
        sql &= "FROM [PasswordListDocuments] "
      Else
        sql &= "FROM [PasswordDocuments] "
      End If

      sql &= "WHERE (DocumentID = ?)"

      myCommand = New OleDbCommand(sql, myConnection)
      ' OLE DB binds parameters by position, so this value fills the single ? placeholder and its
      ' name is not used for matching.
      myCommand.Parameters.AddWithValue("DocumentID", Session("DocumentID"))

      dataReader = myCommand.ExecuteReader
      If dataReader.HasRows Then

        ' If more than one row matched, the fields end up holding the values from the last row
        ' read.
        While dataReader.Read()

          DocumentName.Text = dataReader("DocumentName").ToString
          Description.Text = dataReader("DocumentDescription").ToString

        End While
      End If
    Finally
      ' The null-conditional call is needed because the reader stays Nothing if ExecuteReader
      ' throws.
      dataReader?.Dispose()
      myCommand.Dispose()
      myConnection.Dispose()
    End Try
  End Sub


  Protected Sub SaveButton_Click(sender As Object, e As System.EventArgs) Handles SaveButton.Click
    ' This tests the same flag as PopulateFields, so changes are saved to the same kind of
    ' document that was loaded.
    If Request.QueryString("PasswordListDocument") Then
      SavePasswordListDocumentProperties()
    Else
      SavePasswordDocumentProperties()
    End If
  End Sub

  Sub SavePasswordDocumentProperties()
    Dim sql As String = ""
    Dim SessionLinkID As String = Convert.ToString(Session("LinkID"))

    ' A missing or empty LinkID makes the string empty, so the else branch saves once using the
    ' password and list values kept in session.
    If SessionLinkID <> "" Then
      Dim myConnection2 As OleDbConnection = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
      Dim myCommand2 As OleDbCommand = New OleDbCommand(sql, myConnection2)
      myConnection2.Open()
      Dim dataReader2 As OleDbDataReader = Nothing
      Try
        ' The join adds each linked password's list name, which is passed to the save call along
        ' with the IDs and title.
        sql = "SELECT Passwords.PasswordID, Passwords.Title, PasswordLists.PasswordList, Passwords.PasswordListID "
        sql &= "FROM [Passwords] "
        sql &= "INNER JOIN [PasswordLists] ON PasswordLists.PasswordListID = Passwords.PasswordListID "
        sql &= "WHERE (Passwords.LinkID = ?)"

        myCommand2 = New OleDbCommand(sql, myConnection2)
        myCommand2.Parameters.AddWithValue("LinkID", SessionLinkID)

        dataReader2 = myCommand2.ExecuteReader
        If dataReader2.HasRows Then

          While dataReader2.Read()

            ' This runs once per linked password, giving the same document name and description to
            ' each one. For example, three passwords sharing a LinkID cause three calls.
            Document.SavePasswordDocumentProperties(Session("DocumentID"), dataReader2("PasswordID"), dataReader2("PasswordListID"), dataReader2("Title"), dataReader2("PasswordList"), Description.Text, DocumentName.Text)

          End While
        End If
      Finally
        dataReader2?.Dispose()
        myCommand2.Dispose()
        myConnection2.Dispose()
      End Try
    Else
      Document.SavePasswordDocumentProperties(Session("DocumentID"), Session("PasswordID"), Session("PasswordListID"), Session("Title"), Session("PasswordList"), Description.Text, DocumentName.Text)
    End If

    Dim script As String = "CloseAndRebind('Document successfully updated.');"

    ' The key CloseWindow keeps the close script from being registered more than once for this
    ' page type in the same response.
    ScriptManager.RegisterStartupScript(Me, Me.GetType(), "CloseWindow", script, True)
  End Sub

  Sub SavePasswordListDocumentProperties()

    ' The Folder query-string value is passed through unchanged. List documents have no LinkID
    ' branch and are saved once.
    Document.SavePasswordListDocumentProperties(Session("DocumentID"), Session("PasswordListID"), Session("PasswordList"), Description.Text, DocumentName.Text, Request.QueryString("Folder"))

    Dim script As String = "CloseAndRebind('Document successfully updated.');"

    ScriptManager.RegisterStartupScript(Me, Me.GetType(), "CloseWindow", script, True)
  End Sub

End Class
