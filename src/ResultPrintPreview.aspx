<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="ResultPrintPreview.aspx.vb" Inherits="ResultPrintPreview" %>
<!DOCTYPE html>
<html>
<head><title>Result Print Preview</title></head>
<body>
    <form id="frmPrintPreview" runat="server">
        <h3><asp:Label ID="lblTitle" runat="server" /></h3>
        <asp:GridView ID="grdPrintData" runat="server" />
    </form>
</body>
</html>
