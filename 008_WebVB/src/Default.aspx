<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebVB._default" %>
<html>
<body>
	<form id="Form1" method="post" runat="server">
		<p><asp:Label id="labNombreA" runat="server">Nombre A:</asp:Label> <asp:TextBox id="txtNombreA" runat="server" /></p>
		<p>Date: <asp:TextBox id="txtDate" runat="server" /></p>
		<p><asp:Button id="cmdGo" runat="server" Text="Go!" /></p>
		<p>La nouvelle date est: <asp:Label id="labDate" runat="server">??</asp:Label></p>
	</form>
</body>
</html>
