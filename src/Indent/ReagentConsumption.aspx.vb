Imports System.IO
Imports System.Data
Imports System.Web
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.Page
Imports System.Web.Services
Imports System.Globalization
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

Partial Public Class ReagentConsumption
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared helper that the instance methods use to run client script, parse dd/MM/yyyy dates and
    ''' write the log. The shared web methods create their own GenFunction because they cannot reach
    ''' this instance field.
    ''' </summary>
    Dim _genFun As New GenFunction
    ''' <summary>
    ''' Settings access used to read the CentralHospital flag, which decides how the default
    ''' consumption date window is chosen.
    ''' </summary>
    Dim _SettDal As New SettingsBLL
    ''' <summary>
    ''' Markup buffers for the pending-consumption dialog. A new page object is built for every
    ''' request, so these start empty on each postback. AutoConsumption appends rows to
    ''' sInnerMainTable and btnAutoConsp_Click reads it afterwards, so that call order matters.
    ''' </summary>
    Dim sNewTable As String = ""
    Dim sInnerMainTable As String = ""
    Dim sInnerTable As String = ""
#Region "common function"
    ''' <summary>
    ''' Shared, so one value is held for every instance of this page class across all requests in
    ''' the application, not per user. Page_Load overwrites it with the hospital decimal setting on
    ''' each first load.
    ''' </summary>
    Public Shared _HonDecimal As Decimal = 2
    ''' <summary>
    ''' Queues the client calls that attach the date pickers and switch to the initial view.
    ''' Page_Load calls this on every request, postbacks included, so the widgets are restored after
    ''' each round trip.
    ''' </summary>
    Public Sub ClientSideJavaScriptExecute()
        Dim genFun As New GenFunction
        genFun.RunScript(Me, "Datepicker();", True)
        genFun.RunScript(Me, "changeToPageLoadView();", True)

    End Sub
#End Region
    ''' <summary>
    ''' Runs on every request: it checks the session, restores the client widgets and resolves the
    ''' lab outlet for the session hospital code. Only on the first load does it fill the default
    ''' date range, and only for a central hospital. Other hospitals get a log entry and empty date
    ''' fields.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim oLabResultBLL As New LabResultBLL
        Dim oindentBll As New IndentBLL
        Dim genFun As New GenFunction
        genFun.CheckSession()
        ClientSideJavaScriptExecute()
        ' The outlet code is kept in hdnOutlet for AutoConsumption and the client. txtOutlet shows
        ' the OUC_DESC of the first row of the outlet list for that code.
        If Not IsNothing(oLabResultBLL.GetLabOutLet(Session("HoCode").ToString())) Then
            hdnOutlet.Value = oLabResultBLL.GetLabOutLet(Session("HoCode").ToString().Trim()).Trim()
            txtOutlet.Value = (New IndentBLL().GetOutletsList(hdnOutlet.Value)(0)("OUC_DESC"))
        End If
        If Not IsPostBack Then
            _HonDecimal = oindentBll.GetHospitalSettings.HospitalDecimal
            ' The window depends on the last consumption date stored for the hospital. The value
            ' NODATA means none has been recorded yet, and a Nothing result leaves both date
            ' fields untouched.
            If (_SettDal.GetHospitalSettings.CentralHospital) Then
                If Not IsNothing(oindentBll.GetConspDate(Session("HoCode").ToString())) Then
                    If oindentBll.GetConspDate(Session("HoCode").ToString()) <> "NODATA" Then
                        Dim sCurDate As DateTime

                        ' When a last consumption date exists, from and to are both set to that
                        ' same day, so the next run starts where the previous one ended.
                        If Not genFun.ConvertToDate(New IndentBLL().GetConspDate(Session("HoCode")), sCurDate, "dd/MM/yyyy") Then
                            genFun.RunScript(Me, "ShowError('Warning','Error in conversion of consumption date');", False)

                        Else
                            txtFromDate.Value = sCurDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                            txtToDate.Value = sCurDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                            'Convert date Format correctly
                            Dim sFromDate As DateTime
                            Dim sToDate As DateTime
                            ' These re-parse the two fields that were just formatted from the same
                            ' date. With identical dates DateDiff returns 0, so the range check
                            ' that follows passes.
                            If Not genFun.ConvertToDate(txtFromDate.Value, sFromDate, "dd/MM/yyyy") Then
                                genFun.RunScript(Me, "ShowError('Warning','Error in from date');", False)
                                txtFromDate.Focus()
                                Return
                            End If
                            If Not genFun.ConvertToDate(txtToDate.Value, sToDate, "dd/MM/yyyy") Then
                                genFun.RunScript(Me, "ShowError('Warning','Error in to date');", False)
                                txtToDate.Focus()
                                Return
                            End If
                            If (DateDiff("d", sFromDate, sToDate) < 0) Then
                                genFun.RunScript(Me, "ShowError('Warning','From date cannot be greater than to date');", False)
                                txtFromDate.Focus()
                                Return
                            End If
                        End If

                    Else
                        ' With no recorded consumption, the window is the two days before today.
                        ' For example, on 15/03 the fields get 13/03 and 14/03, which keeps the to
                        ' date before today as Process requires.
                        txtFromDate.Value = Date.Now.Date.AddDays(-2).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                        txtToDate.Value = Date.Now.Date.AddDays(-1).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                    End If
                End If
            Else
                ' Hospitals without the central flag get no default dates. The condition is only
                ' written to the log file and the page still loads.
                genFun.AddToLogFile("Method Name : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception Name: " + "Work only on Multi Hospital Concept" + " Exception Path : " + Request.RawUrl + " Exception Source : " + "Work only on Multi Hospital Concept", Nothing, "", "")

            End If

        End If

    End Sub

    ''' <summary>
    ''' Shows or hides the divMessage banner through a script block. An empty message hides it.
    ''' Otherwise the text is inserted as HTML and, unless bAutoHide is False, fades out after 4000
    ''' ms.
    ''' </summary>
    Private Sub ShowMessage(ByVal sMessage As String, Optional bAutoHide As Boolean = True)
        Dim sScript As String
        If sMessage = "" Then
            sScript = "$('#divMessage').html('').hide();"
        Else
            sScript = "$('#divMessage').html('" & sMessage & "');" & _
                        "$('#divMessage').show();"
            If bAutoHide = True Then
                sScript = sScript & "$('#divMessage').delay(4000).fadeOut('slow');"
            End If
        End If


        ' The script key combines the current second with a value from Rnd, so several messages
        ' registered in the same request get distinct keys. ScriptManager registers a given type
        ' and key only once, so a repeated key would drop the later block.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(500), sScript, True)
    End Sub

