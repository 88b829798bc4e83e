<%@ Page Language="VB" AutoEventWireup="false" Inherits="Inventory_SearchDocumentPrefinish" %>
<!DOCTYPE html>
<html><head><meta charset="utf-8" /><title>SearchDocumentPrefinish</title></head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="lbResult" runat="server" />
    </form>
</body></html>
