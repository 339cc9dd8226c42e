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
    <style type="text/css">
    </style>
</head>
<body>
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
