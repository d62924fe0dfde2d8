<%@ Page Inherits="BlogControlClient.BlogClient_DT" AutoEventWireup="false" %>
<%@ Register TagPrefix="blog" Namespace="BlogControl" Assembly="BlogControl" %>
<html><body><form runat="server">
<asp:HyperLink id="Link1" runat="server" NavigateUrl="BlogClient_DT.aspx?mode=add">New entry</asp:HyperLink>
<asp:HyperLink id="Link2" runat="server" NavigateUrl="WebForm1.aspx">View blog</asp:HyperLink>
<blog:Blog_DT id="Blog_DT1" runat="server" />
</form></body></html>
