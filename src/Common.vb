Imports System.Web

Namespace Passwordstate
  Public Class Common
    ' Ends the request with a short message when its session is new: expired, or never opened.
    Public Shared Sub QuerySessionStatus(PagePath As String)
      Dim Context As HttpContext = HttpContext.Current

      If Context.Session.IsNewSession Then
        Context.Response.Write("Your session has expired: reopen " & Context.Server.HtmlEncode(PagePath))
        Context.Response.End()
      End If
    End Sub

    Public Shared Function ReturnCSSStyling() As String
      Return "<link href=""styles.css"" rel=""stylesheet"" type=""text/css"" />"
    End Function
  End Class
End Namespace
