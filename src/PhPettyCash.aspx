<%@ Page AutoEventWireup="false" CodeBehind="PhPettyCash.aspx.vb" Inherits="Pharmacy_PhPettyCash" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Petty Cash</title>
    <script src="node_modules/jquery/dist/jquery.min.js"></script>
    <style>
        body { font-family: sans-serif; margin: 2em; }
        .row { margin: .6em 0; }
        .row label { display: inline-block; width: 9em; }
        .box { display: none; position: fixed; top: 30%; left: 50%; transform: translateX(-50%); background: #fff; border: 1px solid #888; padding: 1em; box-shadow: 0 2px 8px #888; }
        .cancel { color: #c00; font-weight: bold; }
    </style>
    <script>
        function ShowError(title, message) {
            $(function () { $('#msgTitle').text(title); $('#msgText').text(message); $('#divMessage').show(); });
        }
        function ShowPrintDialog() { $('#divPrint').show(); }
        function PrintSaved() {
            $('#divPrint').hide();
            var entry = window.open('PhPettyCash.aspx?Pcc_Slno=' + encodeURIComponent($('#hidSlno').val()));
            if (entry) entry.onload = function () { entry.print(); };
        }
        function DayClosed() {
            if ($('#hidDayClose').val() != 'CL') return false;
            ShowError('Warning', 'Day is closed. This entry cannot be changed.');
            return true;
        }
        var afterReason;
        function AskReason(next) { afterReason = next; $('#txtreason').val(''); $('#divReason').show(); }
        function ReasonOk() { $('#hidReason').val($('#txtreason').val()); $('#divReason').hide(); afterReason(); }
        function AdvSave() { $('#btnAdvSave').click(); }
        function SaveClick() {
            if ($('#hidEdit').val() != 'E') AdvSave();
            else if (!DayClosed()) AskReason(AdvSave);
        }
        function DeleteClick() {
            if (!DayClosed()) AskReason(function () { $('#hidEdit').val('D'); AdvSave(); });
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <h2>Pharmacy Petty Cash</h2>
        <asp:UpdateProgress ID="divLoadMessage" runat="server">
            <ProgressTemplate><div>Loading, please wait...</div></ProgressTemplate>
        </asp:UpdateProgress>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <input type="hidden" id="hidSlno" runat="server" />
                <input type="hidden" id="hidCancel" runat="server" />
                <input type="hidden" id="hidBval" runat="server" />
                <input type="hidden" id="hidEdit" runat="server" />
                <input type="hidden" id="hidDayClose" runat="server" />
                <input type="hidden" id="hidReason" runat="server" />
                <div class="row"><label>Petty Cash No</label><span id="lblPettyNo" runat="server"></span>
                    <span id="lblCancel" runat="server" class="cancel" visible="false"></span></div>
                <div class="row"><label>Date</label><span id="lblDate" runat="server"></span></div>
                <div class="row"><label for="ddlMode">Mode</label>
                    <asp:DropDownList ID="ddlMode" runat="server">
                        <asp:ListItem Value="0">Payment</asp:ListItem>
                        <asp:ListItem Value="1">Receipt</asp:ListItem>
                    </asp:DropDownList></div>
                <div class="row"><label for="txtAmount">Amount</label><input type="text" id="txtAmount" runat="server" /></div>
                <div class="row"><label for="txtDescription">Description</label><textarea id="txtDescription" runat="server" rows="3" cols="40"></textarea></div>
                <div class="row">
                    <button type="button" id="btnSave" runat="server" onclick="SaveClick()">Save</button>
                    <button type="button" id="btnDelete" runat="server" onclick="DeleteClick()" disabled="disabled">Delete</button>
                    <button type="button" id="btnPrint" runat="server" onclick="window.print()" disabled="disabled">Print</button>
                    <input type="button" id="btnAdvSave" runat="server" value="Save" style="display: none" />
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>
        <div id="divReason" class="box">
            <div class="row"><label for="txtreason">Reason</label><asp:TextBox ID="txtreason" runat="server" /></div>
            <button type="button" onclick="ReasonOk()">OK</button>
            <button type="button" onclick="$('#divReason').hide()">Close</button>
        </div>
        <div id="divPrint" class="box">
            <div id="divConfirmation" class="row"></div>
            <button type="button" onclick="PrintSaved()">Yes</button>
            <button type="button" onclick="$('#divPrint').hide()">No</button>
        </div>
        <div id="divMessage" class="box">
            <h3 id="msgTitle"></h3>
            <div id="msgText" class="row"></div>
            <button type="button" onclick="$('#divMessage').hide()">OK</button>
        </div>
    </form>
</body>
</html>
