Imports System.Data.OleDb
Imports System.Configuration

Namespace Passwordstate
  Public Class Document
    ''' <summary>
    ''' Updates the name and description of the matching row in [PasswordDocuments] through
    ''' SaveDocumentProperties.
    ''' </summary>
    Public Shared Sub SavePasswordDocumentProperties(DocumentID As Object, PasswordID As Object, PasswordListID As Object, Title As Object, PasswordList As Object, Description As String, DocumentName As String)
      SaveDocumentProperties("[PasswordDocuments]", DocumentID, Description, DocumentName)
    End Sub

    ''' <summary>
    ''' Same update against [PasswordListDocuments], so a password document that shares the
    ''' DocumentID stays unchanged.
    ''' </summary>
    Public Shared Sub SavePasswordListDocumentProperties(DocumentID As Object, PasswordListID As Object, PasswordList As Object, Description As String, DocumentName As String, Folder As String)
      SaveDocumentProperties("[PasswordListDocuments]", DocumentID, Description, DocumentName)
    End Sub

    ''' <summary>
    ''' Table is joined into the SQL text, so it must be one of the fixed bracketed names passed by
    ''' the callers above; the values travel as ? placeholders instead.
    ''' </summary>
    Private Shared Sub SaveDocumentProperties(Table As String, DocumentID As Object, Description As String, DocumentName As String)
      Dim myConnection As OleDbConnection = New OleDbConnection("Provider=SQLNCLI11;" & ConfigurationManager.ConnectionStrings("PasswordstateConnectionString").ConnectionString)
      myConnection.Open()

      Dim myCommand As OleDbCommand = New OleDbCommand("UPDATE " & Table & " SET DocumentName = ?, DocumentDescription = ? WHERE (DocumentID = ?)", myConnection)
      Try
        ' OLE DB binds placeholders by position, not by name, so these three must stay in the
        ' order name, description, ID, as in the SQL.
        myCommand.Parameters.AddWithValue("DocumentName", DocumentName)
        myCommand.Parameters.AddWithValue("DocumentDescription", Description)
        myCommand.Parameters.AddWithValue("DocumentID", DocumentID)
        myCommand.ExecuteNonQuery()
      Finally
        myCommand.Dispose()
        myConnection.Dispose()
      End Try
    End Sub
  End Class
End Namespace
