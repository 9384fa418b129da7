' Stand-in for Telerik UI for ASP.NET AJAX, which no registry serves.
Imports System.Web.UI

Namespace Telerik.Web.UI
  Public Class RadCodeBlock
    Inherits Control
  End Class

  ' Mono renders registered startup scripts only when the page holds a ScriptManager.
  Public Class RadScriptManager
    Inherits ScriptManager
  End Class

  Public Class RadAjaxManager
    Inherits Control
  End Class

  Public Class RadAjaxPanel
    Inherits Control
  End Class
End Namespace
