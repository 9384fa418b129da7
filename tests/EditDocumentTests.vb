Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

' Opening, saving and an expired session, through the documents page of the app that ./start serves.
Public Class EditDocumentTests
  Private ReadOnly Site As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("PORT"), "8080") & "/"
  ''' <summary>
  ''' The client keeps cookies by default, so the session set by documents.aspx carries over into
  ''' the dialog and its postback.
  ''' </summary>
  Private ReadOnly Client As New HttpClient()
  Private Page As String
  Private PageUrl As Uri

  ''' <summary>
  ''' xUnit builds a new instance for each test, so these rows are reseeded before each one; REPLACE
  ''' restores names that an earlier save changed.
  ''' </summary>
  Public Sub New()
    Process.Start("sqlite3", {AppContext.BaseDirectory & "../../../../src/App_Data/documents.db", "
      REPLACE INTO PasswordDocuments VALUES (91, 'A', 'a'), (92, 'B', 'b'), (93, 'C', 'c'), (94, 'D', 'd');
      REPLACE INTO PasswordListDocuments VALUES (91, 'E', 'e'), (94, 'F', 'f');
      REPLACE INTO PasswordLists VALUES (91, 'N');
      REPLACE INTO Passwords VALUES (91, 'R', 91, 'L3');"}).WaitForExit()
  End Sub

  ' Opens the dialog and returns the name and description it shows.
  Private Async Function Open(Query As String) As Task(Of String)
    Dim Response = Await Client.GetAsync(Site & "documents.aspx?" & Query)
    Page = Await Response.Content.ReadAsStringAsync()
    ' The redirect is followed, so this is the editdocument.aspx address that Save posts back to.
    PageUrl = Response.RequestMessage.RequestUri
    ' Empty fields, or no match, yield empty groups, so the result is "|", as for DocumentID 99.
    Dim Shown = Regex.Match(Page, "value=""([^""]*)"" name=""DocumentName""[\s\S]*?id=""Description"">\s*([^<]*)<")
    Return Shown.Groups(1).Value & "|" & Shown.Groups(2).Value
  End Function

  Private Async Function Save(Query As String) As Task
    Await Open(Query)
    Dim Fields = New Dictionary(Of String, String) From {{"__EVENTTARGET", "SaveButton"}, {"DocumentName", "New"}, {"Description", "new"}}
    ' The page's view state and event validation are echoed back so the server treats the post as
    ' a click on its own Save button.
    For Each Hidden In Regex.Matches(Page, "name=""(__VIEWSTATE|__EVENTVALIDATION)"" id=""\w+"" value=""([^""]*)""")
      Fields(Hidden.Groups(1).Value) = Hidden.Groups(2).Value
    Next
    Page = Await (Await Client.PostAsync(PageUrl, New FormUrlEncodedContent(Fields))).Content.ReadAsStringAsync()
  End Function

  <Fact>
  Public Async Function OpenShowsTheStoredDocument() As Task
    Assert.Equal("A|a", Await Open("DocumentID=91&PasswordListDocument=false"))
    Assert.Equal("E|e", Await Open("DocumentID=91&PasswordListDocument=true"))
    Assert.Equal("|", Await Open("DocumentID=99&PasswordListDocument=false"))
  End Function

  <Fact>
  Public Async Function OpenWithNoSessionSaysItExpired() As Task
    ' A fresh client sends no session cookie, so the session is new and the page ends before any
    ' form is written.
    Page = Await Client.GetStringAsync(Site & "editdocument.aspx?PasswordListDocument=false")
    Assert.Contains("session has expired", Page)
    Assert.DoesNotContain("<form", Page)
  End Function

  <Fact>
  Public Async Function SavePasswordDocument() As Task
    Await Save("DocumentID=92&PasswordID=91&PasswordListDocument=false")
    Assert.Contains("CloseAndRebind('Document successfully updated.');", Page)
    Assert.Equal("New|new", Await Open("DocumentID=92&PasswordListDocument=false"))
  End Function

  <Fact>
  Public Async Function SaveForLinkedPasswords() As Task
    ' The seeded Passwords row carries LinkID L3.
    Await Save("DocumentID=93&LinkID=L3&PasswordListDocument=false")
    Assert.Equal("New|new", Await Open("DocumentID=93&PasswordListDocument=false"))
  End Function

  <Fact>
  Public Async Function SavePasswordListDocumentOnly() As Task
    Await Save("DocumentID=94&PasswordListID=91&PasswordListDocument=true&Folder=Root")
    Assert.Equal("New|new", Await Open("DocumentID=94&PasswordListDocument=true"))
    ' Saving list document 94 leaves password document 94 at its seeded D and d.
    Assert.Equal("D|d", Await Open("DocumentID=94&PasswordListDocument=false"))
  End Function
End Class
