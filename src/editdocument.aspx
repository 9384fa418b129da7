<%@ Page AutoEventWireup="false" Inherits="passwords_documents_editdocument" %>
<%@ Register Assembly="Stubs" Namespace="Telerik.Web.UI" TagPrefix="telerik" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
  <asp:Literal ID="litHead" runat="server" />
  <script>
    function CloseAndRebind(message) {
      alert(message);
      window.close();
    }
  </script>
</head>
<body>
  <form id="form1" runat="server">
    <telerik:RadScriptManager ID="RadScriptManager1" runat="server" />
    <fieldset>
      <asp:Label ID="Label1" runat="server" Text="Document Name:" />
      <asp:TextBox ID="DocumentName" runat="server" />
      <asp:Label ID="Label7" runat="server" Text="Description:" />
      <asp:TextBox ID="Description" runat="server" TextMode="MultiLine" Rows="4" />
    </fieldset>
    <asp:TextBox ID="LinkID" runat="server" style="display: none" />
    <asp:LinkButton ID="SaveButton" runat="server" Text="Save" />
    <asp:LinkButton ID="CancelButton" runat="server" Text="Cancel" OnClientClick="window.close(); return false;" />
  </form>
</body>
</html>
