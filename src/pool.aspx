<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="pool.aspx.vb" Inherits="BBO_Pool" %>
<html>
<head id="Head1" runat="server"></head>
<body>
    <form id="form1" runat="server">
        Pool <asp:TextBox ID="txt_Pool" runat="server" /><br />
        Periodo <asp:TextBox ID="txt_Periodo" runat="server" /><br />
        <asp:Label ID="lbl_mensaje" runat="server" Visible="false" /><br />
        <asp:Button ID="btn_Aceptar" runat="server" Text="Aceptar" />
        <asp:Button ID="btn_Cancelar" runat="server" Text="Cancelar" />
    </form>
</body>
</html>
