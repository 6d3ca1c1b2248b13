<%@ Application Inherits="WebVB.Global" %>
