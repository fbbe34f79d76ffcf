<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="Login.aspx.vb" Inherits="StubLogin" %>
<%-- Stand-in for the larger program's sign-in, which is not rebuilt: it fills the session from what it is given. --%>
<!DOCTYPE html>
<html>
<head><title>Sign in (stand-in)</title></head>
<body>
    <form method="get">
        <p>UserCode <input name="UserCode" value="U01" /> UserName <input name="UserName" value="Asha" /></p>
        <p>HoCode <input name="HoCode" value="MH01" /> LbCode <input name="LbCode" value="LB01" /> OutletCode <input name="OutletCode" value="OT01" /></p>
        <input type="hidden" id="ReturnUrl" runat="server" />
        <input type="submit" value="Sign in" />
    </form>
</body>
</html>
