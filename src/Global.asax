<%@ Application Inherits="BlogControlClient.Global" %>