#Region "Consumption Process "
    ''' <summary>
    ''' Validates the entered date range and binds the matching reagent consumption list to the
    ''' repeater. Each failed check shows a warning, focuses a field and returns before any data
    ''' access. The list is therefore only queried for a past range that does not start before the
    ''' last recorded consumption date.
    ''' </summary>
    Public Sub Process()
        Dim oIndentBll As New IndentBLL
        Dim oReagentconsumption As New ReagentConsumptionDto
        Dim dtConsumption As New DataTable
        Dim dtSearch As DataTable
        Dim sFromDate As DateTime
        Dim sCurDate As DateTime
        Dim sToDate As DateTime
        Try
            'Convert date Format correctly
            If txtFromDate.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Enter from date');", False)
                txtFromDate.Focus()
                Return
            ElseIf txtToDate.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Enter to date');", False)
                txtToDate.Focus()
                Return
            End If
            ' Dates are parsed with the fixed dd/MM/yyyy pattern that the date pickers fill in;
            ' any other layout fails here.
            If Not _genFun.ConvertToDate(txtFromDate.Value, sFromDate, "dd/MM/yyyy") Then
                _genFun.RunScript(Me, "ShowError('Warning','Error in from date');", False)
                txtToDate.Focus()
                Return
            End If
            If Not _genFun.ConvertToDate(txtToDate.Value, sToDate, "dd/MM/yyyy") Then
                _genFun.RunScript(Me, "ShowError('Warning','Error in to date');", False)
                txtToDate.Focus()
                Return
            End If

            ' DateDiff with interval d gives to minus from in whole days. A negative result means
            ' the to date is earlier than the from date; equal dates give 0 and pass.
            If (DateDiff("d", sFromDate, sToDate) < 0) Then
                _genFun.RunScript(Me, "ShowError('Warning','To date cannot be greater than from date');", False)
                txtToDate.Focus()
                Return
            End If

            ' Together with the next check, this limits the to date to yesterday or earlier: a
            ' difference of 0 is today and below 0 is a future day. For example, on 15/03 a to
            ' date of 14/03 gives 1 and is accepted.
            If (DateDiff("d", sToDate, Date.Now.Date) = 0) Then
                _genFun.RunScript(Me, "ShowError('Warning','Cannot do consumption on current date ');", False)
                txtToDate.Focus()
                Return
            End If

            If (DateDiff("d", sToDate, Date.Now.Date) < 0) Then
                _genFun.RunScript(Me, "ShowError('Warning','Cannot do consumption on future date ');", False)
                txtToDate.Focus()
                Return
            End If
            ' When consumption has already been recorded, the from date must not be earlier than
            ' the last consumption date. With a last date of 10/03, a from date of 09/03 gives
            ' DateDiff -1 and is rejected, while 10/03 gives 0 and passes. A NODATA answer skips
            ' this check.
            If Not IsNothing(oIndentBll.GetConspDate(Session("HoCode").ToString())) Then
                If oIndentBll.GetConspDate(Session("HoCode").ToString()) <> "NODATA" Then

                    If Not _genFun.ConvertToDate(New IndentBLL().GetConspDate(Session("HoCode")), sCurDate, "dd/MM/yyyy") Then
                        _genFun.RunScript(Me, "ShowError('Warning','Error in from date');", False)
                        txtToDate.Focus()
                        Return
                    End If
                    If (DateDiff("d", sCurDate, sFromDate) < 0) Then
                        _genFun.RunScript(Me, "ShowError('Warning','Auto requisition already done upto " & sCurDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & " ');", False)
                        txtToDate.Focus()
                        Return
                    End If
                End If
            End If

            ' Only the two dates are set on the DTO here. The product and serial filters are added
            ' later, by selectProcedure and AutoConsumption, from the checked repeater rows.
            oReagentconsumption.ReAgConspFromDate = sFromDate
            oReagentconsumption.ReAgConspToDate = sToDate
            dtSearch = oIndentBll.GetReAgentConspList(oReagentconsumption)
            If Not IsNothing(dtSearch) Then
                If dtSearch.Rows.Count > 0 Then
                    RptrReorderSettings.DataSource = dtSearch
                    RptrReorderSettings.DataBind()
                    ' With data, the client switches to the list view and focuses the filter box
                    ' of the history table. The heading records the range in dd-MMM-yyyy form.
                    _genFun.RunScript(Me, "ChagePageView();$('#tblHistoryList_filter input').focus();", True)
                    spHead.InnerText = "Result Entered from " & Format(sFromDate, "dd-MMM-yyyy") & " To " & Format(sToDate, "dd-MMM-yyyy")
                Else
                    _genFun.RunScript(Me, "ShowError('Warning','No data found');", False)
                    RptrReorderSettings.DataSource = New DataTable
                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged and swallowed, so the user sees no message and the repeater
            ' keeps whatever it showed before.
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Handler for the Load button. Process logs the exceptions raised inside its own Try, so this
    ''' outer catch only sees failures outside it, such as in creating its business objects.
    ''' </summary>
    Protected Sub btnLoad_ServerClick(sender As Object, e As EventArgs) Handles btnLoad.ServerClick
        Dim _genFun As New GenFunction
        Dim oindentBll As New IndentBLL
        Try

            Process()
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Back clears the bound list by binding Nothing and returns the client to the initial view,
    ''' keeping the entered dates.
    ''' </summary>
    Protected Sub BackButton_ServerClick(sender As Object, e As EventArgs) Handles BackButton.ServerClick
        RptrReorderSettings.DataSource = Nothing
        RptrReorderSettings.DataBind()
        _genFun.RunScript(Me, "changeToPageLoadView();", True)
    End Sub
    ''' <summary>
    ''' Cancel empties every input with the Clear class on the client and binds an empty table, so
    ''' the repeater renders no rows.
    ''' </summary>
    Protected Sub CancelButton_ServerClick(sender As Object, e As EventArgs) Handles CancelButton.ServerClick
        _genFun.RunScript(Me, "$('.Clear').val('');", True)
        RptrReorderSettings.DataSource = New DataTable
        RptrReorderSettings.DataBind()
        btnLoad.Focus()

    End Sub

    ''' <summary>
    ''' Collects the product and serial codes of the checked rows, fetches the per-item consumption
    ''' totals for them and writes an item table into DivDialog. It returns text that
    ''' btnSelect_Click compares: NoData when no row is checked, True or False after the query,
    ''' False after a logged exception, and Nothing when the query itself returns Nothing.
    ''' </summary>
    Public Function selectProcedure() As String

        Dim oReagentconsumption As New ReagentConsumptionDto
        Dim oIndentBll As New IndentBLL
        Dim sActive As Boolean = False

        Dim sFromDate As DateTime
        Dim sToDate As DateTime
        Try
            ' Each repeater item carries a chkActive box and hidden hdnPdCode and hdnBmcSlno
            ' fields. The two DTO lists are filled in step, so their entries pair up by index for
            ' each checked row.
            For i As Integer = 0 To RptrReorderSettings.Items.Count - 1

                If DirectCast(RptrReorderSettings.Items(i).FindControl("chkActive"), HtmlInputCheckBox).Checked Then
                    sActive = True
                    Dim hdnPdCode As HtmlInputHidden = DirectCast(RptrReorderSettings.Items(i).FindControl("hdnPdCode"), HtmlInputHidden)

                    oReagentconsumption.ReAgConspProCat.Add(hdnPdCode.Value)

                    Dim hdnBmcSlno As HtmlInputHidden = DirectCast(RptrReorderSettings.Items(i).FindControl("hdnBmcSlno"), HtmlInputHidden)

                    oReagentconsumption.ReAgConspBmcSlno.Add(hdnBmcSlno.Value)

                End If
            Next
            _genFun.ConvertToDate(txtFromDate.Value, sFromDate, "dd/MM/yyyy")

            _genFun.ConvertToDate(txtToDate.Value, sToDate, "dd/MM/yyyy")
            oReagentconsumption.ReAgConspFromDate = sFromDate
            oReagentconsumption.ReAgConspToDate = sToDate
            ' The dates are set before this check. With nothing checked, the method stops without
            ' querying or touching the dialog.
            If Not sActive Then
                selectProcedure = "NoData"
                Return selectProcedure
            End If


            Dim dtOutletStock As DataTable
            Dim sNewTable As String = ""
            Dim Cnt As Integer
            _genFun.RunScript(Me, "$('#divDisplay').html();", True)
            DivDialog.InnerHtml = String.Empty

            ' The result has one row per item, with its code, description and total consumption
            ' (RCN_CONSUMPTION) for the selected rows and date range.
            dtOutletStock = oIndentBll.GetReAgentConspData(oReagentconsumption)


            If Not IsNothing(dtOutletStock) Then

                If dtOutletStock.Rows.Count > 0 Then
                    ' The dialog holds two tables: the item summary built here and a hidden
                    ' details table (divDetl). The client fills that table's body, tblItemDetail,
                    ' from getItemDetails when a summary row is clicked.
                    sNewTable = "<div id='divDialogTop' style='width:100%;box:sizing:border-box;' class='DatatableWidthparent'>"
                    sNewTable = sNewTable + "<table id='tblIssItem' cellpadding='0' cellspacing='0' class='CommonTable' style='width:100%;colour:black; border:none;'>"
                    sNewTable = sNewTable + "<thead>"
                    sNewTable = sNewTable + "<tr class='header'> "
                    sNewTable = sNewTable + "<th><span>Sl#</span></th>"
                    sNewTable = sNewTable + "<th><span>Item</span></th>"
                    sNewTable = sNewTable + "<th style='text-align:right;padding-right:10px;'><span>Consumption Qty</span></th>"
                    sNewTable = sNewTable + "</tr>"
                    sNewTable = sNewTable + "</thead>"
                    sNewTable = sNewTable + "<tbody>"

                    For I As Integer = 0 To dtOutletStock.Rows.Count - 1
                        ' Cnt is a 1-based serial for display. The item code travels in a hidden
                        ' input in the first cell, so the row click handler can read it for the
                        ' details request.
                        Cnt = Cnt + 1
                        sNewTable = sNewTable + "<tr title='Click on the row to get Item Details' onclick='getConspItemDetails(this);' data-Select='0' >"
                        sNewTable = sNewTable + "<td>" & CStr(Cnt)
                        sNewTable = sNewTable + "<input type='hidden' id='hdnItCode' value='" & dtOutletStock.Rows(I)("IT_CODE") & "'/>"
                        sNewTable = sNewTable + "</td>"
                        sNewTable = sNewTable + "<td>" & dtOutletStock.Rows(I)("ITC_DESC") & "</td>"
                        sNewTable = sNewTable + "<td style='text-align:right;padding-right:10px;'>" & dtOutletStock.Rows(I)("RCN_CONSUMPTION") & "</td>"
                        sNewTable = sNewTable + "</tr>"

                    Next

                    sNewTable = sNewTable + "</tbody>"
                    sNewTable = sNewTable + "</table>"
                    sNewTable = sNewTable + "</div>  "
                    sNewTable = sNewTable + " <div id='divDetl' style='margin-top:3px;width:100%;display:none;box:sizing:border-box;' class='DatatableWidthparent' >"
                    sNewTable = sNewTable + "<table id='tblIssItemDetails' class='CommonTable' cellpadding='0' cellspacing='0' style='width:100%;colour:black; border:none;'><thead>"
                    sNewTable = sNewTable + "<tr class='header'>"
                    sNewTable = sNewTable + "<th>Supplier</th>"
                    sNewTable = sNewTable + "<th>Item Name</th>"
                    sNewTable = sNewTable + "<th style='text-align:right;'>QOH</th>"
                    sNewTable = sNewTable + "<th style='text-align:right;padding-right:5px;'>Loose QOH</th>"
                    sNewTable = sNewTable + "<th>Batch#</th>"
                    sNewTable = sNewTable + "<th>Expiry Date</th>"
                    sNewTable = sNewTable + "<th></th>"
                    sNewTable = sNewTable + "</tr>"
                    sNewTable = sNewTable + "</thead><tbody id='tblItemDetail'></tbody>"
                    sNewTable = sNewTable + "</table>"
                    sNewTable = sNewTable + "</div>"
                    DivDialog.InnerHtml = sNewTable

                    ' SetDialog opens the dialog, and the details body is emptied so rows from a
                    ' previously clicked item do not remain.
                    _genFun.RunScript(Me, "SetDialog();  $('#tblItemDetail').html(''); ", True)
                    _genFun.RunScript(Me, "ChagePageView();", True)

                    ' Assigning the Boolean True to the String-typed result stores the text True,
                    ' which is the value btnSelect_Click compares against.
                    selectProcedure = True
                    Return selectProcedure

                Else
                    _genFun.RunScript(Me, "ShowError('Warning','No data found');", False)
                    RptrReorderSettings.DataSource = New DataTable
                    selectProcedure = False
                    Return selectProcedure
                End If
            End If


        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears any earlier dialog, then acts on the text from selectProcedure. True needs nothing
    ''' more because the dialog script is already queued. NoData warns and reloads the list through
    ''' a client click on btnLoad. Anything else, including False and Nothing, reports that the
    ''' request could not be processed.
    ''' </summary>
    Protected Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        DivDialog.InnerHtml = ""
        Dim sreturnData As String
        sreturnData = selectProcedure()
        If sreturnData = "True" Then
        ElseIf sreturnData = "NoData" Then

            _genFun.RunScript(Me, "ShowError('Warning','Please select any bill ')", False)
            _genFun.RunScript(Me, "ChagePageView();$('#btnLoad').trigger('click');", True)

        Else
            _genFun.RunScript(Me, "ShowError('Warning','Unable to process ')", False)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Page method the client calls for one item. It lists the item's stock batches at the outlet
    ''' and marks how the quantity Qty would be taken from them, returning table rows as HTML. It
    ''' returns NoData when no batch exists, and Nothing after a logged error, for example when Qty
    ''' is not numeric and CDbl throws.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function getItemDetails(Code As String, Qty As String, OuCode As String) As String
        Dim _genFun As New GenFunction
        Dim oIndentBll As New IndentBLL
        Dim dtSearch As New DataTable
        Dim sTable As String = ""
        Dim iQty As Integer
        Dim iLoose As Integer
        Dim dItemStock As Double
        Dim iCount As Integer
        Dim iPTotal As Integer = 0
        Dim dCurStock As Double = 0
        Dim dTotStock As Double = 0
        Try
            _genFun.CheckSession()

            ' Batches come back in the order chosen by GetReAgentConspItemDetails, and the
            ' allocation below consumes them in exactly that order.
            dtSearch = oIndentBll.GetReAgentConspItemDetails(Code, OuCode)
            dCurStock = CDbl(Qty)

            If Not IsNothing(dtSearch) AndAlso dtSearch.Rows.Count > 0 Then
                For i As Integer = 0 To dtSearch.Rows.Count - 1

                    iCount = iCount + 1
                    iQty = IIf(IsDBNull(dtSearch.Rows(i)("ITN_QTY")), 0, dtSearch.Rows(i)("ITN_QTY"))
                    iLoose = IIf(IsDBNull(dtSearch.Rows(i)("ITN_LOOSE")), 0, dtSearch.Rows(i)("ITN_LOOSE"))
                    ' Batch stock in whole units is the whole quantity plus the loose pieces
                    ' divided by the break quantity; a missing or zero break quantity counts as 1.
                    ' Example: ITN_QTY 3, ITN_LOOSE 4 and ITN_BREAKQTY 10 give 3.4.
                    dItemStock = iQty + iLoose / Math.Max(CDbl(IIf(IsDBNull(dtSearch.Rows(i)("ITN_BREAKQTY")), 0, dtSearch.Rows(i)("ITN_BREAKQTY"))), 1)

                    ' Greedy allocation: a batch that fits in the remaining quantity is taken
                    ' whole and its stock is subtracted. With Qty 5 and batches of 3 and 4, the
                    ' first is taken whole (2 remains) and the second gets a row for 2. If every
                    ' batch fits, every batch is listed whole and the leftover appears in no row.
                    If dItemStock <= dCurStock Then
                        sTable = sTable + "<tr>"
                        sTable = sTable + "<td>" & IIf(IsDBNull(dtSearch.Rows(i)("SUC_NAME")), "", dtSearch.Rows(i)("SUC_NAME")) & " </td>"
                        sTable = sTable + "<td>" & dtSearch.Rows(i)("ITC_DESC") & "</td>"
                        sTable = sTable + "<td style='text-align:right;'>" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_QTY")), 0, Convert.ToInt32(dtSearch.Rows(i)("ITN_QTY"))) & "</td>"
                        sTable = sTable + "<td style='text-align:right;'>" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_LOOSE")), 0, Convert.ToInt32(dtSearch.Rows(i)("ITN_LOOSE"))) & "</td>"
                        sTable = sTable + "<td>" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_BATCHNO")), "", dtSearch.Rows(i)("ITC_BATCHNO")) & "  </td>"
                        sTable = sTable + "<td>" & IIf(IsDBNull(dtSearch.Rows(i)("ITD_EXPDATE")), "", dtSearch.Rows(i)("ITD_EXPDATE")) & "  </td>"
                        sTable = sTable + "<td>"
                        sTable = sTable + "<input type='checkbox' id='chkActive' runat='server'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspItCode' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("IT_CODE")), "", dtSearch.Rows(i)("IT_CODE")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspDocNo' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_DOCNO")), "", dtSearch.Rows(i)("ITC_DOCNO")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspDocType' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_DOCTYPE")), "", dtSearch.Rows(i)("ITC_DOCTYPE")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspItcSlno' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_SLNO")), "", dtSearch.Rows(i)("ITC_SLNO")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspPurType' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_PURTYPE")), "", dtSearch.Rows(i)("ITC_PURTYPE")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspPRate' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_PRATE")), 0, dtSearch.Rows(i)("ITN_PRATE")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspStrip' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_STRIP")), 0, dtSearch.Rows(i)("ITN_STRIP")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspPack' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_PACK")), 0, dtSearch.Rows(i)("ITN_PACK")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspBrk' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_BREAKABLE")), "N", dtSearch.Rows(i)("ITC_BREAKABLE")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspBrkQty' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_BREAKQTY")), 0, dtSearch.Rows(i)("ITN_BREAKQTY")) & "'>"
                        ' A whole batch is carried as whole.loose text, so 3 units and 4 loose
                        ' become 3.4; InsertEntry splits this back on the period.
                        sTable = sTable + "<input type='hidden' id='hdnConspQty' runat='server' value='" & iQty & "." & iLoose & "'>"
                        sTable = sTable + "</td>"
                        sTable = sTable + "</tr>"
                        dCurStock = dCurStock - dItemStock
                    Else
                        sTable = sTable + "<tr>"
                        sTable = sTable + "<td>" & IIf(IsDBNull(dtSearch.Rows(i)("SUC_NAME")), "", dtSearch.Rows(i)("SUC_NAME")) & " </td>"
                        sTable = sTable + "<td>" & dtSearch.Rows(i)("ITC_DESC") & "</td>"
                        sTable = sTable + "<td style='text-align:right;'>" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_QTY")), 0, Convert.ToInt32(dtSearch.Rows(i)("ITN_QTY"))) & "</td>"
                        sTable = sTable + "<td style='text-align:right;padding-right:5px;'>" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_LOOSE")), 0, Convert.ToInt32(dtSearch.Rows(i)("ITN_LOOSE"))) & "</td>"
                        sTable = sTable + "<td>" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_BATCHNO")), "", dtSearch.Rows(i)("ITC_BATCHNO")) & "</td>"
                        sTable = sTable + "<td>" & IIf(IsDBNull(dtSearch.Rows(i)("ITD_EXPDATE")), "", dtSearch.Rows(i)("ITD_EXPDATE")) & "</td>"
                        sTable = sTable + "<td>"
                        sTable = sTable + "<input type='checkbox' id='chkActive' runat='server'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspItCode' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("IT_CODE")), "", dtSearch.Rows(i)("IT_CODE")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspDocNo' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_DOCNO")), "", dtSearch.Rows(i)("ITC_DOCNO")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspDocType' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_DOCTYPE")), "", dtSearch.Rows(i)("ITC_DOCTYPE")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspItcSlno' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_SLNO")), "", dtSearch.Rows(i)("ITC_SLNO")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspPurType' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_PURTYPE")), "", dtSearch.Rows(i)("ITC_PURTYPE")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspPRate' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_PRATE")), 0, dtSearch.Rows(i)("ITN_PRATE")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspStrip' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_STRIP")), 0, dtSearch.Rows(i)("ITN_STRIP")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspPack' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_PACK")), 0, dtSearch.Rows(i)("ITN_PACK")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspBrk' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITC_BREAKABLE")), "N", dtSearch.Rows(i)("ITC_BREAKABLE")) & "'>"
                        sTable = sTable + "<input type='hidden' id='hdnConspBrkQty' runat='server' value='" & IIf(IsDBNull(dtSearch.Rows(i)("ITN_BREAKQTY")), 0, dtSearch.Rows(i)("ITN_BREAKQTY")) & "'>"
                        ' Here the remaining amount is written as a plain Double. InsertEntry
                        ' splits it on the period as well, so a remainder of 2.5 is read there as
                        ' 2 units and 5 loose.
                        sTable = sTable + "<input type='hidden' id='hdnConspQty' runat='server' value='" & dCurStock & "'>"
                        sTable = sTable + "</td>"
                        sTable = sTable + "</tr>"
                        Exit For
                    End If
                Next
            Else
                sTable = "NoData"
            End If
            Return sTable

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")

            Return Nothing
        End Try
    End Function
#End Region
#Region "Insert Procedure"
    ''' <summary>
    ''' Page method that saves the batch lines the user ticked in the details table. Each dictionary
    ''' is one line, with keys such as OuCode, ConspMHHospDate, ItCode, Qty and PRate. A missing key
    ''' throws, is logged and makes the method return Nothing. Otherwise it returns Success or
    ''' Failure from InsertReagentItemConsumption.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function InsertEntry(Data As List(Of Dictionary(Of String, String))) As String
        Dim _genFun As New GenFunction
        Dim oIndentBll As New IndentBLL
        Dim oreagentconspDto As New ReagentConsumptionDto
        Dim oreagentconspitemDto As ReagentItemConsumptionDto
        Dim oConspItemList As New List(Of ReagentItemConsumptionDto)
        Dim bResult As Boolean
        Dim ConspDate As DateTime
        Dim sReturn As String
        Dim tokens As String()
        Dim sLocalPath As String = System.Environment.GetCommandLineArgs()(0)
        Dim sExeName As String = Path.GetFileName(sLocalPath)
        Dim sBreak As String
        Dim dBrkQty As Double
        Dim dTotAmount As Double
        Dim dAmount As Double
        Dim dPackVal As Double
        Dim dPRate As Double
        Dim dStripVal As Double
        Dim iQty As Integer = 0
        Dim iLooseVal As Integer = 0
        Dim sQty As String
        Dim sPurchaseType As String
        Try
            For Each consp As Dictionary(Of String, String) In Data
                ' Header fields are overwritten for each entry, so outlet, user, hospital and
                ' posting date come from the last dictionary in the list. All lines are saved
                ' under that one header.
                oreagentconspDto.ReAgConspOuCode = consp("OuCode").Trim.ToString()
                oreagentconspDto.ReAgConspUsCode = HttpContext.Current.Session("UserCode").ToString().Trim()
                oreagentconspDto.ReAgConspHoCode = HttpContext.Current.Session("HoCode").ToString().Trim()
                ' An empty or unparsable posting date aborts the whole save. The exception is
                ' caught below, logged and Nothing is returned, so no line is inserted.
                If consp("ConspMHHospDate").Trim.ToString() = "" Then
                    Throw New Exception("Updating date is missing " & consp("ConspMHHospDate").Trim.ToString())
                End If
                If Not _genFun.ConvertToDate(consp("ConspMHHospDate").Trim.ToString(), ConspDate, "dd/MM/yyyy") Then
                    Throw New Exception("Error in Updating date" & consp("ConspMHHospDate").Trim.ToString())
                End If
                oreagentconspDto.ReAgConspMHHospDate = ConspDate

                oreagentconspitemDto = New ReagentItemConsumptionDto
                oreagentconspitemDto.ReAgConspItCode = IIf(IsDBNull(consp("ItCode").Trim.ToString()), "", consp("ItCode").Trim.ToString())
                oreagentconspitemDto.ReAgConspDocNo = IIf(IsDBNull(consp("DocNo").Trim.ToString()), "", consp("DocNo").Trim.ToString())
                oreagentconspitemDto.ReAgConspDocType = IIf(IsDBNull(consp("DocType").Trim.ToString()), "", consp("DocType").Trim.ToString())
                oreagentconspitemDto.ReAgConspItcSlno = IIf(IsDBNull(consp("ItcSlno").Trim.ToString()), "", consp("ItcSlno").Trim.ToString())
                oreagentconspitemDto.ReAgConspBatch = IIf(IsDBNull(consp("Batch").Trim.ToString()), "", consp("Batch").Trim.ToString())
                oreagentconspitemDto.ReAgConspExpiry = IIf(IsDBNull(consp("Expiry").Trim.ToString()), "", consp("Expiry").Trim.ToString())
                oreagentconspitemDto.ReAgConspPurType = IIf(IsDBNull(consp("PurType").Trim.ToString()), "", consp("PurType").Trim.ToString())
                ' Text values are converted implicitly to the numeric DTO properties and locals. A
                ' non-numeric PRate, Strip, Pack or BrkQty raises an InvalidCastException, which
                ' aborts the save the same way.
                oreagentconspitemDto.ReAgConspPRate = IIf(IsDBNull(consp("PRate").Trim.ToString()), 0, consp("PRate").Trim.ToString())
                oreagentconspitemDto.ReAgConspStrip = IIf(IsDBNull(consp("Strip").Trim.ToString()), 0, consp("Strip").Trim.ToString())
                oreagentconspitemDto.ReAgConspPack = IIf(IsDBNull(consp("Pack").Trim.ToString()), 0, consp("Pack").Trim.ToString())
                oreagentconspitemDto.ReAgConspBreakable = IIf(IsDBNull(consp("Break").Trim.ToString()), "N", consp("Break").Trim.ToString())
                oreagentconspitemDto.ReAgConspBrkQty = IIf(IsDBNull(consp("BrkQty").Trim.ToString()), 0, consp("BrkQty").Trim.ToString())
                sQty = IIf(IsDBNull(consp("Qty").Trim.ToString()), 0, consp("Qty").Trim.ToString())
                sPurchaseType = IIf(IsDBNull(consp("PurType").Trim.ToString()), "", consp("PurType").Trim.ToString())
                dPRate = IIf(IsDBNull(consp("PRate").Trim.ToString()), 0, consp("PRate").Trim.ToString())
                dStripVal = IIf(IsDBNull(consp("Strip").Trim.ToString()), 0, consp("Strip").Trim.ToString())
                dPackVal = IIf(IsDBNull(consp("Pack").Trim.ToString()), 0, consp("Pack").Trim.ToString())
                sBreak = IIf(IsDBNull(consp("Break").Trim.ToString()), "N", consp("Break").Trim.ToString())
                dBrkQty = IIf(IsDBNull(consp("BrkQty").Trim.ToString()), 0, consp("BrkQty").Trim.ToString())
                ' Qty arrives as whole.loose text: the first part becomes the whole quantity and
                ' the second the loose count. For example, 3.4 gives iQty 3 and iLooseVal 4, and 3
                ' gives iQty 3 with no loose. An empty Qty fails the numeric conversion and aborts
                ' the save.
                tokens = sQty.Split(".")

                iLooseVal = 0
                dAmount = 0
                For i As Integer = 0 To tokens.Length - 1
                    If i = 0 Then
                        iQty = tokens(i)

                    Else
                        iLooseVal = tokens(i)
                    End If

                Next
                oreagentconspitemDto.ReAgConspQty = iQty
                oreagentconspitemDto.ReAgConspLoose = iLooseVal
                ' Whole units are priced by purchase type. N uses the rate per unit, B divides the
                ' rate by pack and then by strip, and any other type divides by strip only.
                ' Example: PRate 120, Pack 2, Strip 10, type B and 3 units give 120/2/10*3 = 18.
                If (iQty > 0) Then
                    If sPurchaseType = "N" Then
                        dAmount = dPRate * iQty
                    ElseIf sPurchaseType = "B" Then

                        dAmount = (dPRate / dPackVal) / dStripVal * iQty
                    ElseIf sPurchaseType <> "N" Or sPurchaseType <> "B" Then
                        dAmount = (dPRate / dStripVal) * iQty

                    End If
                End If
                ' Loose pieces are priced at the unit price further divided by the break quantity,
                ' with 0 replaced by 1 to avoid dividing by zero. Example: type N, PRate 50,
                ' BrkQty 10 and 4 loose add 50/10*4 = 20.
                If (iLooseVal > 0) Then

                    If dBrkQty = 0 Then
                        dBrkQty = 1
                    End If

                    If sPurchaseType = "N" Then
                        dAmount = dAmount + ((dPRate / dBrkQty) * iLooseVal)
                    ElseIf sPurchaseType = "B" Then

                        dAmount = dAmount + (((dPRate / dPackVal) / dStripVal / dBrkQty) * iLooseVal)
                    ElseIf sPurchaseType <> "N" Or sPurchaseType <> "B" Then
                        dAmount = dAmount + ((dPRate / dStripVal / dBrkQty) * iLooseVal)

                    End If


                End If
                'AMOUNT
                oreagentconspitemDto.ReAgConspAmount = Math.Round(dAmount, 2)

                ' The running total adds the unrounded amount and is rounded once at the end, so
                ' it can differ by a cent from the sum of the rounded line amounts.
                dTotAmount = dTotAmount + dAmount

                oreagentconspDto.ReAgConspItem.Add(oreagentconspitemDto)

            Next
            oreagentconspDto.ReAgConspTotAmount = Math.Round(dTotAmount, 2)
            ' One call writes the header together with every line collected in ReAgConspItem.
            bResult = oIndentBll.InsertReagentItemConsumption(oreagentconspDto)
            If bResult Then
                sReturn = "Success"
            Else
                sReturn = "Failure"
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            Return Nothing
        End Try
        Return sReturn

    End Function
