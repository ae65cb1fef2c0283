<%@ Page Language="C#" AutoEventWireup="false" Inherits="Apps_Archive_AutoArchive" %>
<%@ Register TagPrefix="telerik" Namespace="Telerik.Web.UI" Assembly="Telerik.Web.UI" %>
<html>
<body>
<form id="form1" runat="server">
<telerik:RadAjaxManager ID="RadAjaxManager1" runat="server" />
<telerik:RadProgressManager ID="Radprogressmanager1" runat="server" />
<asp:Panel ID="pnlForm" runat="server">
  <telerik:RadProgressArea ID="progressArea1" runat="server" />
  <p><asp:Label ID="lblMessage" runat="server" Visible="false" /></p>
  <telerik:RadUpload ID="RadUpload1" runat="server" />
  <asp:Button ID="btnUpload" runat="server" Text="Upload" />
  <h3>Matching</h3>
  <telerik:RadGrid ID="rgMatching" runat="server" AllowPaging="true" />
  <asp:Button ID="btnArchive" runat="server" Text="Archive" />
  <h3>Not matching</h3>
  <telerik:RadGrid ID="rgNonMatching" runat="server" AllowPaging="true" />
</asp:Panel>
</form>
</body>
</html>
