<%@ Page Language="VB" AutoEventWireup="false" Inherits="PharmacyStore_POApprovalCancellation" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <title>PO Approval Cancellation</title>
    <style>
        body { font-family: Arial, Helvetica, sans-serif; font-size: 13px; }
        .list { border-collapse: collapse; width: 100%; }
        .list td, .list th { border: 1px solid #ccc; padding: 3px; }
        .list th { background-color: #00719a; color: white; text-align: left; }
        #divList { overflow: auto; }
        #divAjax { position: absolute; background: white; border: 1px solid #999; z-index: 5; }
        #divAjax ul { list-style: none; margin: 0; padding: 3px; }
        #divBackground { position: fixed; top: 0; left: 0; right: 0; bottom: 0; background: rgba(0,0,0,.4); z-index: 8; }
        #DivGRN { position: fixed; top: 5%; left: 5%; right: 5%; max-height: 85%; overflow: auto; background: white; border: 2px solid #00719a; padding: 8px; z-index: 9; }
    </style>
    <script>
        function ShowError(title, message) {
            var div = document.getElementById('divMessage');
            div.innerHTML = '<b>' + title + '</b> : ' + message;
            div.style.display = '';
        }
        // Pages the list, ten rows a page.
        function setPageNation() {
            if (document.readyState == 'loading') return document.addEventListener('DOMContentLoaded', setPageNation);
            var pages = Math.ceil(document.querySelectorAll('#tblPO tr.row').length / 10), links = '';
            for (var p = 0; p < pages; p++) links += '<a href="javascript:void(0)" onclick="showPage(' + p + ')">' + (p + 1) + '</a> ';
            document.getElementById('divPager').innerHTML = pages > 1 ? links : '';
            showPage(0);
        }
        function showPage(page) {
            var rows = document.querySelectorAll('#tblPO tr.row');
            for (var i = 0; i < rows.length; i++) rows[i].style.display = Math.floor(i / 10) == page ? '' : 'none';
        }
        function pageHeight() {
            if (document.readyState == 'loading') return document.addEventListener('DOMContentLoaded', pageHeight);
            var list = document.getElementById('divList');
            list.style.maxHeight = Math.max(200, window.innerHeight - list.getBoundingClientRect().top - 80) + 'px';
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager2" runat="server" EnablePageMethods="true" />
        <script>
            var QtyDecimal = '<%= QtyDecimal %>', invdecimal = '<%= invdecimal %>', HoCode = '<%= Session("HoCode") %>';
            function Lookup(box, type) {
                if (type == 'SUPPLIER' && box.value == '') document.getElementById('hidSuCode').value = '';
                var div = document.getElementById('divAjax');
                if (box.value == '') { div.style.display = 'none'; return; }
                PageMethods.LoadAjax({ Type: type, sFilter: box.value, HoCode: HoCode }, function (html) {
                    div.innerHTML = html;
                    div.style.left = box.offsetLeft + 'px';
                    div.style.top = box.offsetTop + box.offsetHeight + 'px';
                    div.style.display = '';
                });
            }
            function InsertSupplier(name, code) {
                document.getElementById('txtSupplier').value = name;
                document.getElementById('hidSuCode').value = code;
                document.getElementById('divAjax').style.display = 'none';
            }
            function InsertStore(name, code) {
                document.getElementById('txtStore').value = name;
                document.getElementById('divAjax').style.display = 'none';
            }
            function ShowPopup(html) {
                document.getElementById('divDisplay').innerHTML = html;
                document.getElementById('divBackground').style.display = '';
                document.getElementById('DivGRN').style.display = '';
            }
            function ShowPO(pocslno) {
                document.getElementById('divLastPurchase').innerHTML = '';
                PageMethods.ViewPODetails({ pocslno: pocslno, hocode: HoCode, QtyDecimal: QtyDecimal, RateRound: invdecimal }, ShowPopup);
            }
            function ClosePopup() {
                document.getElementById('divBackground').style.display = 'none';
                document.getElementById('DivGRN').style.display = 'none';
            }
            document.addEventListener('click', function (e) {
                var img = e.target;
                if (img.className == 'GetItem')
                    PageMethods.lastThreePurchaseDetails(img.getAttribute('data-itemCode'), img.getAttribute('data-itemName'), QtyDecimal, invdecimal,
                        function (html) { document.getElementById('divLastPurchase').innerHTML = html; });
            });
        </script>
        <h3>PO Approval Cancellation</h3>
        <div id="divMessage" style="display: none; color: #b00000; margin-bottom: 6px;"></div>
        <asp:UpdateProgress ID="divLoadMessage" runat="server" AssociatedUpdatePanelID="UpdatePanel1">
            <ProgressTemplate>Loading...</ProgressTemplate>
        </asp:UpdateProgress>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                From <input id="txtFrmDate" runat="server" type="text" size="10" placeholder="dd/MM/yyyy" />
                To <input id="txtToDate" runat="server" type="text" size="10" placeholder="dd/MM/yyyy" />
                Supplier <input id="txtSupplier" runat="server" type="text" autocomplete="off" onkeyup="Lookup(this, 'SUPPLIER')" />
                <input id="hidSuCode" runat="server" type="hidden" />
                <input id="hidIGSTsupplier" runat="server" type="hidden" />
                <input id="hidSupplierGSTtin" runat="server" type="hidden" />
                <span id="spnStoreselect" runat="server" visible="false">Store <input id="txtStore" type="text" autocomplete="off" onkeyup="Lookup(this, 'STORE')" /></span>
                <input id="SearchBtn" runat="server" type="button" value="Search" />
                <div id="divAjax" style="display: none;"></div>
                <div id="divList">
                    <asp:Repeater ID="rptPOApprovedSearch" runat="server">
                        <HeaderTemplate>
                            <table id="tblPO" class="list">
                                <tr><th>PO #</th><th>PO Date</th><th>Store</th><th>Supplier</th><th>Amount</th><th>Cancel</th><th>Reason</th></tr>
                        </HeaderTemplate>
                        <ItemTemplate>
                            <tr class="row">
                                <td><a href="javascript:void(0)" onclick="ShowPO('<%# Eval("POC_SLNO") %>')"><%# Eval("PO_NO") %></a>
                                    <input id="hidpocslno" runat="server" type="hidden" value='<%# Eval("POC_SLNO") %>' /></td>
                                <td><%# Eval("POD_DATE") %></td>
                                <td><%# Eval("PSC_DESC") %></td>
                                <td><%# Eval("SUC_NAME") %></td>
                                <td align="right"><%# Eval("PON_AMOUNT") %></td>
                                <td><asp:CheckBox ID="chkAppprove" runat="server" /></td>
                                <td><asp:TextBox ID="txtRemarks" runat="server" /></td>
                            </tr>
                        </ItemTemplate>
                        <FooterTemplate></table></FooterTemplate>
                    </asp:Repeater>
                </div>
                <div id="divPager"></div>
                <input id="btnSave" runat="server" type="button" value="Cancel Approval" />
                <input id="btnClose" runat="server" type="button" value="Close" onclick="window.close()" />
                <input id="hdnpath" runat="server" type="hidden" />
                <input id="hdnsmenuid" runat="server" type="hidden" />
            </ContentTemplate>
        </asp:UpdatePanel>
        <div id="divBackground" runat="server" style="display: none;"></div>
        <div id="DivGRN" runat="server" style="display: none;">
            <asp:ImageButton ID="ImageButton1" runat="server" ImageUrl="../Img/close.png" AlternateText="Close" OnClientClick="ClosePopup(); return false;" Style="float: right;" />
            <div id="divDisplay" runat="server"></div>
            <div id="divLastPurchase"></div>
        </div>
    </form>
</body>
</html>
