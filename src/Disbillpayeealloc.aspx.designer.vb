Option Strict On
Option Explicit On


Partial Public Class IP_Disbillpayeealloc

    '''<summary>
    '''Head1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''divLoadMessage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divLoadMessage As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''hidPatientID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidPatientID As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidHospInsSlno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidHospInsSlno As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidBalance control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidBalance As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hiddmcslno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hiddmcslno As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hiddpcslno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hiddpcslno As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidipno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidipno As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidmaincucode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidmaincucode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidcucname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidcucname As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidtopbilltxtval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidtopbilltxtval As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidfinaldisbilltype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidfinaldisbilltype As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidDMN_RECVD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidDMN_RECVD As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidseltxtid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidseltxtid As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidselhidid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidselhidid As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidtoplblpatpayval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidtoplblpatpayval As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidlbltotleftval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidlbltotleftval As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidlbltotrightval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidlbltotrightval As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidlbltotAdvVal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidlbltotAdvVal As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidbotlblcusamtval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidbotlblcusamtval As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidbotlbladvamtval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidbotlbladvamtval As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidbotlblpatpayamtval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidbotlblpatpayamtval As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidopcpayroll control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidopcpayroll As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidopccrcode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidopccrcode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidopccrname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidopccrname As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hiddisbildelallow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hiddisbildelallow As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hfRoundFigure control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hfRoundFigure As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hfRoundCredit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hfRoundCredit As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hfDecimalCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hfDecimalCount As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnchksetlmntpopup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnchksetlmntpopup As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnloadAdvancedefault control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnloadAdvancedefault As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnSALESTAXCH control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnSALESTAXCH As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnSALESTAXCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnSALESTAXCR As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidCESSCR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidCESSCR As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidCESSCH control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidCESSCH As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdntotlblAmnval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdntotlblAmnval As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnbotlblbilamtval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdnbotlblbilamtval As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidReason control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidReason As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hidClaimStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hidClaimStatus As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''DivRecpConfm control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DivRecpConfm As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''BtnsevrSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnsevrSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''BtntxtclickServr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtntxtclickServr As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''BtndeleteServr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtndeleteServr As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''toplblalloc control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblalloc As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplblallocval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblallocval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplbldate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplbldate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplbldateval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplbldateval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplblbilldate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblbilldate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toptxtbilldateval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toptxtbilldateval As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''toplblbillamnt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblbillamnt As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplblbillamntval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblbillamntval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplblbill control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblbill As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toptxtbillval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toptxtbillval As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''toplblpatient control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblpatient As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplblpatientval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblpatientval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplblname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblname As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplblnameval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblnameval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplblpatpay control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblpatpay As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''toplblpatpayval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents toplblpatpayval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rptList1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptList1 As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''rptList2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rptList2 As Global.System.Web.UI.WebControls.Repeater

    '''<summary>
    '''chkstaffcredit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkstaffcredit As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''txtstaffcredit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtstaffcredit As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtremarks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtremarks As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''claimno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents claimno As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''lbltotleft control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbltotleft As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbltotleftval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbltotleftval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblCreditLimit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCreditLimit As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblCreditLimitVal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCreditLimitVal As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbltotright control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbltotright As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbltotrightval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbltotrightval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbltotAdv control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbltotAdv As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbltotAdvVal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbltotAdvVal As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''botlblbillamt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents botlblbillamt As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''botlblbillamtval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents botlblbillamtval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''botlblcusamt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents botlblcusamt As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''botlblcusamtval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents botlblcusamtval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''botlbladvamt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents botlbladvamt As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''botlbladvamtval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents botlbladvamtval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''botlblpatpayamt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents botlblpatpayamt As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''botlblpatpayamtval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents botlblpatpayamtval As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''BtnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnClearData control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnClearData As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnSearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnSearch As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''lblstaffcom control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblstaffcom As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''txtstaffcode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtstaffcode As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtage As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtstaffname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtstaffname As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtstaffdoj control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtstaffdoj As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtstaffdsgnatn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtstaffdsgnatn As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtstaffdprtmnt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtstaffdprtmnt As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txtempcode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtempcode As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtemployeename control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtemployeename As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btsearch control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btsearch As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''btnclear control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnclear As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''UpdatePanel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''lblCanctext control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lblCanctext As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtCancelRemarks control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCancelRemarks As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Hidden1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Hidden1 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''BedShifting control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BedShifting As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
