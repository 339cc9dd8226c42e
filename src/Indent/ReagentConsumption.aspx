<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="ReagentConsumption.aspx.vb" Inherits="ReagentConsumption" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Reagent Consumption</title>
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet"
        type="text/css" />
    <link href="../CSS/jquery-DT-pagination.css" rel="stylesheet" type="text/css" />
    <link href="../node_modules/jquery-ui/dist/themes/base/jquery-ui.min.css" rel="stylesheet" type="text/css" />
    <script src="../node_modules/jquery/dist/jquery.min.js" type="text/javascript"></script>
    <script src="../node_modules/jquery-ui/dist/jquery-ui.min.js" type="text/javascript"></script>
    <style type="text/css">
    </style>
</head>
<body>
    <script type="text/javascript">
        function Datepicker() {
            $('#txtToDate').datepicker({ dateFormat: 'dd/mm/yy' });
        }
        function changeToPageLoadView() {
            $('#btnLoad, #CancelButton').show();
            $('.tableTrans, #btnAutoConsp, #btnSelect, #SaveButton, #BackButton').hide();
        }
        function ChagePageView() {
            $('.tableTrans, #btnAutoConsp, #btnSelect, #BackButton').show();
            $('#btnLoad, #SaveButton').hide();
        }
        function ShowError(kind, text) {
            $(function () {
                $('<div></div>').text(text).dialog({ title: kind, modal: true,
                    buttons: { OK: function () { $(this).dialog('destroy').remove(); } } });
            });
        }
        // A dialog is moved out of the UpdatePanel: drop the copy left by an earlier postback before opening the new one.
        function openDialog(id, title, buttons) {
            $('.ui-dialog #' + id).dialog('destroy').remove();
            $('#' + id).dialog({ title: title, modal: true, width: '80%', buttons: buttons });
        }
        function SetDialog() {
            openDialog('DivDialogOpen', 'Consumption Items', { Save: saveConsumption, Close: function () { $(this).dialog('close'); } });
        }
        function SetDialogOpen() {
            openDialog('DivDialogConspOpen', 'Auto Consumption', { Close: function () { $(this).dialog('close'); } });
        }
        function pageMethod(name, data, done) {
            $.ajax({ type: 'POST', url: 'ReagentConsumption.aspx/' + name, data: JSON.stringify(data),
                contentType: 'application/json; charset=utf-8', dataType: 'json',
                success: function (r) { done(r.d); },
                error: function () { ShowError('Warning', 'Unable to process'); } });
        }
        function getConspItemDetails(row) {
            $(row).attr('data-Select', '1').siblings().attr('data-Select', '0');
            pageMethod('getItemDetails', { Code: $(row).find('#hdnItCode').val(), Qty: $.trim($(row).children().eq(2).text()),
                OuCode: $('#hdnOutlet').val() }, function (rows) {
                if (rows === 'NoData') {
                    $('#tblItemDetail').html('');
                    ShowError('Warning', 'No stock found for the item');
                } else {
                    $('#tblItemDetail').html(rows);
                    $('#divDetl').show();
                }
            });
        }
        function saveConsumption() {
            var data = [];
            $('#tblItemDetail tr').each(function () {
                var row = $(this);
                if (!row.find('#chkActive').prop('checked')) return;
                function val(id) { return row.find('#' + id).val(); }
                data.push({ OuCode: $('#hdnOutlet').val(), ConspMHHospDate: $('#txtToDate').val(), ItCode: val('hdnConspItCode'),
                    DocNo: val('hdnConspDocNo'), DocType: val('hdnConspDocType'), ItcSlno: val('hdnConspItcSlno'),
                    Batch: $.trim(row.children().eq(4).text()), Expiry: $.trim(row.children().eq(5).text()),
                    PurType: val('hdnConspPurType'), PRate: val('hdnConspPRate'), Strip: val('hdnConspStrip'), Pack: val('hdnConspPack'),
                    Break: val('hdnConspBrk'), BrkQty: val('hdnConspBrkQty'), Qty: val('hdnConspQty') });
            });
            if (data.length === 0) { ShowError('Warning', 'Please select any batch'); return; }
            pageMethod('InsertEntry', { Data: data }, function (result) {
                if (result !== 'Success') { ShowError('Warning', 'Unable to save'); return; }
                ShowError('Info', 'Data saved successfully');
                pageMethod('GetLastConspDate', {}, function (dates) {
                    $('#txtFromDate').val(dates.FrmDate);
                    $('#txtToDate').val(dates.ToDate);
                    $('#DivDialogOpen').dialog('close');
                    // A postback of the new dates brings the server to the start view with them.
                    $('#<%= MsgButton.ClientID %>').click();
                });
            });
        }
        $(document).on('click', '.chkMActive', function () {
            $('.chkActive').prop('checked', this.checked);
        });
    </script>
    <form id="StoreRequisition" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server">
        </asp:ScriptManager>
        <asp:UpdateProgress ID="updateProgress1" runat="server">
            <ProgressTemplate>
                <div class="divLoadStatus" style="top: 4px">
                    Processing...Please Wait...
                </div>
            </ProgressTemplate>
        </asp:UpdateProgress>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <div style="width: 99%; margin-left: 4px; height: auto; position: relative; text-align: left;
                    margin-top: 3px">
                    <div id="divPageHead" style="width: 98%;">
                        <table cellpadding="0" cellspacing="0" style="width: 98%">
                            <tr>
                                <td style="width: 99%">
                                    <span id="Span3" runat="server" style="cursor: default; margin-left: 10px; background: grey; color: white;
                                        padding: 4px;" class="">Transaction Period</span>
                                </td>
                                <td style="width: 1%">
                                </td>
                                <td>
                                    <span id="Span4" style="cursor: default; margin-left: 10px;" class="UserName">Outlet</span>
                                </td>
                            </tr>
                            <tr>
                                <td style="height: 31px; text-align: right">
                                    <input type="text" id="txtFromDate" runat="server" class="serchdateclass Mandatory"
                                        style="width: 90%; position: relative; background-color: white; cursor: default;"
                                        placeholder="Next Consumption From Date" title="Next Consumption From Date" disabled="true" />
                                    <input type="text" id="txtToDate" runat="server" class="serchdateclass Mandatory"
                                        readonly="readonly" style="width: 90%; position: relative;" placeholder="Next Consumption To Date"
                                        title="Next Consumption To Date" />
                                </td>
                                <td>
                                    <input type="button" runat="server" id="btnLoad" class="NewButton" value="Process"
                                        style="margin-top:0px;width:100px;height:30px;" />
                                </td>
                                <td style="text-align: left">
                                    <strong><span id="spHead" runat="server"></span></strong>
                                </td>
                                 <td>
                                    <span id="Span4" runat="server" style="cursor: default; margin-left: 10px;" class="UserName">Outlet</span>
                                    <input type="text" id="txtOutlet" runat="server" class="serchdateclass Clear" style="width: 54%;/*width: 340px;*/
                                        position: relative; background-color: white; font-weight: bold; color: black;"
                                        placeholder="Outlet" title="Outlet" disabled="true" />
                                    <input type="hidden" id="hdnOutlet" runat="server" />
                                </td>
                            </tr>
                        </table>
                    </div>
                        <asp:Repeater ID="RptrReorderSettings" runat="server">
                            <HeaderTemplate>
                                <table class="tableTrans" style="width: 100%;" cellpadding="0" cellspacing="0" border="0">
                                    <thead>
                                        <tr>
                                            <th class="" style="width: 3%">
                                            </th>
                                            <th class="" style="width: 5%">
                                                BMC No.
                                            </th>
                                            <th class="" style="width: 5%">
                                                Date
                                            </th>
                                            <th class="" style="width: 10%">
                                                Patient ID
                                            </th>
                                            <th class="" style="width: 15%">
                                                Patient Name
                                            </th>
                                            <th class="" style="width: 5%">
                                                <input type="checkbox" id="chkMActive" runat="server" class="chkMActive" />
                                            </th>
                                        </tr>
                                    </thead>
                            </HeaderTemplate>
                            <ItemTemplate>
                                <tr>
                                    <td class="" style="width: 3%">
                                        <%#Convert.ToString(Container.ItemIndex + 1, System.Globalization.CultureInfo.CurrentCulture)%>
                                    </td>
                                    <td class="" style="width: 5%">
                                        <%# Convert.ToString(DataBinder.Eval(Container.DataItem, "BM_NO"), System.Globalization.CultureInfo.CurrentCulture)%>
                                        <input type="hidden" id="hdnBmcSlno" runat="server" value='<%# Convert.ToString(DataBinder.Eval(Container.DataItem, "BMC_SLNO"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                    </td>
                                    <td class="" style="width: 5%">
                                        <%# Convert.ToString(If(IsDBNull(DataBinder.Eval(Container.DataItem, "BMD_DATE")), "", New GenFunction().GetDateString(DataBinder.Eval(Container.DataItem, "BMD_DATE"), "dd/MM/yyyy")), System.Globalization.CultureInfo.CurrentCulture)%>
                                    </td>
                                    <td class="" style="width: 10%">
                                        <%# Convert.ToString(DataBinder.Eval(Container.DataItem, "PT_NO"), System.Globalization.CultureInfo.CurrentCulture)%>
                                    </td>
                                    <td class="" style="width: 15%">
                                        <%# Convert.ToString(If(IsDBNull(DataBinder.Eval(Container.DataItem, "PTC_PTNAME")), "", StrConv(DataBinder.Eval(Container.DataItem, "PTC_PTNAME"), VbStrConv.ProperCase, 0)), System.Globalization.CultureInfo.CurrentCulture)%>
                                    </td>
                                    <td class="" style="width: 10%">
                                        <%# Convert.ToString(If(IsDBNull(DataBinder.Eval(Container.DataItem, "PCC_DESC")), "", StrConv(DataBinder.Eval(Container.DataItem, "PCC_DESC"), VbStrConv.ProperCase, 0)), System.Globalization.CultureInfo.CurrentCulture)%>
                                        <input type="hidden" id="hdnPcCode" runat="server" value='<%# Convert.ToString(DataBinder.Eval(Container.DataItem, "PC_CODE"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                    </td>
                                    <td class="" style="width: 20%">
                                        <%# Convert.ToString(If(IsDBNull(DataBinder.Eval(Container.DataItem, "PDC_DESC")), "", StrConv(DataBinder.Eval(Container.DataItem, "PDC_DESC"), VbStrConv.ProperCase, 0)), System.Globalization.CultureInfo.CurrentCulture)%>
                                        <input type="hidden" id="hdnPdCode" runat="server" value='<%# Convert.ToString(DataBinder.Eval(Container.DataItem, "TSC_PDCODESUB"), System.Globalization.CultureInfo.CurrentCulture)%>' />
                                    </td>
                                    <td class="" style="width: 17%">
                                        <%# Convert.ToString(If(IsDBNull(DataBinder.Eval(Container.DataItem, "SUB_PDC_DESC")), "", StrConv(DataBinder.Eval(Container.DataItem, "SUB_PDC_DESC"), VbStrConv.ProperCase, 0)), System.Globalization.CultureInfo.CurrentCulture)%>
                                    </td>
                                    <td class="" style="width: 5%; text-align: right;">
                                        <%# Convert.ToString(FormatNumber(DataBinder.Eval(Container.DataItem, "PDN_QTY"), 2), System.Globalization.CultureInfo.CurrentCulture)%>
                                    </td>
                                    <td class="" style="width: 5%; text-align: right;">
                                        <%# Convert.ToString(FormatNumber(DataBinder.Eval(Container.DataItem, "PDN_RATE"), _HonDecimal), System.Globalization.CultureInfo.CurrentCulture)%>
                                    </td>
                                    <td class="" style="width: 5%;text-align:center;">
                                        <input type="checkbox" id="chkActive" runat="server" class="chkActive" />
                                    </td>
                                </tr>
                            </ItemTemplate>
                            <FooterTemplate>
                                </table>
                            </FooterTemplate>
                        </asp:Repeater>
                    </div>

                    <div id="DivDialogOpen" style="display: none;">
                        <div id="DivDialog" runat="server" style="margin-top:3px;">
                        </div>
                    </div>

                    <div id="DivDialogConspOpen" style="display: none;">
                        <div id="DivConspDialog" runat="server" style="margin-top:3px;" class="DatatableWidthparent">
                        </div>
                    </div>
                    <asp:Button ID="btnAutoConsp" runat="server" Text="Auto" class="NewButton" Style="height: 30px; width: 100px;" />
                    <asp:Button ID="btnSelect" runat="server" Text="Select Bills" class="NewButton"
                        Style="height: 30px; width: 100px;" />
                    <asp:Button ID="SaveButton" runat="server" Text="Save[Alt+S]" class="NewButton"
                        Style="height: 30px; width: 100px;" AccessKey="S" />
                    <input name="CancelButton" type="button" class="NewButton" id="CancelButton" runat="server" value="Cancel[Alt+C]"
                        accesskey="C" style="height: 30px; width: 100px;" />
                       <input name="BackButton" type="button" class="NewButton" id="BackButton" runat="server" value="Cancel[Alt+C]"
                        accesskey="C" style="height: 30px; width: 100px;" />
                     <input name="CloseButton" type="button" class="NewButton" id="CloseButton" value=" Close[Alt+O]" style="height: 30px; width: 100px;" accesskey="O" />
                    <asp:Button ID="MsgButton" runat="server" Text="" class="NewButton" Style="height: 30px; width: 100px; display: none" />
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
