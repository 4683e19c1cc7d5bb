<%@ Page Inherits="ejemplo.Demo" %>
<html>
<head>
<script>
function MM_swapImage(id, n, src) { document.getElementById(id).src = src; }
function MM_swapImgRestore() {}
function custompb(grupo, id, clientId) { return true; }
</script>
</head>
<body>
<form runat="server">
Opciones <asp:TextBox ID="opciones" runat="server" Text="orden.2|tipo.5" />
Nombre <asp:TextBox ID="nombre" runat="server" Text="tipo" />
Cabecera <asp:TextBox ID="cabecera" runat="server" Text="OT 1" />
<c:BotonImagen ID="guardar" runat="server" ValidationGroup="datos" ImageUrl="~/img/botones/guardar.gif" OnClick="Mostrar" />
<c:BotonImagen ID="buscar" runat="server" ImageUrl="~/img/botones/Buscar.gif" OnClick="Mostrar" />
<c:BotonImagen ID="borrar" runat="server" ImageUrl="~/img/botones/borrar.gif" Enabled="false" />
<c:BotonImagen ID="enviar" runat="server" ImageUrl="~/img/botones/enviar.gif" Enabled="false" OnClick="Mostrar" />
<asp:Label ID="resultado" runat="server" />
</form>
</body>
</html>
