<%@ Page Language="VB" AutoEventWireup="false" Inherits="Inventory_AddReduceStockAndCost_New" %>
<%@ Register Src="~/UserControl/Menu.ascx" TagName="Menu" TagPrefix="uc1" %>
<%@ Register Src="~/UserControl/Footer.ascx" TagName="Footer" TagPrefix="uc1" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>Adjust Stock and Cost</title>
    <style>
        body { font-family: sans-serif; font-size: 13px; }
        table.grid { border-collapse: collapse; width: 100%; }
        table.grid th, table.grid td { border: 1px solid #ccc; padding: 3px; }
        tr.row0 { background: #f4f4f4; }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <uc1:Menu ID="menu" runat="server" />
        <div id="xHeader" runat="server"></div>
        <h3><asp:Label ID="lt" runat="server" /></h3>
        <div>
            <button id="btnCreateDocument" runat="server" type="button"></button>
            <button id="btnCreateDocumentfromTemplate" runat="server" type="button"></button>
            <button id="btnSearchRequestDocument" runat="server" type="button">Request Document</button>
            <button id="btnSeachDocument" runat="server" type="button"></button>
            <button id="btnSave" runat="server" type="button" validationgroup="Save"></button>
            <button id="btnTemplate" runat="server" type="button">Template</button>
            <button id="btnAppove" runat="server" type="button"></button>
            <button id="btnCancelDocment" runat="server" type="button"></button>
            <button id="btnPreview" runat="server" type="button">Preview</button>
            <button id="btnPrint" runat="server" type="button"></button>
        </div>
        <asp:HiddenField ID="hdfDocumentID" runat="server" />
        <asp:HiddenField ID="hdfDocumentShopID" runat="server" />
        <asp:HiddenField ID="hdfIndexList" runat="server" />
        <table>
            <tr>
                <td colspan="2"><b><asp:Label ID="lbDocumentName" runat="server" /></b></td>
                <td><asp:Label ID="lb1" runat="server" /></td>
                <td><asp:Label ID="lbDocumentStatus" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="lb2" runat="server" /></td>
                <td><asp:Label ID="lbDocumentNumber" runat="server" /></td>
                <td><asp:Label ID="lb3" runat="server" /></td>
                <td>
                    <asp:DropDownList ID="ddlInv" runat="server" AutoPostBack="true" />
                    <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="ddlInv" ValidationGroup="Save" ErrorMessage="*" ForeColor="Red" />
                </td>
            </tr>
            <tr>
                <td><asp:Label ID="lb7" runat="server" /></td>
                <td>
                    <asp:TextBox ID="txtNote" runat="server" />
                    <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="txtNote" ValidationGroup="Save" ErrorMessage="*" ForeColor="Red" />
                </td>
                <td>Due Date</td>
                <td>
                    <asp:DropDownList ID="RdoDues_DdlDay" runat="server" />
                    <asp:DropDownList ID="RdoDues_DdlMonth" runat="server" />
                    <asp:DropDownList ID="RdoDues_DdlYear" runat="server" />
                </td>
            </tr>
            <tr>
                <td><asp:Label ID="lb5" runat="server" /></td>
                <td><asp:DropDownList ID="ddlToInv" runat="server" /></td>
                <td>
                    <asp:DropDownList ID="RdoDocs_DdlDay" runat="server" />
                    <asp:DropDownList ID="RdoDocs_DdlMonth" runat="server" />
                    <asp:DropDownList ID="RdoDocs_DdlYear" runat="server" />
                </td>
                <td><asp:Label ID="lb8" runat="server" /></td>
            </tr>
        </table>
        <table class="grid">
            <thead>
                <tr>
                    <th>#</th>
                    <th><span id="chk" runat="server"></span></th>
                    <th><asp:Label ID="lh1" runat="server" /></th>
                    <th><asp:Label ID="lh2" runat="server" /></th>
                    <th><asp:Label ID="lh99" runat="server" /></th>
                    <th><asp:Label ID="lh100" runat="server" /></th>
                    <th><asp:Label ID="lh3" runat="server" /></th>
                    <th><asp:Label ID="lh101" runat="server" /></th>
                    <th><asp:Label ID="lh4" runat="server" /></th>
                    <th></th>
                </tr>
            </thead>
            <asp:Label ID="tr1" runat="server" />
            <tr id="trEdit" runat="server">
                <td><button id="btnDelete" runat="server" type="button"></button></td>
                <td><button id="btnCancelMaterial" runat="server" type="button"></button></td>
                <td>
                    <asp:TextBox ID="txtCode" runat="server" AutoPostBack="true" Width="80" />
                    <button id="btnSearchMaterial" runat="server" type="button">...</button>
                </td>
                <td><asp:Label ID="lbMaterialName" runat="server" /></td>
                <td><asp:Label ID="lbMaterialStock" runat="server" /></td>
                <td><asp:Label ID="lbMaterialCost" runat="server" /></td>
                <td><asp:TextBox ID="txtAmount" runat="server" Width="80" /></td>
                <td><asp:TextBox ID="txtPricePerUnit" runat="server" Width="80" /></td>
                <td><asp:DropDownList ID="ddlUnit" runat="server" AutoPostBack="true" /></td>
                <td>
                    <button id="btnSaveMaterial" runat="server" type="button"></button>
                    <asp:HiddenField ID="hdfMaterialID" runat="server" />
                    <asp:HiddenField ID="hdfMaterialUnitID" runat="server" />
                    <asp:HiddenField ID="hdfDocDetailID" runat="server" />
                    <asp:HiddenField ID="hdfStockOnHand" runat="server" />
                    <asp:HiddenField ID="hdfCurrentCost" runat="server" />
                </td>
            </tr>
            <asp:Label ID="tr2" runat="server" />
            <asp:Label ID="ft" runat="server" />
        </table>
        <div id="responseText" runat="server"></div>
        <asp:Label ID="msgResponse" runat="server" ForeColor="Red" />
        <uc1:Footer ID="Footer1" runat="server" />
    </form>
    <script>
        document.addEventListener('click', function (e) {
            if (e.target.id !== 'chks_11') return;
            var boxes = document.querySelectorAll('.chks_12');
            for (var i = 0; i < boxes.length; i++) boxes[i].checked = e.target.checked;
        });
    </script>
</body>
</html>
