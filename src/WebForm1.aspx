<%@ Page Inherits="BlogControlClient.WebForm1" AutoEventWireup="false" %>
<%@ Register TagPrefix="blog" Namespace="BlogControl" Assembly="BlogControl" %>
<html><body><form runat="server">
<asp:HyperLink id="Link1" runat="server" NavigateUrl="WebForm1.aspx?mode=add">New entry</asp:HyperLink>
<asp:HyperLink id="Link2" runat="server" NavigateUrl="BlogClient_DT.aspx">Edit entries</asp:HyperLink>
<blog:Blog id="Blog1" runat="server" />
</form></body></html>
