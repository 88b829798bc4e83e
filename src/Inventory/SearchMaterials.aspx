<%@ Page Language="VB" AutoEventWireup="false" Inherits="Inventory_SearchMaterials" %>
<!DOCTYPE html>
<html><head><meta charset="utf-8" /><title>SearchMaterials</title></head>
<body>
    <form id="form1" runat="server">
        <asp:TextBox ID="txtSearch" runat="server" /> <asp:Button ID="btnSearch" runat="server" Text="Search" />
        <asp:Label ID="lbResult" runat="server" />
    </form>
</body></html>
