<%@ Page Language="C#" AutoEventWireup="false" Inherits="Inventory_ReceiveFromTransferWithCostDocument" %>
<%@ Register TagPrefix="uc" TagName="Menu" Src="~/UserControl_Menu.ascx" %>
<%@ Register TagPrefix="uc" TagName="Footer" Src="~/UserControl_Footer.ascx" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>Receive from transfer with cost</title>
    <style>
        body { font-family: sans-serif; font-size: 13px; }
        table.list { border-collapse: collapse; width: 100%; }
        table.list th, table.list td { border: 1px solid #ccc; padding: 3px; }
        tr.row0 { background: #f4f4f4; }
        .totals td { text-align: right; padding: 2px 6px; }
    </style>
</head>
<body>
    <form id="form1" runat="server">
        <uc:Menu ID="menu" runat="server" />
        <h2><asp:Label ID="lt" runat="server" /></h2>
        <div>
            <button id="btnCreateDocument" runat="server" type="button"></button>
            <button id="btnSeachDocument" runat="server" type="button"></button>
            <button id="btnSave" runat="server" type="button"></button>
            <button id="btnTemplate" runat="server" type="button" visible="false"></button>
            <button id="btnAppove" runat="server" type="button"></button>
            <button id="btnCancelDocment" runat="server" type="button"></button>
            <button id="btnPreview" runat="server" type="button" visible="false"></button>
            <button id="btnPrint" runat="server" type="button"></button>
            <asp:HiddenField ID="hdfDocumentID" runat="server" />
            <asp:HiddenField ID="hdfDocumentShopID" runat="server" />
            <asp:HiddenField ID="hdfIndexList" runat="server" />
        </div>
        <h3><asp:Label ID="lbDocumentName" runat="server" /></h3>
        <table>
            <tr>
                <td><asp:Label ID="lb1" runat="server" /></td><td><asp:Label ID="lbDocumentStatus" runat="server" /></td>
                <td><asp:Label ID="lb2" runat="server" /></td><td><asp:Label ID="lbDocumentNumber" runat="server" /></td>
                <td><asp:Label ID="lb5" runat="server" /></td><td><asp:Label ID="lbDocumentRef" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="Label1" runat="server" Text="From inventory" /></td><td><asp:TextBox ID="txtFromInv" runat="server" ReadOnly="true" /></td>
                <td><asp:Label ID="lb7" runat="server" /></td><td><asp:TextBox ID="txtInvoice" runat="server" /></td>
            </tr>
            <tr>
                <td><asp:Label ID="lb3" runat="server" /></td><td><asp:TextBox ID="txtInv" runat="server" ReadOnly="true" /></td>
                <td><asp:Label ID="lb6" runat="server" /></td><td><asp:TextBox ID="txtNote" runat="server" /></td>
                <td><asp:Label ID="lb4" runat="server" /></td>
                <td>
                    <asp:DropDownList ID="RdoDocs_DdlDay" runat="server" />
                    <asp:DropDownList ID="RdoDocs_DdlMonth" runat="server" />
                    <asp:DropDownList ID="RdoDocs_DdlYear" runat="server" />
                </td>
            </tr>
        </table>
        <table class="list">
            <thead>
                <tr>
                    <th><asp:Label ID="lh1" runat="server" /></th>
                    <th><span id="chk" runat="server"></span></th>
                    <th><asp:Label ID="lh2" runat="server" /></th>
                    <th><asp:Label ID="lh3" runat="server" /></th>
                    <th><asp:Label ID="lh5" runat="server" /></th>
                    <th><asp:Label ID="lh4" runat="server" /></th>
                    <th><asp:Label ID="lh6" runat="server" /></th>
                    <th><asp:Label ID="lh7" runat="server" /></th>
                    <th>VAT</th>
                    <th><asp:Label ID="lh8" runat="server" /></th>
                    <th></th>
                </tr>
            </thead>
            <tbody>
                <asp:Label ID="tr1" runat="server" />
                <tr id="trEdit" runat="server">
                    <td>
                        <button id="btnDelete" runat="server" type="button"></button>
                        <button id="btnCancelMaterial" runat="server" type="button"></button>
                    </td>
                    <td></td>
                    <td>
                        <asp:TextBox ID="txtCode" runat="server" AutoPostBack="true" Width="80" />
                        <button id="btnSearchMaterial" runat="server" type="button">...</button>
                    </td>
                    <td><asp:Label ID="lbMaterialName" runat="server" /></td>
                    <td><asp:TextBox ID="txtAmount" runat="server" Width="60" /></td>
                    <td><asp:DropDownList ID="ddlUnit" runat="server" AutoPostBack="true" /></td>
                    <td><asp:TextBox ID="txtPricePerUnit" runat="server" Width="70" /></td>
                    <td>
                        <asp:TextBox ID="txtDiscount" runat="server" Width="50" />
                        <asp:DropDownList ID="ddlDiscount" runat="server">
                            <asp:ListItem Value="1" Text="Amount" />
                            <asp:ListItem Value="2" Text="%" />
                        </asp:DropDownList>
                    </td>
                    <td>
                        <asp:DropDownList ID="ddlVAT" runat="server">
                            <asp:ListItem Value="0" Text="N" />
                            <asp:ListItem Value="1" Text="E" />
                            <asp:ListItem Value="2" Text="V" />
                        </asp:DropDownList>
                    </td>
                    <td><asp:Label ID="lbTotal" runat="server" /></td>
                    <td>
                        <button id="btnSaveMaterial" runat="server" type="button"></button>
                        <asp:HiddenField ID="hdfMaterialID" runat="server" />
                        <asp:HiddenField ID="hdfMaterialUnitID" runat="server" />
                        <asp:HiddenField ID="hdfDocDetailID" runat="server" />
                    </td>
                </tr>
                <asp:Label ID="tr2" runat="server" />
            </tbody>
            <asp:Label ID="ft" runat="server" />
        </table>
        <table class="totals">
            <tr><td><asp:Label ID="lf1" runat="server" /></td><td><asp:Label ID="lbSubTotal" runat="server" /></td></tr>
            <tr><td><asp:Label ID="lf2" runat="server" /></td><td><asp:Label ID="lbDiscount" runat="server" /></td></tr>
            <tr><td><asp:Label ID="lf3" runat="server" /></td><td><asp:Label ID="lbNetPrice" runat="server" /></td></tr>
            <tr><td><asp:Label ID="lf4" runat="server" /></td><td><asp:Label ID="lbTotalVAT" runat="server" /></td></tr>
            <tr><td><asp:Label ID="lf5" runat="server" /></td><td><asp:Label ID="lbGrandTotal" runat="server" /></td></tr>
        </table>
        <div id="responseText" runat="server"><asp:Label ID="msgResponse" runat="server" ForeColor="Red" /></div>
        <uc:Footer ID="Footer1" runat="server" />
    </form>
    <script>
        document.addEventListener('click', function (e) {
            if (e.target.id != 'chks_11') return;
            var boxes = document.getElementsByClassName('chks_12');
            for (var i = 0; i < boxes.length; i++) boxes[i].checked = e.target.checked;
        });
    </script>
</body>
</html>
