Option Explicit On

Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
Public Class indent_reagentconsumption_aspx
    Inherits Global.ReagentConsumption

    Private Shared __initialized As Boolean

    Private Shared __stringResource As Object

    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.AppRelativeVirtualPath = "~/Indent/ReagentConsumption.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            Dim dependencies(1) As String
            dependencies(0) = "~/Indent/ReagentConsumption.aspx"
            dependencies(1) = "~/Indent/ReagentConsumption.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As HtmlTitle
        Dim __ctrl As HtmlTitle = New HtmlTitle()
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(New LiteralControl("Reagent Consumption"))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control4() As HtmlLink
        Dim __ctrl As HtmlLink = New HtmlLink()
        __ctrl.Href = "../css/EMRPatientRecord.css"
        CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As HtmlLink
        Dim __ctrl As HtmlLink = New HtmlLink()
        __ctrl.Href = "../css/NSStyle.css"
        CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control6() As HtmlLink
        Dim __ctrl As HtmlLink = New HtmlLink()
        __ctrl.Href = "../css/EMRStyle.css"
        CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As HtmlLink
        Dim __ctrl As HtmlLink = New HtmlLink()
        __ctrl.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
        CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control8() As HtmlLink
        Dim __ctrl As HtmlLink = New HtmlLink()
        __ctrl.Href = "../CSS/jquery-DT-pagination.css"
        CType(__ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control2() As HtmlHead
        Dim __ctrl As HtmlHead = New HtmlHead("head")
        Dim pageTitle As HtmlTitle = Me.__BuildControl__control3()
        Dim recordCss As HtmlLink
        Dim nsCss As HtmlLink
        Dim emrCss As HtmlLink
        Dim jqueryUiCss As HtmlLink
        Dim paginationCss As HtmlLink
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(pageTitle)
        recordCss = Me.__BuildControl__control4()
        __parser.AddParsedSubObject(recordCss)
        nsCss = Me.__BuildControl__control5()
        __parser.AddParsedSubObject(nsCss)
        emrCss = Me.__BuildControl__control6()
        __parser.AddParsedSubObject(emrCss)
        jqueryUiCss = Me.__BuildControl__control7()
        __parser.AddParsedSubObject(jqueryUiCss)
        paginationCss = Me.__BuildControl__control8()
        __parser.AddParsedSubObject(paginationCss)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 524, True))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlScriptManager1() As ScriptManager
        Dim __ctrl As ScriptManager = New ScriptManager()
        ScriptManager1 = __ctrl
        __ctrl.ID = "ScriptManager1"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control9(ByVal __ctrl As Control)
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div class=""divLoadStatus"" style=""top: 4px"">" & vbCrLf & "                    Processing...Please Wait..." & vbCrLf & "                </div>" & vbCrLf & "            "))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlupdateProgress1() As UpdateProgress
        Dim __ctrl As UpdateProgress = New UpdateProgress()
        updateProgress1 = __ctrl
        __ctrl.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control9))
        __ctrl.ID = "updateProgress1"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlSpan3() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("span")
        Span3 = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "Span3"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "")
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "cursor: default; margin-left: 10px; background: grey; color: white; padding: 4px;")
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(New LiteralControl("Transaction Period"))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtFromDate() As HtmlInputText
        Dim __ctrl As HtmlInputText = New HtmlInputText()
        txtFromDate = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "serchdateclass Mandatory")
        __ctrl.ID = "txtFromDate"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 90%; position: relative; background-color: white; cursor: default;")
        CType(__ctrl, IAttributeAccessor).SetAttribute("placeholder", "Next Consumption From Date")
        CType(__ctrl, IAttributeAccessor).SetAttribute("title", "Next Consumption From Date")
        __ctrl.Disabled = True
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtToDate() As HtmlInputText
        Dim __ctrl As HtmlInputText = New HtmlInputText()
        txtToDate = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "serchdateclass Mandatory")
        __ctrl.ID = "txtToDate"
        CType(__ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 90%; position: relative;")
        CType(__ctrl, IAttributeAccessor).SetAttribute("placeholder", "Next Consumption To Date")
        CType(__ctrl, IAttributeAccessor).SetAttribute("title", "Next Consumption To Date")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlbtnLoad() As HtmlInputButton
        Dim __ctrl As HtmlInputButton = New HtmlInputButton()
        btnLoad = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        __ctrl.ID = "btnLoad"
        __ctrl.Value = "Process"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "margin-top:0px;width:100px;height:30px;")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlspHead() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("span")
        spHead = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "spHead"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlSpan4() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("span")
        Span4 = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "Span4"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "UserName")
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "cursor: default; margin-left: 10px;")
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(New LiteralControl("Outlet"))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControltxtOutlet() As HtmlInputText
        Dim __ctrl As HtmlInputText = New HtmlInputText()
        txtOutlet = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "text")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "serchdateclass Clear")
        __ctrl.ID = "txtOutlet"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "width: 54%;/*width: 340px;*/ position: relative; background-color: white; font-weight: bold; color: black;")
        CType(__ctrl, IAttributeAccessor).SetAttribute("placeholder", "Outlet")
        CType(__ctrl, IAttributeAccessor).SetAttribute("title", "Outlet")
        __ctrl.Disabled = True
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlhdnOutlet() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        hdnOutlet = __ctrl
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnOutlet"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control12() As HtmlInputCheckBox
        Dim __ctrl As HtmlInputCheckBox = New HtmlInputCheckBox()
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "checkbox")
        __ctrl.ID = "chkMActive"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "chkMActive")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control11(ByVal __ctrl As Control)
        Dim headerCheckBox As HtmlInputCheckBox
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(524, 1814, True))
        headerCheckBox = Me.__BuildControl__control12()
        __parser.AddParsedSubObject(headerCheckBox)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            </th>" & vbCrLf & "                                        </tr>" & vbCrLf & "                                    </thead>" & vbCrLf & "                            "))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control14() As DataBoundLiteralControl
        Dim __ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(3, 2)
        __ctrl.TemplateControl = Me
        __ctrl.SetStaticString(0, vbCrLf & "                                <tr>" & vbCrLf & "                                    <td class='' style=""width: 3%"">" & vbCrLf & "                                        ")
        __ctrl.SetStaticString(1, vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 5%"">" & vbCrLf & "                                        ")
        __ctrl.SetStaticString(2, vbCrLf & "                                        ")
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBind__control14
        Return __ctrl
    End Function

    Public Sub __DataBind__control14(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, System.Convert.ToString(Container.ItemIndex + 1, CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, System.Convert.ToString(Container.DataItem("BM_NO"), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control15() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnBmcSlno"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control15
        Return __ctrl
    End Function

    Public Sub __DataBinding__control15(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dataBindingExpressionBuilderTarget As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(dataBindingExpressionBuilderTarget.BindingContainer, RepeaterItem)
        dataBindingExpressionBuilderTarget.Value = System.Convert.ToString(Container.DataItem("BMC_SLNO"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control16() As DataBoundLiteralControl
        Dim __ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(5, 4)
        __ctrl.TemplateControl = Me
        __ctrl.SetStaticString(0, vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 5%"">" & vbCrLf & "                                        ")
        __ctrl.SetStaticString(1, vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 10%"">" & vbCrLf & "                                        ")
        __ctrl.SetStaticString(2, vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 15%"">" & vbCrLf & "                                        ")
        __ctrl.SetStaticString(3, vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 10%"">" & vbCrLf & "                                        ")
        __ctrl.SetStaticString(4, vbCrLf & "                                        ")
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBind__control16
        Return __ctrl
    End Function

    Public Sub __DataBind__control16(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, System.Convert.ToString(If(IsDBNull(Container.DataItem("BMD_DATE")), "", New Global.GenFunction().GetDateString(CDate(Container.DataItem("BMD_DATE")), "dd/MM/yyyy")), CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, System.Convert.ToString(Container.DataItem("PT_NO"), CultureInfo.CurrentCulture))
        target.SetDataBoundString(2, System.Convert.ToString(If(IsDBNull(Container.DataItem("PTC_PTNAME")), "", StrConv(CStr(Container.DataItem("PTC_PTNAME")), VbStrConv.ProperCase, 0)), CultureInfo.CurrentCulture))
        target.SetDataBoundString(3, System.Convert.ToString(If(IsDBNull(Container.DataItem("PCC_DESC")), "", StrConv(CStr(Container.DataItem("PCC_DESC")), VbStrConv.ProperCase, 0)), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control17() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnPcCode"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control17
        Return __ctrl
    End Function

    Public Sub __DataBinding__control17(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dataBindingExpressionBuilderTarget As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(dataBindingExpressionBuilderTarget.BindingContainer, RepeaterItem)
        dataBindingExpressionBuilderTarget.Value = System.Convert.ToString(Container.DataItem("PC_CODE"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control18() As DataBoundLiteralControl
        Dim __ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(2, 1)
        __ctrl.TemplateControl = Me
        __ctrl.SetStaticString(0, vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 20%"">" & vbCrLf & "                                        ")
        __ctrl.SetStaticString(1, vbCrLf & "                                        ")
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBind__control18
        Return __ctrl
    End Function

    Public Sub __DataBind__control18(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, System.Convert.ToString(If(IsDBNull(Container.DataItem("PDC_DESC")), "", StrConv(CStr(Container.DataItem("PDC_DESC")), VbStrConv.ProperCase, 0)), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control19() As HtmlInputHidden
        Dim __ctrl As HtmlInputHidden = New HtmlInputHidden()
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        __ctrl.ID = "hdnPdCode"
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBinding__control19
        Return __ctrl
    End Function

    Public Sub __DataBinding__control19(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dataBindingExpressionBuilderTarget As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(dataBindingExpressionBuilderTarget.BindingContainer, RepeaterItem)
        dataBindingExpressionBuilderTarget.Value = System.Convert.ToString(Container.DataItem("TSC_PDCODESUB"), CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control20() As DataBoundLiteralControl
        Dim __ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(4, 3)
        __ctrl.TemplateControl = Me
        __ctrl.SetStaticString(0, vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 17%"">" & vbCrLf & "                                        ")
        __ctrl.SetStaticString(1, vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 5%; text-align: right;"">" & vbCrLf & "                                        ")
        __ctrl.SetStaticString(2, vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 5%; text-align: right;"">" & vbCrLf & "                                        ")
        __ctrl.SetStaticString(3, vbCrLf & "                                    </td>" & vbCrLf & "                                    <td class='' style=""width: 5%;text-align:center;"">" & vbCrLf & "                                        ")
        AddHandler __ctrl.DataBinding, AddressOf Me.__DataBind__control20
        Return __ctrl
    End Function

    Public Sub __DataBind__control20(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, System.Convert.ToString(If(IsDBNull(Container.DataItem("SUB_PDC_DESC")), "", StrConv(CStr(Container.DataItem("SUB_PDC_DESC")), VbStrConv.ProperCase, 0)), CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, System.Convert.ToString(FormatNumber(Container.DataItem("PDN_QTY"), 2), CultureInfo.CurrentCulture))
        target.SetDataBoundString(2, System.Convert.ToString(FormatNumber(Container.DataItem("PDN_RATE"), CInt(Global.ReagentConsumption._HonDecimal)), CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControl__control21() As HtmlInputCheckBox
        Dim __ctrl As HtmlInputCheckBox = New HtmlInputCheckBox()
        __ctrl.TemplateControl = Me
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "checkbox")
        __ctrl.ID = "chkActive"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "chkActive")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control13(ByVal __ctrl As Control)
        Dim rowStart As DataBoundLiteralControl = Me.__BuildControl__control14()
        Dim bmcSlnoHidden As HtmlInputHidden
        Dim dateToPcCells As DataBoundLiteralControl
        Dim pcCodeHidden As HtmlInputHidden
        Dim pdCell As DataBoundLiteralControl
        Dim pdCodeHidden As HtmlInputHidden
        Dim subToRateCells As DataBoundLiteralControl
        Dim activeCheckBox As HtmlInputCheckBox
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(rowStart)
        bmcSlnoHidden = Me.__BuildControl__control15()
        __parser.AddParsedSubObject(bmcSlnoHidden)
        dateToPcCells = Me.__BuildControl__control16()
        __parser.AddParsedSubObject(dateToPcCells)
        pcCodeHidden = Me.__BuildControl__control17()
        __parser.AddParsedSubObject(pcCodeHidden)
        pdCell = Me.__BuildControl__control18()
        __parser.AddParsedSubObject(pdCell)
        pdCodeHidden = Me.__BuildControl__control19()
        __parser.AddParsedSubObject(pdCodeHidden)
        subToRateCells = Me.__BuildControl__control20()
        __parser.AddParsedSubObject(subToRateCells)
        activeCheckBox = Me.__BuildControl__control21()
        __parser.AddParsedSubObject(activeCheckBox)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                            "))
    End Sub

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control22(ByVal __ctrl As Control)
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                </table>" & vbCrLf & "                            "))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlRptrReorderSettings() As Repeater
        Dim __ctrl As Repeater = New Repeater()
        RptrReorderSettings = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control11))
        __ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control13))
        __ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control22))
        __ctrl.ID = "RptrReorderSettings"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlDivDialog() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        DivDialog = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "DivDialog"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "margin-top:3px;")
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlDivConspDialog() As HtmlGenericControl
        Dim __ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        DivConspDialog = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ID = "DivConspDialog"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "margin-top:3px;")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "DatatableWidthparent")
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlbtnAutoConsp() As Button
        Dim __ctrl As Button = New Button()
        btnAutoConsp = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnAutoConsp"
        __ctrl.Text = "Auto"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        CType(__ctrl, IAttributeAccessor).SetAttribute("Style", "height: 30px; width: 100px;")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlbtnSelect() As Button
        Dim __ctrl As Button = New Button()
        btnSelect = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "btnSelect"
        __ctrl.Text = "Select Bills"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        CType(__ctrl, IAttributeAccessor).SetAttribute("Style", "height: 30px; width: 100px;")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlSaveButton() As Button
        Dim __ctrl As Button = New Button()
        SaveButton = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "SaveButton"
        __ctrl.Text = "Save[Alt+S]"
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        CType(__ctrl, IAttributeAccessor).SetAttribute("Style", "height: 30px; width: 100px;")
        __ctrl.AccessKey = "S"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlCancelButton() As HtmlInputButton
        Dim __ctrl As HtmlInputButton = New HtmlInputButton()
        CancelButton = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.Name = "CancelButton"
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        __ctrl.ID = "CancelButton"
        __ctrl.Value = "Cancel[Alt+C]"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "height: 30px; width: 100px;")
        CType(__ctrl, IAttributeAccessor).SetAttribute("accesskey", "C")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlBackButton() As HtmlInputButton
        Dim __ctrl As HtmlInputButton = New HtmlInputButton()
        BackButton = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.Name = "BackButton"
        CType(__ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        __ctrl.ID = "BackButton"
        __ctrl.Value = "Cancel[Alt+C]"
        CType(__ctrl, IAttributeAccessor).SetAttribute("style", "height: 30px; width: 100px;")
        CType(__ctrl, IAttributeAccessor).SetAttribute("accesskey", "C")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlMsgButton() As Button
        Dim __ctrl As Button = New Button()
        MsgButton = __ctrl
        __ctrl.TemplateControl = Me
        __ctrl.ApplyStyleSheetSkin(Me)
        __ctrl.ID = "MsgButton"
        __ctrl.Text = ""
        CType(__ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        CType(__ctrl, IAttributeAccessor).SetAttribute("Style", "height: 30px; width: 100px; display: none")
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControl__control10(ByVal __ctrl As Control)
        Dim periodSpan As HtmlGenericControl
        Dim dialogDiv As HtmlGenericControl
        Dim conspDialogDiv As HtmlGenericControl
        Dim autoConspBtn As Button
        Dim selectBtn As Button
        Dim saveBtn As Button
        Dim cancelBtn As HtmlInputButton
        Dim backBtn As HtmlInputButton
        Dim msgBtn As Button
        Dim fromDateInput As HtmlInputText
        Dim toDateInput As HtmlInputText
        Dim loadBtn As HtmlInputButton
        Dim headSpan As HtmlGenericControl
        Dim outletSpan As HtmlGenericControl
        Dim outletInput As HtmlInputText
        Dim outletHidden As HtmlInputHidden
        Dim reorderRepeater As Repeater
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(2338, 1389, True))
        periodSpan = Me.__BuildControlSpan3()
        __parser.AddParsedSubObject(periodSpan)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3727, 269, True))
        fromDateInput = Me.__BuildControltxtFromDate()
        __parser.AddParsedSubObject(fromDateInput)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(3996, 269, True))
        toDateInput = Me.__BuildControltxtToDate()
        __parser.AddParsedSubObject(toDateInput)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                    <td>" & vbCrLf & "                                        "))
        loadBtn = Me.__BuildControlbtnLoad()
        __parser.AddParsedSubObject(loadBtn)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4265, 635, True))
        headSpan = Me.__BuildControlspHead()
        __parser.AddParsedSubObject(headSpan)
        __parser.AddParsedSubObject(New LiteralControl("</strong>" & vbCrLf & "                                    </td>" & vbCrLf & "                                     <td>" & vbCrLf & "                                        "))
        outletSpan = Me.__BuildControlSpan4()
        __parser.AddParsedSubObject(outletSpan)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        outletInput = Me.__BuildControltxtOutlet()
        __parser.AddParsedSubObject(outletInput)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        outletHidden = Me.__BuildControlhdnOutlet()
        __parser.AddParsedSubObject(outletHidden)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </td>" & vbCrLf & "                                </tr>" & vbCrLf & "                            </table>" & vbCrLf & "                        </div>" & vbCrLf & "                        "))
        reorderRepeater = Me.__BuildControlRptrReorderSettings()
        __parser.AddParsedSubObject(reorderRepeater)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & vbCrLf & "                    <div id=""DivDialogOpen"" style=""display: none;"">" & vbCrLf & "                        "))
        dialogDiv = Me.__BuildControlDivDialog()
        __parser.AddParsedSubObject(dialogDiv)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & vbCrLf & "                    <div id=""DivDialogConspOpen"" style=""display: none;"">" & vbCrLf & "                        "))
        conspDialogDiv = Me.__BuildControlDivConspDialog()
        __parser.AddParsedSubObject(conspDialogDiv)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(4900, 366, True))
        autoConspBtn = Me.__BuildControlbtnAutoConsp()
        __parser.AddParsedSubObject(autoConspBtn)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        selectBtn = Me.__BuildControlbtnSelect()
        __parser.AddParsedSubObject(selectBtn)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        saveBtn = Me.__BuildControlSaveButton()
        __parser.AddParsedSubObject(saveBtn)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
        cancelBtn = Me.__BuildControlCancelButton()
        __parser.AddParsedSubObject(cancelBtn)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                       "))
        backBtn = Me.__BuildControlBackButton()
        __parser.AddParsedSubObject(backBtn)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                     <input name=""CloseButton"" type=""button"" class=""NewButton"" id=""CloseButton"" value="" Close[Alt+O]"" style=""height: 30px; width: 100px;"" accesskey=""O"" />" & vbCrLf & "                    "))
        msgBtn = Me.__BuildControlMsgButton()
        __parser.AddParsedSubObject(msgBtn)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "            "))
    End Sub

    <DebuggerNonUserCode()> _
    Private Function __BuildControlUpdatePanel1() As UpdatePanel
        Dim __ctrl As UpdatePanel = New UpdatePanel()
        UpdatePanel1 = __ctrl
        __ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control10))
        __ctrl.ID = "UpdatePanel1"
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Function __BuildControlStoreRequisition() As HtmlForm
        Dim __ctrl As HtmlForm = New HtmlForm()
        StoreRequisition = __ctrl
        __ctrl.ID = "StoreRequisition"
        Dim scriptManagerCtl As ScriptManager
        Dim progressCtl As UpdateProgress
        Dim panelCtl As UpdatePanel
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        scriptManagerCtl = Me.__BuildControlScriptManager1()
        __parser.AddParsedSubObject(scriptManagerCtl)
        __parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(5266, 378, True))
        progressCtl = Me.__BuildControlupdateProgress1()
        __parser.AddParsedSubObject(progressCtl)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
        panelCtl = Me.__BuildControlUpdatePanel1()
        __parser.AddParsedSubObject(panelCtl)
        __parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return __ctrl
    End Function

    <DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As indent_reagentconsumption_aspx)
        Me.InitializeCulture()
        Dim headCtl As HtmlHead = Me.__BuildControl__control2()
        Dim formCtl As HtmlForm
        Dim __parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        __parser.AddParsedSubObject(headCtl)
        formCtl = Me.__BuildControlStoreRequisition()
        __parser.AddParsedSubObject(formCtl)
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__Render__control1))
    End Sub

    Private Sub __Render__control1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        parameterContainer.Controls(0).RenderControl(__w)
        Me.WriteUTF8ResourceString(__w, 5644, 7842, True)
        __w.Write(MsgButton.ClientID)
        Me.WriteUTF8ResourceString(__w, 13486, 20126, True)
        parameterContainer.Controls(1).RenderControl(__w)
        __w.Write(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
    End Sub

    <DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 763686387
    End Function

    <DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
