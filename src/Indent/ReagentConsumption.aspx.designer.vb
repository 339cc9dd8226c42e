Partial Public Class ReagentConsumption

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''updateProgress1 control.
    '''</summary>
    Protected WithEvents updateProgress1 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''Span3 control.
    '''</summary>
    Protected WithEvents Span3 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txtFromDate control.
    '''</summary>
    Protected WithEvents txtFromDate As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtToDate control.
    '''</summary>
    Protected WithEvents txtToDate As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''btnLoad control.
    '''</summary>
    Protected WithEvents btnLoad As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''spHead control.
    '''</summary>
    Protected WithEvents spHead As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Span4 control.
    '''</summary>
    Protected WithEvents Span4 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txtOutlet control.
    '''</summary>
    Protected WithEvents txtOutlet As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''hdnOutlet control.
    '''</summary>
    Protected WithEvents hdnOutlet As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''RptrReorderSettings control.
    '''</summary>
    Protected WithEvents RptrReorderSettings As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''DivDialog control.
    '''</summary>
    Protected WithEvents DivDialog As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''DivConspDialog control.
    '''</summary>
    Protected WithEvents DivConspDialog As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnAutoConsp control.
    '''</summary>
    Protected WithEvents btnAutoConsp As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSelect control.
    '''</summary>
    Protected WithEvents btnSelect As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''SaveButton control.
    '''</summary>
    Protected WithEvents SaveButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CancelButton control.
    '''</summary>
    Protected WithEvents CancelButton As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BackButton control.
    '''</summary>
    Protected WithEvents BackButton As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''MsgButton control.
    '''</summary>
    Protected WithEvents MsgButton As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''UpdatePanel1 control.
    '''</summary>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''StoreRequisition control.
    '''</summary>
    Protected WithEvents StoreRequisition As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
