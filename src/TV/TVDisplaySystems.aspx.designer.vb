Partial Public Class DisplaySystem_TVDisplaySystem

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''divLoadMessage control.
    '''</summary>
    Protected WithEvents divLoadMessage As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''RptView control.
    '''</summary>
    Protected WithEvents RptView As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''DivNoContent control.
    '''</summary>
    Protected WithEvents DivNoContent As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''DivViewRooms control.
    '''</summary>
    Protected WithEvents DivViewRooms As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divBackground control.
    '''</summary>
    Protected WithEvents divBackground As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnCloseRemarks control.
    '''</summary>
    Protected WithEvents btnCloseRemarks As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''txtCode control.
    '''</summary>
    Protected WithEvents txtCode As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''chkIPActive control.
    '''</summary>
    Protected WithEvents chkIPActive As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''txtIPAddress control.
    '''</summary>
    Protected WithEvents txtIPAddress As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtName control.
    '''</summary>
    Protected WithEvents txtName As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''txttitle control.
    '''</summary>
    Protected WithEvents txttitle As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''ddlClinic control.
    '''</summary>
    Protected WithEvents ddlClinic As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddltype control.
    '''</summary>
    Protected WithEvents ddltype As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''txtdrduration control.
    '''</summary>
    Protected WithEvents txtdrduration As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtmsgduration control.
    '''</summary>
    Protected WithEvents txtmsgduration As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''chkspeech control.
    '''</summary>
    Protected WithEvents chkspeech As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''txttokens control.
    '''</summary>
    Protected WithEvents txttokens As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''chkActive control.
    '''</summary>
    Protected WithEvents chkActive As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chkShowVideo control.
    '''</summary>
    Protected WithEvents chkShowVideo As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chkShowHead control.
    '''</summary>
    Protected WithEvents chkShowHead As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chkID control.
    '''</summary>
    Protected WithEvents chkID As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chkname control.
    '''</summary>
    Protected WithEvents chkname As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chkgender control.
    '''</summary>
    Protected WithEvents chkgender As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chkPhoto control.
    '''</summary>
    Protected WithEvents chkPhoto As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chkBillno control.
    '''</summary>
    Protected WithEvents chkBillno As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chkRoom control.
    '''</summary>
    Protected WithEvents chkRoom As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chknews control.
    '''</summary>
    Protected WithEvents chknews As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chkTokenView control.
    '''</summary>
    Protected WithEvents chkTokenView As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''chkDoctorView control.
    '''</summary>
    Protected WithEvents chkDoctorView As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''ddlselposition control.
    '''</summary>
    Protected WithEvents ddlselposition As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''txtVideoWidth control.
    '''</summary>
    Protected WithEvents txtVideoWidth As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtVideoHeight control.
    '''</summary>
    Protected WithEvents txtVideoHeight As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtfontprptn control.
    '''</summary>
    Protected WithEvents txtfontprptn As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''btnClose control.
    '''</summary>
    Protected WithEvents btnClose As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btSave control.
    '''</summary>
    Protected WithEvents btSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btntempsave control.
    '''</summary>
    Protected WithEvents btntempsave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''IMGgenerateUnitUrl control.
    '''</summary>
    Protected WithEvents IMGgenerateUnitUrl As Global.System.Web.UI.HtmlControls.HtmlInputImage

    '''<summary>
    '''txtUnitUrl control.
    '''</summary>
    Protected WithEvents txtUnitUrl As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''divDisplayUnitEntry control.
    '''</summary>
    Protected WithEvents divDisplayUnitEntry As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnCloseManage control.
    '''</summary>
    Protected WithEvents btnCloseManage As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''lblDisplaySystem control.
    '''</summary>
    Protected WithEvents lblDisplaySystem As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblDisplayCode control.
    '''</summary>
    Protected WithEvents lblDisplayCode As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblIPAddress control.
    '''</summary>
    Protected WithEvents lblIPAddress As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rptManageDisplay control.
    '''</summary>
    Protected WithEvents rptManageDisplay As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''divNoContentManage control.
    '''</summary>
    Protected WithEvents divNoContentManage As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnManageClose control.
    '''</summary>
    Protected WithEvents btnManageClose As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnAddRooms control.
    '''</summary>
    Protected WithEvents btnAddRooms As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''divFooterTools control.
    '''</summary>
    Protected WithEvents divFooterTools As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divManage control.
    '''</summary>
    Protected WithEvents divManage As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnRoomClose control.
    '''</summary>
    Protected WithEvents btnRoomClose As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ddlRooms control.
    '''</summary>
    Protected WithEvents ddlRooms As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''btnSaveRoom control.
    '''</summary>
    Protected WithEvents btnSaveRoom As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''divManageEntry control.
    '''</summary>
    Protected WithEvents divManageEntry As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''hdnSelRoom control.
    '''</summary>
    Protected WithEvents hdnSelRoom As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnmode control.
    '''</summary>
    Protected WithEvents hdnmode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnSlno control.
    '''</summary>
    Protected WithEvents hdnSlno As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnHoCode control.
    '''</summary>
    Protected WithEvents hdnHoCode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidtype control.
    '''</summary>
    Protected WithEvents hidtype As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnipadd control.
    '''</summary>
    Protected WithEvents hdnipadd As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''btndelete control.
    '''</summary>
    Protected WithEvents btndelete As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''lblDisplayCount control.
    '''</summary>
    Protected WithEvents lblDisplayCount As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnAddDisplayUnit control.
    '''</summary>
    Protected WithEvents btnAddDisplayUnit As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''divDisplayUnit control.
    '''</summary>
    Protected WithEvents divDisplayUnit As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''IMGgenerateUrl control.
    '''</summary>
    Protected WithEvents IMGgenerateUrl As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''txtUrl control.
    '''</summary>
    Protected WithEvents txtUrl As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''divFooter control.
    '''</summary>
    Protected WithEvents divFooter As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''UpdatePanel1 control.
    '''</summary>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