#End Region

    ''' <summary>
    ''' Runs automatic consumption for the checked rows. It refuses to start with nothing checked,
    ''' calls AutoConsumption, reports the result and, on success, moves the date fields to the next
    ''' window. It then shows a dialog of items whose consumption stock could not fully cover, built
    ''' from the rows AutoConsumption left in sInnerMainTable.
    ''' </summary>
    Protected Sub btnAutoConsp_Click(sender As Object, e As EventArgs) Handles btnAutoConsp.Click
        Dim sChkActive As Boolean
        Dim CurConspDate As Date

        Dim sReturnData As String = ""
        Dim oIndentBll As New IndentBLL

        Try
            For i As Integer = 0 To RptrReorderSettings.Items.Count - 1
                If DirectCast(RptrReorderSettings.Items(i).FindControl("chkActive"), HtmlInputCheckBox).Checked Then
                    sChkActive = True
                End If
            Next
            If Not sChkActive Then

                _genFun.RunScript(Me, "ShowError('Warning','Please select any bill ')", False)
                _genFun.RunScript(Me, "ChagePageView();$('#btnLoad').trigger('click');", True)
                Return

            End If
            ' AutoConsumption returns Nothing after a logged exception, and that lands in the
            ' Unable to save branch below.
            sReturnData = AutoConsumption()

            If sReturnData = "Success" Then
                _genFun.RunScript(Me, "ShowError('Info','Data saved sucessfully');", False)
                _genFun.RunScript(Me, "changeToPageLoadView();", True)
                ' Next window after a save: for a central hospital, from is the stored last
                ' consumption date and to is the day after, so 10/03 gives 10/03 to 11/03.
                ' Otherwise the window is yesterday to today. GetLastConspDate serves the same
                ' rule to the client.
                If (_SettDal.GetHospitalSettings.CentralHospital) Then
                    If Not IsNothing(oIndentBll.GetConspDate(HttpContext.Current.Session("HoCode").ToString())) Then
                        _genFun.ConvertToDate(New IndentBLL().GetConspDate(HttpContext.Current.Session("HoCode")), CurConspDate, "dd/MM/yyyy")
                        txtFromDate.Value = CurConspDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                        txtToDate.Value = CurConspDate.AddDays(1).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                    End If
                Else
                    txtToDate.Value = Date.Now.Date.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                    txtFromDate.Value = Date.Now.Date.AddDays(-1).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                End If

            ElseIf sReturnData = "NoData" Then
                _genFun.RunScript(Me, "ShowError('Warning','No item found for consumption');", False)
            Else
                _genFun.RunScript(Me, "ShowError('Warning','Unable to save');", False)
            End If
            ' Only items with a remaining shortfall fill this buffer, so the dialog appears only
            ' when some consumption is still pending, whatever the save result was.
            If sInnerMainTable.Trim.Length > 0 Then
                sNewTable = "<table id='tblConspItem' class='CommonTable' style='width:100%;colour:black; border:none;' cellpadding='0' cellspacing='0'>"
                sNewTable = sNewTable + "<thead> "
                sNewTable = sNewTable + "<tr> "
                sNewTable = sNewTable + "<th ><span>Sl#</span></th>"
                sNewTable = sNewTable + "<th><span>Item</span></th>"
                sNewTable = sNewTable + "<th style='text-align:right;'><span>Consumption Qty</span></th>"
                sNewTable = sNewTable + "<th style='text-align:right;padding:right:10px;'><span>Consumption Pending</span></th>"
                sNewTable = sNewTable + "</tr>"
                sNewTable = sNewTable + "</thead> "
                sNewTable = sNewTable + "<tbody> "
                sNewTable = sNewTable + sInnerMainTable
                sNewTable = sNewTable + "</tbody> "
                sNewTable = sNewTable + "</table>"


                DivConspDialog.InnerHtml = sNewTable
                _genFun.RunScript(Me, "SetDialogOpen();", True)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Server-side counterpart of the manual batch selection. It validates the dates, loads the
    ''' per-item consumption for the checked rows and spreads each item's quantity over its outlet
    ''' batches, greedily as getItemDetails does. All allocated lines are saved in one insert. It
    ''' returns Success, Failure or NoData; after a thrown and logged error it returns Nothing.
    ''' </summary>
    Public Function AutoConsumption() As String

        Dim oReagentconsumption As New ReagentConsumptionDto
        Dim oIndentBll As New IndentBLL
        Dim tokens As String()
        Dim iLooseVal As Double
        Dim dAmount As Double
        Dim TotalConsAmount As Double
        Dim sChkActive As Boolean = False
        Dim sDocNo As String = ""
        Dim dtCurrentTable As DataTable = New DataTable

        Dim dtConsItem As DataTable = New DataTable
        Dim dtSearch As DataTable = New DataTable
        Dim sOutLet As String
        Dim sitCode As String
        Dim dConsQty As Double
        Dim iConsQty As String
        Dim iConsLoose As String
        Dim dBatchQty As Double

        Dim oConsItemList As New List(Of ReagentItemConsumptionDto)
        Dim dtOutItem As DataTable
        Dim dBatchStock As Double
        Dim dPRates As Double
        Dim sStrip As Double
        Dim sPack As Double
        Dim sBreak As String
        Dim sQty As String
        Dim sFromDate As DateTime
        Dim sPurType As String
        ' Buffer for one dtConsItem row. Its 14 slots (0 to 13) match the 14 columns added below,
        ' in the same order.
        Dim aryDtlValues(13) As String
        Dim iCount As Integer
        Dim aryQty(14) As String
        Dim iProQty As Integer = 0
        Dim sToDate As DateTime
        Dim dBrkQty As Double
        'Convert date Format correctly

        Try
            sOutLet = hdnOutlet.Value.Trim()
            ' Blank dates are reported by throwing, so the message goes only to the log and the
            ' caller receives Nothing.
            If txtFromDate.Value = "" Or txtToDate.Value = "" Then
                If txtFromDate.Value = "" Then

                    Throw New Exception("From Date cannot be blank")

                ElseIf txtToDate.Value = "" Then

                    Throw New Exception("To Date cannot be blank")

                End If
            End If

            If Not _genFun.ConvertToDate(txtFromDate.Value, sFromDate, "dd/MM/yyyy") Then
                Throw New Exception("Error in From Date" & txtFromDate.Value & sFromDate)
            ElseIf Not _genFun.ConvertToDate(txtToDate.Value, sToDate, "dd/MM/yyyy") Then
                Throw New Exception("Error in To Date" & txtFromDate.Value & sToDate)
            End If
            If (DateDiff("d", sFromDate, sToDate) < 0) Then
                Throw New Exception("From Date cannot be greater than To Date" & sFromDate & sToDate)
            End If
            oReagentconsumption.ReAgConspFromDate = sFromDate
            oReagentconsumption.ReAgConspToDate = sToDate
            ' Working table of allocated batch lines. CON_QTY holds the quantity to consume:
            ' whole.loose text for full batches, or the remaining amount for the last partial one.
            dtConsItem.Columns.Add("Sl#")
            dtConsItem.Columns.Add("IT_CODE")
            dtConsItem.Columns.Add("ITC_BATCHNO")
            dtConsItem.Columns.Add("ITD_EXPDATE")
            dtConsItem.Columns.Add("ITC_DOCNO")
            dtConsItem.Columns.Add("ITC_DOCTYPE")
            dtConsItem.Columns.Add("ITC_SLNO")
            dtConsItem.Columns.Add("ITC_PURTYPE")
            dtConsItem.Columns.Add("ITN_PRATE")
            dtConsItem.Columns.Add("ITN_STRIP")
            dtConsItem.Columns.Add("ITN_PACK")
            dtConsItem.Columns.Add("ITC_BREAKABLE")
            dtConsItem.Columns.Add("ITN_BREAKQTY")
            dtConsItem.Columns.Add("CON_QTY")
            ' The list query acts as a guard. If the range has no rows, the run stops with an
            ' exception before any allocation, and a Nothing result fails on Rows and is caught
            ' the same way.
            dtSearch = New IndentBLL().GetReAgentConspList(oReagentconsumption)

            If dtSearch.Rows.Count > 0 Then
                ' The same checked rows that selectProcedure uses supply the product and serial
                ' filters. They are added in step, so the two lists stay aligned by index.
                For j As Integer = 0 To RptrReorderSettings.Items.Count - 1

                    If DirectCast(RptrReorderSettings.Items(j).FindControl("chkActive"), HtmlInputCheckBox).Checked Then
                        sChkActive = True
                        Dim hdnPdCode As HtmlInputHidden = DirectCast(RptrReorderSettings.Items(j).FindControl("hdnPdCode"), HtmlInputHidden)



                        oReagentconsumption.ReAgConspProCat.Add(hdnPdCode.Value)


                    End If
                    If DirectCast(RptrReorderSettings.Items(j).FindControl("chkActive"), HtmlInputCheckBox).Checked Then
                        sChkActive = True
                        Dim hdnBmcSlno As HtmlInputHidden = DirectCast(RptrReorderSettings.Items(j).FindControl("hdnBmcSlno"), HtmlInputHidden)


                        oReagentconsumption.ReAgConspBmcSlno.Add(hdnBmcSlno.Value)


                    End If
                Next
                ' One row per item with its total consumption for the range; that total becomes
                ' the quantity to allocate across batches.
                dtOutItem = oIndentBll.GetReAgentConspData(oReagentconsumption)
                If dtOutItem.Rows.Count > 0 Then
                    For j As Integer = 0 To dtOutItem.Rows.Count - 1
                        sitCode = dtOutItem.Rows(j)("IT_CODE").ToString().Trim()
                        dConsQty = dtOutItem.Rows(j)("RCN_CONSUMPTION").ToString().Trim()
                        dBatchQty = dConsQty
                        ' The batch lookup runs when either the item code or the outlet code is
                        ' non-empty.
                        If sitCode.Length > 0 Or sOutLet.Length > 0 Then
                            dtSearch = oIndentBll.GetReAgentConspItemDetails(sitCode, sOutLet)
                            For i As Integer = 0 To dtSearch.Rows.Count - 1
                                iConsQty = IIf(IsDBNull(dtSearch.Rows(i)("ITN_QTY")), 0, Convert.ToInt32(dtSearch.Rows(i)("ITN_QTY")))
                                iConsLoose = IIf(IsDBNull(dtSearch.Rows(i)("ITN_LOOSE")), 0, Convert.ToInt32(dtSearch.Rows(i)("ITN_LOOSE")))
                                ' Batch stock in whole units, as in getItemDetails: the quantity
                                ' plus the loose pieces over the break quantity (at least 1).
                                ' Batches with no stock are skipped and get no line.
                                dBatchStock = CDbl(iConsQty) + CDbl(iConsLoose) / Math.Max(CDbl(IIf(IsDBNull(dtSearch.Rows(i)("ITN_BREAKQTY")), 0, dtSearch.Rows(i)("ITN_BREAKQTY"))), 1)


                                If dBatchStock > 0 Then
                                    ' Worked example: consumption 10 with batches of 3 and 9. The
                                    ' first is taken whole with CON_QTY 3.0 and 7 remains. The
                                    ' second exceeds 7, so it gets CON_QTY 7, the remainder drops
                                    ' to -2 and the loop ends. With batches of 3 and 4, both are
                                    ' taken whole and 3 remains, which marks the item as pending.
                                    If dBatchStock <= dBatchQty Then
                                        iProQty = iProQty + 1
                                        aryDtlValues(0) = iProQty
                                        aryDtlValues(1) = IIf(IsDBNull(dtSearch.Rows(i)("IT_CODE")), "", dtSearch.Rows(i)("IT_CODE"))
                                        aryDtlValues(2) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_BATCHNO")), "", dtSearch.Rows(i)("ITC_BATCHNO"))
                                        aryDtlValues(3) = IIf(IsDBNull(dtSearch.Rows(i)("ITD_EXPDATE")), "", dtSearch.Rows(i)("ITD_EXPDATE"))
                                        aryDtlValues(4) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_DOCNO")), "", dtSearch.Rows(i)("ITC_DOCNO"))
                                        aryDtlValues(5) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_DOCTYPE")), "", dtSearch.Rows(i)("ITC_DOCTYPE"))
                                        aryDtlValues(6) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_SLNO")), "", dtSearch.Rows(i)("ITC_SLNO"))
                                        aryDtlValues(7) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_PURTYPE")), "", dtSearch.Rows(i)("ITC_PURTYPE"))
                                        aryDtlValues(8) = IIf(IsDBNull(dtSearch.Rows(i)("ITN_PRATE")), 0, dtSearch.Rows(i)("ITN_PRATE"))
                                        aryDtlValues(9) = IIf(IsDBNull(dtSearch.Rows(i)("ITN_STRIP")), 0, dtSearch.Rows(i)("ITN_STRIP"))
                                        aryDtlValues(10) = IIf(IsDBNull(dtSearch.Rows(i)("ITN_PACK")), 0, dtSearch.Rows(i)("ITN_PACK"))
                                        aryDtlValues(11) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_BREAKABLE")), "N", dtSearch.Rows(i)("ITC_BREAKABLE"))
                                        aryDtlValues(12) = IIf(IsDBNull(dtSearch.Rows(i)("ITN_BREAKQTY")), 0, dtSearch.Rows(i)("ITN_BREAKQTY"))
                                        aryDtlValues(13) = iConsQty & "." & iConsLoose
                                        dtConsItem.Rows.Add(aryDtlValues)
                                        ' The buffer is cleared after each Rows.Add because it is
                                        ' reused for the next line.
                                        Array.Clear(aryDtlValues, 0, aryDtlValues.Length)
                                        dBatchQty = dBatchQty - dBatchStock


                                    Else
                                        iProQty = iProQty + 1
                                        aryDtlValues(0) = iProQty
                                        aryDtlValues(1) = IIf(IsDBNull(dtSearch.Rows(i)("IT_CODE")), "", dtSearch.Rows(i)("IT_CODE"))
                                        aryDtlValues(2) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_BATCHNO")), "", dtSearch.Rows(i)("ITC_BATCHNO"))
                                        aryDtlValues(3) = IIf(IsDBNull(dtSearch.Rows(i)("ITD_EXPDATE")), "", dtSearch.Rows(i)("ITD_EXPDATE"))
                                        aryDtlValues(4) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_DOCNO")), "", dtSearch.Rows(i)("ITC_DOCNO"))
                                        aryDtlValues(5) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_DOCTYPE")), "", dtSearch.Rows(i)("ITC_DOCTYPE"))
                                        aryDtlValues(6) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_SLNO")), "", dtSearch.Rows(i)("ITC_SLNO"))
                                        aryDtlValues(7) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_PURTYPE")), "", dtSearch.Rows(i)("ITC_PURTYPE"))
                                        aryDtlValues(8) = IIf(IsDBNull(dtSearch.Rows(i)("ITN_PRATE")), 0, dtSearch.Rows(i)("ITN_PRATE"))
                                        aryDtlValues(9) = IIf(IsDBNull(dtSearch.Rows(i)("ITN_STRIP")), 0, dtSearch.Rows(i)("ITN_STRIP"))
                                        aryDtlValues(10) = IIf(IsDBNull(dtSearch.Rows(i)("ITN_PACK")), 0, dtSearch.Rows(i)("ITN_PACK"))
                                        aryDtlValues(11) = IIf(IsDBNull(dtSearch.Rows(i)("ITC_BREAKABLE")), "N", dtSearch.Rows(i)("ITC_BREAKABLE"))
                                        aryDtlValues(12) = IIf(IsDBNull(dtSearch.Rows(i)("ITN_BREAKQTY")), 0, dtSearch.Rows(i)("ITN_BREAKQTY"))
                                        aryDtlValues(13) = dBatchQty
                                        dtConsItem.Rows.Add(aryDtlValues)
                                        Array.Clear(aryDtlValues, 0, aryDtlValues.Length)
                                        dBatchQty = dBatchQty - dBatchStock
                                        Exit For
                                    End If
                                End If
                                iCount = iCount + 1
                                sInnerTable = "<tr >"
                                sInnerTable = sInnerTable + "<td>" & CStr(iCount)
                                sInnerTable = sInnerTable + "</td>"
                                sInnerTable = sInnerTable + "<td>" & dtSearch.Rows(i)("ITC_DESC") & "</td>"
                                sInnerTable = sInnerTable + "<td style='text-align:right;'>" & FormatNumber(dConsQty.ToString(), 2) & "</td>"
                                sInnerTable = sInnerTable + "<td style='text-align:right;padding:right:10px;'>" & FormatNumber(dBatchQty, 2) & "</td>"
                                sInnerTable = sInnerTable + "</tr>"

                                If dBatchQty > 0 And dtSearch.Rows.Count = i Then
                                    sInnerMainTable = sInnerMainTable + sInnerTable
                                End If


                            Next
                            ' After the batch loop, a summary row is built with the requested and
                            ' remaining quantity. It is kept only when something remains, such as
                            ' 3 in the 3-and-4 example, and it then shows in the pending dialog.
                            iCount = iCount + 1
                            sInnerTable = "<tr>"
                            sInnerTable = sInnerTable + "<td>" & CStr(iCount)
                            sInnerTable = sInnerTable + "</td>"
                            sInnerTable = sInnerTable + "<td>" & dtOutItem.Rows(j)("ITC_DESC").ToString().Trim() & "</td>"
                            sInnerTable = sInnerTable + "<td style='text-align:right;'>" & FormatNumber(dConsQty.ToString(), 2) & "</td>"
                            sInnerTable = sInnerTable + "<td style='text-align:right;padding:right:10px;'>" & FormatNumber(dBatchQty, 2) & "</td>"
                            sInnerTable = sInnerTable + "</tr>"
                            If dBatchQty > 0 Then
                                sInnerMainTable = sInnerMainTable + sInnerTable
                            End If
                        End If

                    Next
                Else
                    Throw New Exception("No Data Found " & "GetReAgentConspData ")

                End If
            Else
                Throw New Exception("Stock Found " & "GetReAgentConspList ")
            End If

            ' Only allocated lines are saved. With none, the result is NoData and nothing is
            ' written.
            If dtConsItem.Rows.Count > 0 Then
                For i As Integer = 0 To dtConsItem.Rows.Count - 1

                    oReagentconsumption.ReAgConspOuCode = sOutLet
                    oReagentconsumption.ReAgConspUsCode = HttpContext.Current.Session("UserCode").ToString().Trim()
                    oReagentconsumption.ReAgConspHoCode = HttpContext.Current.Session("HoCode").ToString().Trim()

                    ' All lines are posted under the to date of the range. The header fields
                    ' repeat the same values on each pass.
                    oReagentconsumption.ReAgConspMHHospDate = sToDate
                    Dim oConsItem As New ReagentItemConsumptionDto
                    oConsItem.ReAgConspItCode = IIf(IsDBNull(dtConsItem.Rows(i)("IT_CODE").ToString().Trim()), "", dtConsItem.Rows(i)("IT_CODE").ToString().Trim())
                    oConsItem.ReAgConspDocNo = IIf(IsDBNull(dtConsItem.Rows(i)("ITC_DOCNO").ToString().Trim()), "", dtConsItem.Rows(i)("ITC_DOCNO").ToString().Trim())
                    oConsItem.ReAgConspDocType = IIf(IsDBNull(dtConsItem.Rows(i)("ITC_DOCTYPE").ToString().Trim()), "", dtConsItem.Rows(i)("ITC_DOCTYPE").ToString().Trim())
                    oConsItem.ReAgConspItcSlno = IIf(IsDBNull(dtConsItem.Rows(i)("ITC_SLNO").ToString().Trim()), "", dtConsItem.Rows(i)("ITC_SLNO").ToString().Trim())
                    oConsItem.ReAgConspBatch = IIf(IsDBNull(dtConsItem.Rows(i)("ITC_BATCHNO").ToString().Trim()), "", dtConsItem.Rows(i)("ITC_BATCHNO").ToString().Trim())
                    oConsItem.ReAgConspExpiry = IIf(IsDBNull(dtConsItem.Rows(i)("ITD_EXPDATE").ToString().Trim()), "", dtConsItem.Rows(i)("ITD_EXPDATE").ToString().Trim())
                    oConsItem.ReAgConspPurType = IIf(IsDBNull(dtConsItem.Rows(i)("ITC_PURTYPE").ToString().Trim()), "", dtConsItem.Rows(i)("ITC_PURTYPE").ToString().Trim())
                    oConsItem.ReAgConspPRate = IIf(IsDBNull(dtConsItem.Rows(i)("ITN_PRATE").ToString().Trim()), 0, dtConsItem.Rows(i)("ITN_PRATE").ToString().Trim())
                    oConsItem.ReAgConspStrip = IIf(IsDBNull(dtConsItem.Rows(i)("ITN_STRIP").ToString().Trim()), 0, dtConsItem.Rows(i)("ITN_STRIP").ToString().Trim())
                    oConsItem.ReAgConspPack = IIf(IsDBNull(dtConsItem.Rows(i)("ITN_PACK").ToString().Trim()), 0, dtConsItem.Rows(i)("ITN_PACK").ToString().Trim())
                    oConsItem.ReAgConspBreakable = IIf(IsDBNull(dtConsItem.Rows(i)("ITC_BREAKABLE").ToString().Trim()), "N", dtConsItem.Rows(i)("ITC_BREAKABLE").ToString().Trim())
                    oConsItem.ReAgConspBrkQty = IIf(IsDBNull(dtConsItem.Rows(i)("ITN_BREAKQTY").ToString().Trim()), "0", dtConsItem.Rows(i)("ITN_BREAKQTY").ToString().Trim())
                    sQty = IIf(IsDBNull(dtConsItem.Rows(i)("CON_QTY").ToString().Trim()), 0, dtConsItem.Rows(i)("CON_QTY").ToString().Trim())
                    sPurType = IIf(IsDBNull(dtConsItem.Rows(i)("ITC_PURTYPE").ToString().Trim()), "", dtConsItem.Rows(i)("ITC_PURTYPE").ToString().Trim())
                    dPRates = IIf(IsDBNull(dtConsItem.Rows(i)("ITN_PRATE").ToString().Trim()), 0, dtConsItem.Rows(i)("ITN_PRATE").ToString().Trim())
                    sStrip = IIf(IsDBNull(dtConsItem.Rows(i)("ITN_STRIP").ToString().Trim()), 0, dtConsItem.Rows(i)("ITN_STRIP").ToString().Trim())
                    sPack = IIf(IsDBNull(dtConsItem.Rows(i)("ITN_PACK").ToString().Trim()), 0, dtConsItem.Rows(i)("ITN_PACK").ToString().Trim())
                    sBreak = IIf(IsDBNull(dtConsItem.Rows(i)("ITC_BREAKABLE").ToString().Trim()), "N", dtConsItem.Rows(i)("ITC_BREAKABLE").ToString().Trim())
                    dBrkQty = IIf(IsDBNull(dtConsItem.Rows(i)("ITN_BREAKQTY").ToString().Trim()), 0, dtConsItem.Rows(i)("ITN_BREAKQTY").ToString().Trim())
                    ' CON_QTY is split on the period as in InsertEntry: 3.0 gives 3 units and no
                    ' loose, while a remainder such as 7 gives 7 units. dBatchQty is reused here
                    ' as the whole quantity of the line.
                    tokens = sQty.Split(".")
                    iLooseVal = 0
                    dAmount = 0
                    For j As Integer = 0 To tokens.Length - 1
                        If j = 0 Then
                            dBatchQty = tokens(j)

                        Else
                            iLooseVal = tokens(j)
                        End If

                    Next
                    oConsItem.ReAgConspQty = dBatchQty
                    oConsItem.ReAgConspLoose = iLooseVal
                    ' Pricing follows the same rules as InsertEntry, so a change to one formula
                    ' has to be mirrored in the other to keep manual and automatic amounts equal.
                    If (dBatchQty > 0) Then


                        If sPurType = "N" Then
                            dAmount = dPRates * dBatchQty
                        ElseIf sPurType = "B" Then

                            dAmount = (dPRates / sPack) / sStrip * dBatchQty
                        ElseIf sPurType <> "N" Or sPurType <> "B" Then
                            dAmount = (dPRates / sStrip) * dBatchQty


                        End If
                    End If
                    If (iLooseVal > 0) Then
                        If dBrkQty = 0 Then
                            dBrkQty = 1
                        End If
                        If sPurType = "N" Then
                            dAmount = dAmount + ((dPRates / dBrkQty) * iLooseVal)
                        ElseIf sPurType = "B" Then

                            dAmount = dAmount + (((dPRates / sPack) / sStrip / dBrkQty) * iLooseVal)
                        ElseIf sPurType <> "N" Or sPurType <> "B" Then
                            dAmount = dAmount + ((dPRates / sStrip / dBrkQty) * iLooseVal)


                        End If


                    End If
                    'AMOUNT
                    oConsItem.ReAgConspAmount = Math.Round(dAmount, 2)

                    ' The total adds unrounded line amounts and is rounded once after the loop,
                    ' matching InsertEntry.
                    TotalConsAmount = TotalConsAmount + dAmount
                    oReagentconsumption.ReAgConspItem.Add(oConsItem)

                Next
                oReagentconsumption.ReAgConspTotAmount = Math.Round(TotalConsAmount, 2)
                Dim dtMasSave As Boolean
                ' One insert holds every allocated line, and the text result drives the message
                ' shown by btnAutoConsp_Click.
                dtMasSave = oIndentBll.InsertReagentItemConsumption(oReagentconsumption)
                If dtMasSave Then

                    AutoConsumption = "Success"
                Else
                    AutoConsumption = "Failure"
                End If
            Else
                AutoConsumption = "NoData"
            End If

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")

        End Try
    End Function
    ''' <summary>
    ''' Page method that gives the client the next default range as FrmDate and ToDate in
    ''' dd/MM/yyyy. Central hospitals get the stored last consumption date and the following day;
    ''' other hospitals get yesterday and today. When a central hospital's date lookup returns
    ''' Nothing, both values stay empty strings.
    ''' </summary>
    <WebMethod()>
    Public Shared Function GetLastConspDate() As Dictionary(Of String, String)
        Dim datesettDal As New SettingsBLL
        Dim oindentBll As New IndentBLL
        Dim genFun As New GenFunction
        Dim sCurrentdate As String = ""
        Dim stoDate As String = ""
        If datesettDal.GetHospitalSettings.CentralHospital Then
            If Not IsNothing(oindentBll.GetConspDate(HttpContext.Current.Session("HoCode").ToString())) Then
                Dim sCurDate As DateTime
                Dim dolDate As DateTime
                genFun.ConvertToDate(New IndentBLL().GetConspDate(HttpContext.Current.Session("HoCode")), sCurDate, "dd/MM/yyyy")
                sCurrentdate = sCurDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                dolDate = sCurDate.AddDays(1)
                stoDate = dolDate.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)

            End If
        Else
            stoDate = Date.Now.Date.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            sCurrentdate = Date.Now.Date.AddDays(-1).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)

        End If
        Dim Result As New Dictionary(Of String, String)
        Result.Add("FrmDate", sCurrentdate)
        Result.Add("ToDate", stoDate)
        Return Result
    End Function

End Class
