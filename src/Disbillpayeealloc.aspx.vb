Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core
Imports System.Collections.Generic
Imports System.Web.Services
Imports System.Web.HttpContext
Imports System.Reflection
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports Cylaza.Mediware.CAS.SqlDataLayer
Imports System.Configuration
Imports System.Web.UI.ScriptManager

Partial Class IP_Disbillpayeealloc
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared business-layer object behind most of this page's work: allocation and DPCSLNO
    ''' numbers, bill lookups, staff and customer searches, lock checks, and the save and delete
    ''' calls.
    ''' </summary>
    Dim _bedshiftlistbll As New BedShiftListBLL
    ''' <summary>
    ''' Customer rows bound to rptList1. The getsinglebill loaders build one row with the columns
    ''' slno, customer, cucode, amount and HIC_SLNO. getsinglebillSearchLoadmode replaces the table
    ''' with the saved allocation rows. A new page instance is created for each request, so these
    ''' tables start empty on every postback.
    ''' </summary>
    Dim custDT As New DataTable
    Dim custDTsearch As New DataTable
    Dim advDT As New DataTable
    ''' <summary>
    ''' Empty tables with no columns. Binding them gives a repeater with no item rows but still
    ''' renders its template controls, including rptList1's footer, where a new customer and amount
    ''' are typed in.
    ''' </summary>
    Dim custDTdummy As New DataTable
    Dim advDTdummy As New DataTable
    ''' <summary>
    ''' Single-row bill result set by whichever getsinglebill variant ran last. Only row 0 is ever
    ''' read.
    ''' </summary>
    Dim disbillsingle As DataTable
    Dim opparamDT As DataTable
    Dim IPparamDT As DataTable
    Dim disbillsinglesearch As New DataTable
    Private _genFun As New GenFunction
    Private _appSetting As New AppSettings
    ''' <summary>
    ''' Working dates. pdate is the bill's prepared date. Curdate is the bill date shown in the
    ''' header. dpddate is the header date plus the current time of day, used on save and delete.
    ''' dmddate is parsed on save. ppdate is the date typed for a bill-number search.
    ''' </summary>
    Dim pdate As DateTime
    Dim Curdate As DateTime
    Dim dpddate As DateTime
    Dim dmddate As DateTime
    Dim ppdate As DateTime
    ''' <summary>
    ''' Holds the summed bill amount before it is formatted for the bottom label.
    ''' </summary>
    Dim botlblbilamtval As String = ""
    ''' <summary>
    ''' Prepares the page only on the first GET, branching on the "from" query value. "pending"
    ''' starts an allocation for the bill given by dmcslno. "search" and "pendingsearch" show an
    ''' existing allocation read-only. Anything else gives an empty form where a bill number is
    ''' typed. Setopparam runs on every request, before any button or repeater event handler.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim genFun As New GenFunction
            genFun.CheckSession()
            If Not IsPostBack Then
                ' Ten-zero placeholder patient number; clearfields writes the same value back.
                hidPatientID.Value = "0000000000"
                Dim hospitaldto As New HospitalDto
                Dim hospitalBLL As New HospitalBLL
                Dim hospitalCriteria As New Criteria
                ' Uses the first hospital row. Its decimal count drives every FormatNumber call on
                ' the bill amounts.
                hospitaldto = hospitalBLL.Retrieve(hospitalCriteria)(0)
                hfDecimalCount.Value = hospitaldto.HospitalDecimal
                If Request("from") = "pending" Then

                    ' Generates a fresh allocation number for display. Save asks GetAllocbillno
                    ' again for each row it writes, so the number persisted comes from that later
                    ' call, not from this label.
                    toplblallocval.InnerHtml = _bedshiftlistbll.GetAllocbillno(Session("HoCode").ToString())
                    If toplblallocval.InnerHtml = "" Then
                        _genFun.RunScript(Me, "ShowError('Warning','Error in generating bill number');", False)
                        ' clearfields ends by pointing the parent frame back at this page, so a
                        ' numbering failure restarts the form in blank-entry mode.
                        clearfields()
                    End If
                    ' DPCSLNO is requested for the current calendar year and hospital code, and is
                    ' carried in a hidden field until save.
                    hiddpcslno.Value = _bedshiftlistbll.GetDPCSLNO(DateTime.Now.Year.ToString(), Session("HoCode").ToString())
                    If hiddpcslno.Value = "" Then
                        _genFun.RunScript(Me, "ShowError('Warning','Error in generating DPCSLNO');", False)
                        clearfields()
                    End If
                    ' Request("dmcslno").ToString() throws when the query value is absent. The
                    ' outer catch only logs it, so the user sees a page with no bill loaded.
                    hiddmcslno.Value = Request("dmcslno").ToString()
                    ' Must run before getCreditAmount, because getsinglebill is what fills hidipno
                    ' from the bill row.
                    getsinglebill(hiddmcslno.Value)
                    toptxtbillval.Disabled = True
                    toptxtbilldateval.Disabled = True
                    ' An empty mode means the available credit limit is also written to the labels
                    ' and to hidBalance.
                    getCreditAmount(hidipno.Value)
                    _genFun.RunScript(Me, "$('#BtnCancel').hide();", True)
                ElseIf Request("from") = "search" Or Request("from") = "pendingsearch" Then
                    ' Read-only view of a saved allocation. The client script disables the
                    ' editable inputs and hides server buttons and the staff-credit checkbox.
                    getsinglebillSearchLoadmode(Request("dpno").ToString(), Request("dmcslno").ToString())
                    _genFun.RunScript(Me, "$('.todisable').attr('disabled','disabled'); $('.todisableserver').css('display','none'); $('#chkstaffcredit').css('display','none'); ", True)
                    ' Mode "E" computes the limit but leaves the labels as they are. They are
                    ' cleared only when the IP number has no customer code.
                    getCreditAmount(hidipno.Value, "E")

                Else
                    ' Blank entry mode. Typing a bill number and date later posts back through
                    ' BtntxtclickServr_Click, which loads the bill.
                    toptxtbillval.Focus()
                    toplbldateval.InnerHtml = genFun.GetDateString(DateTime.Today, "dd/MM/yyyy")
                    toptxtbilldateval.Value = genFun.GetDateString(DateTime.Today, "dd/MM/yyyy")
                    toplblallocval.InnerHtml = _bedshiftlistbll.GetAllocbillno(Session("HoCode").ToString())
                    If toplblallocval.InnerHtml = "" Then
                        _genFun.RunScript(Me, "ShowError('Warning','Error in generating bill number');", False)
                        clearfields()
                    End If
                    hiddpcslno.Value = _bedshiftlistbll.GetDPCSLNO(DateTime.Now.Year.ToString(), Session("HoCode").ToString())
                    If hiddpcslno.Value = "" Then
                        _genFun.RunScript(Me, "ShowError('Warning','Error in generating DPCSLNO');", False)
                        clearfields()
                    End If
                    ' Empty bindings so both repeaters, and the customer footer row, render before
                    ' any bill is chosen.
                    rptList1.DataSource = custDTdummy
                    rptList1.DataBind()
                    rptList2.DataSource = advDTdummy
                    rptList2.DataBind()
                End If
                ' getIPParam must precede selAdvance, because selAdvance reads the default-advance
                ' flag that getIPParam stores.
                getIPParam()
                selAdvance()

                delbillRights()
                ' In blank-entry mode hiddmcslno is still empty, so the lock check is skipped. It
                ' runs only after a bill has been loaded.
                CheckingBlockedBill(hiddmcslno.Value)
                _genFun.RunScript(Me, "setPageNation();", True)
            End If
            ' Runs on postbacks too. This refreshes the staff-credit customer code and the
            ' rounding digits before rptList1_ItemCommand and the button handlers read them, since
            ' Page_Load precedes control events.
            Setopparam()

        Catch ex As Exception
            ' Failures are written to a text log only; no message reaches the user from this
            ' handler.
            _appSetting.SaveTextToFile("Disbillpayeealloc.aspx.vb; Method Name : " + MethodBase.GetCurrentMethod().Name + _
                                       ", Exception Name: " + ex.Message + " Exception Source : " + ex.Source, Nothing, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads a pending bill by its DMC serial and fills the header, the total amounts, the hidden
    ''' tax and cess fields, one customer row for the bill's own customer, and the patient's
    ''' advances. When the serial matches no bill, only a warning is shown and the existing fields
    ''' stay as they are.
    ''' </summary>
    Private Sub getsinglebill(ByVal dmcslno As String)
        Try
            disbillsingle = _bedshiftlistbll.GetDisbillPendingsingle(dmcslno)
            If disbillsingle.Rows.Count > 0 Then
                ' DMD_PREPAREDDT is parsed with the fixed pattern into pdate. It becomes both the
                ' bill-date text box and hidtopbilltxtval.
                _genFun.ConvertToDate(disbillsingle.Rows(0)("DMD_PREPAREDDT").ToString(), pdate, "dd/MM/yyyy hh:mm:ss tt")
                ' A DBNull DMD_DATE also yields "" from ToString, so a missing date falls back to
                ' the current moment.
                If disbillsingle.Rows(0)("DMD_DATE").ToString() = "" Then
                    Curdate = DateTime.Now
                Else
                    _genFun.ConvertToDate(disbillsingle.Rows(0)("DMD_DATE").ToString(), Curdate, "dd/MM/yyyy hh:mm:ss tt")
                End If

                toptxtbilldateval.Value = _genFun.GetDateString(pdate, "dd/MM/yyyy")
                hidtopbilltxtval.Value = pdate
                toptxtbillval.Value = disbillsingle.Rows(0)("DM_NO").ToString()
                toplblpatientval.InnerHtml = disbillsingle.Rows(0)("PT_NO").ToString()
                hidPatientID.Value = disbillsingle.Rows(0)("PT_NO").ToString()
                toplblnameval.InnerHtml = disbillsingle.Rows(0)("ptname").ToString()
                Dim clsBill As OPBillBLL
                ' The bill total is the sum of five amount columns. Example: DMN_NETAMT 1000,
                ' DMN_SALESTAXCH 50, DMN_SALESTAXCR 0, DMN_CESSCH 5, DMN_CESSCR 0 give 1055. With
                ' two decimals FormatNumber gives "1,055.00", and removing commas leaves
                ' "1055.00".
                Dim cals As Object = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")
                toplblbillamntval.InnerHtml = FormatNumber(cals, hfDecimalCount.Value).Replace(",", "")
                ' hdntotlblAmnval is the upper bound that both the add-row check and save compare
                ' the summed customer credit against.
                hdntotlblAmnval.Value = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")


                botlblbilamtval = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")

                botlblbillamtval.InnerHtml = FormatNumber(botlblbilamtval, hfDecimalCount.Value).Replace(",", "")
                hdnbotlblbilamtval.Value = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")

                ' Tax and cess values travel in hidden fields so save can send them back through
                ' Val. An empty field becomes 0.
                hdnSALESTAXCH.Value = disbillsingle.Rows(0)("DMN_SALESTAXCH").ToString()
                hdnSALESTAXCR.Value = disbillsingle.Rows(0)("DMN_SALESTAXCR").ToString()
                hidCESSCH.Value = disbillsingle.Rows(0)("DMN_CESSCH").ToString()
                hidCESSCR.Value = disbillsingle.Rows(0)("DMN_CESSCR").ToString()
                toplbldateval.InnerHtml = _genFun.GetDateString(Curdate, "dd/MM/yyyy")
                hidipno.Value = disbillsingle.Rows(0)("IP_NO").ToString()
                hidmaincucode.Value = disbillsingle.Rows(0)("cucode").ToString()
                hidcucname.Value = disbillsingle.Rows(0)("cucname").ToString()
                hiddmcslno.Value = dmcslno
                ' DBNull values become empty strings so the hidden inputs never receive a DBNull.
                hidHospInsSlno.Value = If(IsDBNull(disbillsingle.Rows(0)("HIC_SLNO")), "", disbillsingle.Rows(0)("HIC_SLNO"))
                claimno.Value = If(IsDBNull(disbillsingle.Rows(0)("IPC_INSCLAIM")), "", disbillsingle.Rows(0)("IPC_INSCLAIM"))
                ' With no customer on the bill, rptList1 starts with no rows, and the user adds
                ' payees through its footer.
                If hidmaincucode.Value = "" Then
                    rptList1.DataSource = custDTdummy
                    rptList1.DataBind()
                Else
                    ' Same five columns that rptList1_ItemCommand builds, so the repeater template
                    ' binds identically whichever path produced the data.
                    custDT.Columns.Add("slno")
                    custDT.Columns.Add("customer")
                    custDT.Columns.Add("cucode")
                    custDT.Columns.Add("amount")
                    custDT.Columns.Add("HIC_SLNO")
                    Dim drre As DataRow
                    drre = custDT.NewRow()
                    drre("slno") = "1"
                    drre("customer") = hidcucname.Value
                    drre("cucode") = hidmaincucode.Value
                    ' The condition is to bind ip credit amount. becoz hdntotlblAmnval.Value have net amount + sale tax + cess. Thats wrong
                    drre("amount") = IIf(Val(disbillsingle.Rows(0)("DMN_FINALCREDIT")) = 0, hdntotlblAmnval.Value, disbillsingle.Rows(0)("DMN_FINALCREDIT"))
                    drre("HIC_SLNO") = hidHospInsSlno.Value
                    custDT.Rows.Add(drre)

                    rptList1.DataSource = custDT
                    rptList1.DataBind()
                End If
                clsBill = New OPBillBLL
                ' Advances are requested for this patient, hospital and IP number. An empty result
                ' binds the empty table so the repeater still renders.
                advDT = clsBill.GetAdvance(toplblpatientval.InnerText, Session("HoCode").ToString(), "IP", "", DateTime.MinValue, hidipno.Value, False, Nothing)
                If advDT.Rows.Count > 0 Then
                    rptList2.DataSource = advDT
                    rptList2.DataBind()
                Else
                    rptList2.DataSource = advDTdummy
                    rptList2.DataBind()
                End If

            Else
                _genFun.RunScript(Me, "ShowError('Warning','No Bill Found');", False)
            End If
        Catch ex As Exception
            _appSetting.SaveTextToFile("Disbillpayeealloc.aspx.vb; Method Name : " + MethodBase.GetCurrentMethod().Name + _
                                       ", Exception Name: " + ex.Message + " Exception Source : " + ex.Source, Nothing, "", "")
            _genFun.RunScript(Me, "ShowError('Warning','Something went wrong');", False)
        End Try
    End Sub

    ''' <summary>
    ''' Same loading as getsinglebill, but the bill is found by bill number and prepared date typed
    ''' by the user. Here the DMC serial is taken from the returned row, and DMD_DATE is cast
    ''' directly instead of parsed from text.
    ''' </summary>
    Private Sub getsinglebillSearchmode(ByVal dmno As String, ByVal prepdate As DateTime)
        Try
            disbillsingle = _bedshiftlistbll.GetDisbillPendingsinglesearchmode(dmno, prepdate)
            If disbillsingle.Rows.Count > 0 Then
                _genFun.ConvertToDate(disbillsingle.Rows(0)("DMD_PREPAREDDT").ToString(), pdate, "dd/MM/yyyy hh:mm:ss tt")
                ' DBNull.ToString returns "", so a null date takes the first branch. The ElseIf
                ' therefore only sees non-null values.
                If disbillsingle.Rows(0)("DMD_DATE").ToString() = "" Then
                    Curdate = DateTime.Now
                ElseIf Not IsDBNull(disbillsingle.Rows(0)("DMD_DATE")) Then
                    Curdate = disbillsingle.Rows(0)("DMD_DATE")
                End If

                toptxtbilldateval.Value = _genFun.GetDateString(pdate, "dd/MM/yyyy")
                hidtopbilltxtval.Value = pdate
                toptxtbillval.Value = disbillsingle.Rows(0)("DM_NO").ToString()
                toplblpatientval.InnerHtml = disbillsingle.Rows(0)("PT_NO").ToString()
                hidPatientID.Value = disbillsingle.Rows(0)("PT_NO").ToString()
                toplblnameval.InnerHtml = disbillsingle.Rows(0)("ptname").ToString()
                Dim clsBill As OPBillBLL
                Dim cals As Object = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")
                toplblbillamntval.InnerHtml = FormatNumber(cals, hfDecimalCount.Value).Replace(",", "")
                hdntotlblAmnval.Value = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")


                botlblbilamtval = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")

                botlblbillamtval.InnerHtml = FormatNumber(botlblbilamtval, hfDecimalCount.Value).Replace(",", "")
                hdnbotlblbilamtval.Value = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")

                hdnSALESTAXCH.Value = disbillsingle.Rows(0)("DMN_SALESTAXCH").ToString()
                hdnSALESTAXCR.Value = disbillsingle.Rows(0)("DMN_SALESTAXCR").ToString()
                hidCESSCH.Value = disbillsingle.Rows(0)("DMN_CESSCH").ToString()
                hidCESSCR.Value = disbillsingle.Rows(0)("DMN_CESSCR").ToString()
                toplbldateval.InnerHtml = _genFun.GetDateString(Curdate, "dd/MM/yyyy")
                hidipno.Value = disbillsingle.Rows(0)("IP_NO").ToString()
                hidmaincucode.Value = disbillsingle.Rows(0)("cucode").ToString()
                hidcucname.Value = disbillsingle.Rows(0)("cucname").ToString()
                ' Filling hiddmcslno here is what lets the following CheckingBlockedBill, save and
                ' delete act on the bill that was found.
                hiddmcslno.Value = disbillsingle.Rows(0)("DMC_SLNO").ToString()
                hidHospInsSlno.Value = If(IsDBNull(disbillsingle.Rows(0)("HIC_SLNO")), "", disbillsingle.Rows(0)("HIC_SLNO"))
                If hidmaincucode.Value = "" Then
                    rptList1.DataSource = custDTdummy
                    rptList1.DataBind()
                Else

                    custDT.Columns.Add("slno")
                    custDT.Columns.Add("customer")
                    custDT.Columns.Add("cucode")
                    custDT.Columns.Add("amount")
                    custDT.Columns.Add("HIC_SLNO")
                    Dim drre As DataRow
                    drre = custDT.NewRow()
                    drre("slno") = "1"
                    drre("customer") = hidcucname.Value
                    drre("cucode") = hidmaincucode.Value
                    drre("amount") = IIf(Val(disbillsingle.Rows(0)("DMN_FINALCREDIT")) = 0, hdntotlblAmnval.Value, disbillsingle.Rows(0)("DMN_FINALCREDIT"))
                    drre("HIC_SLNO") = hidHospInsSlno.Value
                    custDT.Rows.Add(drre)

                    rptList1.DataSource = custDT
                    rptList1.DataBind()
                End If
                ' The claim number is set after the customer table is built. In getsinglebill it
                ' is set before.
                claimno.Value = If(IsDBNull(disbillsingle.Rows(0)("IPC_INSCLAIM")), "", disbillsingle.Rows(0)("IPC_INSCLAIM"))
                clsBill = New OPBillBLL
                advDT = clsBill.GetAdvance(toplblpatientval.InnerText, Session("HoCode").ToString(), "IP", "", DateTime.MinValue, hidipno.Value, False, Nothing)
                If advDT.Rows.Count > 0 Then
                    rptList2.DataSource = advDT
                    rptList2.DataBind()
                Else
                    rptList2.DataSource = advDTdummy
                    rptList2.DataBind()
                End If

            Else
                _genFun.RunScript(Me, "ShowError('Warning','No Bill Found');", False)
            End If
        Catch ex As Exception
            _appSetting.SaveTextToFile("Disbillpayeealloc.aspx.vb; Method Name : " + MethodBase.GetCurrentMethod().Name + _
                                       ", Exception Name: " + ex.Message + " Exception Source : " + ex.Source, Nothing, "", "")
            _genFun.RunScript(Me, "ShowError('Warning','Some thing went wrong');", False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a saved allocation (dpno plus DMC serial) for viewing. It fills the header from the
    ''' bill, restores remarks, the received amount and advances, then splits the saved allocation
    ''' rows into the patient-payable amount and the customer repeater. Finally it hides Save,
    ''' checks claim submission, and decides whether Cancel is shown.
    ''' </summary>
    Private Sub getsinglebillSearchLoadmode(ByVal dpno As String, ByVal dmcslno As String)
        Try
            disbillsingle = _bedshiftlistbll.GetDisbillPendingsingle(dmcslno)
            If disbillsingle.Rows.Count > 0 Then
                _genFun.ConvertToDate(disbillsingle.Rows(0)("DMD_PREPAREDDT").ToString(), pdate, "dd/MM/yyyy hh:mm:ss tt")
                If disbillsingle.Rows(0)("DMD_DATE").ToString() = "" Then
                    Curdate = DateTime.Now
                Else
                    _genFun.ConvertToDate(disbillsingle.Rows(0)("DMD_DATE").ToString(), Curdate, "dd/MM/yyyy hh:mm:ss tt")
                End If

                toptxtbilldateval.Value = _genFun.GetDateString(pdate, "dd/MM/yyyy")
                hidtopbilltxtval.Value = pdate
                toptxtbillval.Value = disbillsingle.Rows(0)("DM_NO").ToString()
                toplblpatientval.InnerHtml = disbillsingle.Rows(0)("PT_NO").ToString()
                hidPatientID.Value = disbillsingle.Rows(0)("PT_NO").ToString()
                toplblnameval.InnerHtml = disbillsingle.Rows(0)("ptname").ToString()

                Dim cals As Object = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")
                toplblbillamntval.InnerHtml = FormatNumber(cals, hfDecimalCount.Value).Replace(",", "")
                hdntotlblAmnval.Value = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")


                botlblbilamtval = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")

                botlblbillamtval.InnerHtml = FormatNumber(botlblbilamtval, hfDecimalCount.Value).Replace(",", "")
                hdnbotlblbilamtval.Value = disbillsingle.Rows(0)("DMN_NETAMT") + disbillsingle.Rows(0)("DMN_SALESTAXCH") + disbillsingle.Rows(0)("DMN_SALESTAXCR") + disbillsingle.Rows(0)("DMN_CESSCH") + disbillsingle.Rows(0)("DMN_CESSCR")

                hdnSALESTAXCH.Value = disbillsingle.Rows(0)("DMN_SALESTAXCH").ToString()
                hdnSALESTAXCR.Value = disbillsingle.Rows(0)("DMN_SALESTAXCR").ToString()
                hidCESSCH.Value = disbillsingle.Rows(0)("DMN_CESSCH").ToString()
                hidCESSCR.Value = disbillsingle.Rows(0)("DMN_CESSCR").ToString()
                toplbldateval.InnerHtml = _genFun.GetDateString(Curdate, "dd/MM/yyyy")
                hidipno.Value = disbillsingle.Rows(0)("IP_NO").ToString()
                hidmaincucode.Value = disbillsingle.Rows(0)("cucode").ToString()
                hidcucname.Value = disbillsingle.Rows(0)("cucname").ToString()
                hiddmcslno.Value = dmcslno
                ' Kept for delete, which refuses to remove an allocation when this received amount
                ' is not zero.
                hidDMN_RECVD.Value = disbillsingle.Rows(0)("DMN_RECVD").ToString()
                txtremarks.Value = disbillsingle.Rows(0)("DMC_ALLOCREMARKS").ToString()

                Dim clsBill As OPBillBLL
                clsBill = New OPBillBLL
                ' Unlike the other loaders, this passes the bill serial and Nothing as the date,
                ' so the advance query is narrowed by this bill.
                advDT = clsBill.GetAdvance(toplblpatientval.InnerText, Session("HoCode").ToString(), "IP", hiddmcslno.Value, Nothing, hidipno.Value, False, Nothing)
                hidHospInsSlno.Value = If(IsDBNull(disbillsingle.Rows(0)("HIC_SLNO")), "", disbillsingle.Rows(0)("HIC_SLNO"))
                claimno.Value = If(IsDBNull(disbillsingle.Rows(0)("IPC_INSCLAIM")), "", disbillsingle.Rows(0)("IPC_INSCLAIM"))
                If advDT.Rows.Count > 0 Then

                    rptList2.DataSource = advDT
                    rptList2.DataBind()
                Else

                    rptList2.DataSource = advDTdummy
                    rptList2.DataBind()
                End If

                ' Saved allocation rows follow what save writes. "C" rows carry the patient
                ' payable; every other row is a customer credit line.
                custDT = _bedshiftlistbll.GetDisbillPendingsinglesearchLoadmode(dpno, dmcslno)
                If (Not IsNothing(custDT) AndAlso custDT.Rows.Count > 0) Then
                    ' Replaces the generated number with the saved allocation number. Delete later
                    ' sends this label's value as DP_NO.
                    toplblallocval.InnerHtml = custDT.Rows(0)("DP_NO").ToString()
                    toplblpatpayval.InnerHtml = custDT.Rows(0)("DPN_PTPAYABLE").ToString()
                    custDTsearch.Columns.Add("slno")
                    custDTsearch.Columns.Add("customer")
                    custDTsearch.Columns.Add("cucode")
                    custDTsearch.Columns.Add("amount")
                    custDTsearch.Columns.Add("HIC_SLNO")
                    For count = 0 To custDT.Rows.Count - 1
                        If custDT.Rows(count)("DMC_CACR").ToString() = "C" Then
                            toplblpatpayval.InnerHtml = custDT.Rows(count)("DPN_PTPAYABLE").ToString()
                        Else
                            Dim drre As DataRow
                            drre = custDTsearch.NewRow()
                            drre("slno") = custDT.Rows(count)("slno").ToString()
                            drre("customer") = custDT.Rows(count)("customer").ToString()
                            drre("cucode") = custDT.Rows(count)("cucode").ToString()
                            drre("amount") = custDT.Rows(count)("amount").ToString()
                            ' Only the bill's own customer keeps the hospital-insurance serial.
                            ' Other customers get an empty one.
                            If drre("cucode") = hidmaincucode.Value Then
                                drre("HIC_SLNO") = hidHospInsSlno.Value
                            Else
                                drre("HIC_SLNO") = ""
                            End If
                            ' Every non-"C" row overwrites the claim number, so the last customer
                            ' row's DMC_INSCLAIM is what remains.
                            claimno.Value = custDT.Rows(count)("DMC_INSCLAIM").ToString()
                            custDTsearch.Rows.Add(drre)
                        End If
                        ' A staff-credit row restores the checkbox and employee details. Rows(0)
                        ' of the staff lookup is read directly, so an empty lookup throws and ends
                        ' in the generic warning.
                        If custDT.Rows(count)("DPC_STAFFCREDIT").ToString() = "Y" Then

                            chkstaffcredit.Checked = True
                            txtstaffcredit.Value = custDT.Rows(count)("DPC_EMPCODE").ToString()

                            Dim dt As DataTable

                            dt = _bedshiftlistbll.GetStaffdet(custDT.Rows(count)("DPC_EMPCODE").ToString())
                            txtstaffcode.Value = custDT.Rows(count)("DPC_EMPCODE").ToString()
                            txtstaffname.Value = dt.Rows(0)("EMC_NAME").ToString()
                            txtstaffdsgnatn.Value = dt.Rows(0)("DSC_DESC").ToString()
                            txtstaffdprtmnt.Value = dt.Rows(0)("DPC_DESC").ToString()
                            txtage.Value = dt.Rows(0)("YEARS").ToString()
                            lblstaffcom.InnerHtml = dt.Rows(0)("COC_NAME").ToString()
                            txtstaffdoj.Value = dt.Rows(0)("EMD_DOJ").ToString()

                        End If

                    Next
                    rptList1.DataSource = custDTsearch
                    rptList1.DataBind()
                Else
                    rptList1.DataSource = custDTdummy
                    rptList1.DataBind()
                End If
                ' A saved allocation is view-only here, so the server save button is removed from
                ' the page.
                BtnSave.Visible = False

                Dim Clsdisbill As IpDischargeBillBLL
                Dim status As String

                Clsdisbill = New IpDischargeBillBLL
                ' Any status other than "N" shows the warning and raises hidClaimStatus for the
                ' client side.
                status = Clsdisbill.GetSubmissionStatus(dmcslno)
                If status <> "N" Then
                    _genFun.RunScript(Me, "ShowError('Warning','Cannot delete this bill.Claim submission had started');", False)
                    hidClaimStatus.Value = "Y"
                End If
                ' The cancel (delete) button is shown only when the user's menu rights contain the
                ' delete permission.
                delbillRights()
                If hiddisbildelallow.Value = "yes" Then
                    _genFun.RunScript(Me, "$('#BtnCancel').show();", True)
                Else
                    _genFun.RunScript(Me, "$('#BtnCancel').hide();", True)
                End If
            Else
                _genFun.RunScript(Me, "ShowError('Warning','No Bill Found');", False)
            End If
        Catch ex As Exception
            _appSetting.SaveTextToFile("Disbillpayeealloc.aspx.vb; Method Name : " + MethodBase.GetCurrentMethod().Name + _
                                       ", Exception Name: " + ex.Message + " Exception Source : " + ex.Source, Nothing, "", "")
            _genFun.RunScript(Me, "ShowError('Warning','Some thing went wrong');", False)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the header, totals and both repeaters to placeholders. It then reloads this page
    ''' inside the parent frame with Module=IP, so in practice the form restarts in blank-entry
    ''' mode.
    ''' </summary>
    Private Sub clearfields()
        toptxtbillval.Value = "000000"
        toplblpatientval.InnerHtml = "0000000000"
        hidPatientID.Value = "0000000000"
        toplblnameval.InnerHtml = "Patient Name"
        toplblbillamntval.InnerHtml = "0.00"
        toplbldateval.InnerHtml = _genFun.GetDateString(DateTime.Today, "dd/MM/yyyy")
        toptxtbilldateval.Value = _genFun.GetDateString(DateTime.Today, "dd/MM/yyyy")
        hidtoplblpatpayval.Value = 0
        hidlbltotleftval.Value = "0.00"
        lbltotleftval.InnerText = "0.000"
        hidlbltotrightval.Value = "0.00"
        hidlbltotAdvVal.Value = "0.00"
        hidbotlblcusamtval.Value = "0.00"
        hidbotlbladvamtval.Value = "0.00"
        hidbotlblpatpayamtval.Value = "0.00"
        rptList1.DataSource = custDTdummy
        rptList1.DataBind()
        rptList2.DataSource = advDTdummy
        rptList2.DataBind()
        toplblpatpayval.InnerHtml = "0.00"
        hiddmcslno.Value = ""
        _genFun.RunScript(Me, " window.parent.$('#CallingPageDiv').attr('src', '../IP/Disbillpayeealloc.aspx?Module=IP');", True)

        toptxtbillval.Focus()
    End Sub

    ''' <summary>
    ''' Rebuilds the customer list from the posted repeater inputs, because the bound table does not
    ''' survive the postback. AddRow copies existing rows, validates the footer entry and the credit
    ''' ceiling, then rebinds. DeleteRow drops the row whose serial matches the command argument and
    ''' renumbers the rest. Afterwards the staff-credit checkbox is kept consistent with the list.
    ''' </summary>
    Protected Sub rptList1_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles rptList1.ItemCommand
        Try
            Dim ptcusdummy As New DataTable
            Dim drrre As DataRow
            Dim slno As Integer = 1
            Dim innerLoop As Integer
            Dim totalcredit As Decimal = 0.0
            Dim count As Integer
            Dim genFun As New GenFunction
            ptcusdummy.Columns.Add("slno")
            ptcusdummy.Columns.Add("customer")
            ptcusdummy.Columns.Add("cucode")
            ptcusdummy.Columns.Add("amount")
            ptcusdummy.Columns.Add("HIC_SLNO")

            Select Case e.CommandName
                ' The duplicate test runs inside the copy loop. Exit Select leaves without
                ' rebinding, so the posted rows stay as typed and only the staff-credit check
                ' below still runs.
                Case "AddRow"

                    ptcusdummy.Clear()
                    For innerLoop = 0 To rptList1.Items.Count - 1

                        drrre = ptcusdummy.NewRow()
                        If CType(rptList1.Controls(rptList1.Controls.Count - 1).Controls(0).FindControl("hidcustfoot"), HtmlInputHidden).Value = CType(rptList1.Items(innerLoop).FindControl("hidcust"), HtmlInputHidden).Value Then
                            genFun.RunScript(Me, "ShowError('Warning','Customer already exists');", False)
                            Exit Select
                        End If
                        drrre("slno") = slno
                        drrre("customer") = CType(rptList1.Items(innerLoop).FindControl("txtcust"), HtmlInputText).Value
                        drrre("cucode") = CType(rptList1.Items(innerLoop).FindControl("hidcust"), HtmlInputHidden).Value
                        drrre("amount") = CType(rptList1.Items(innerLoop).FindControl("rpttxtamnt"), HtmlInputText).Value
                        drrre("HIC_SLNO") = CType(rptList1.Items(innerLoop).FindControl("hidHospInsSlno"), HtmlInputHidden).Value
                        ' Running total of existing credit. Convert.ToDecimal throws on an empty
                        ' amount, which sends control to the catch.
                        totalcredit = totalcredit + Convert.ToDecimal(CType(rptList1.Items(innerLoop).FindControl("rpttxtamnt"), HtmlInputText).Value)
                        ptcusdummy.Rows.Add(drrre)
                        slno += 1


                    Next

                    Dim rptdatafoot As Control

                    rptdatafoot = rptList1.Controls(rptList1.Controls.Count - 1).Controls(0)
                    drrre = ptcusdummy.NewRow()
                    ' The footer row is accepted only with a customer name and a non-zero amount.
                    ' Otherwise the handler warns, focuses the field and exits before the
                    ' staff-credit check.
                    If (Not CType(rptdatafoot.FindControl("txtcustfoot"), HtmlInputText).Value = "") Then
                        If Not Val(CType(rptdatafoot.FindControl("rpttxtamntfoot"), HtmlInputText).Value) = 0 Then
                            drrre("slno") = slno
                            drrre("customer") = CType(rptdatafoot.FindControl("txtcustfoot"), HtmlInputText).Value
                            drrre("cucode") = CType(rptdatafoot.FindControl("hidcustfoot"), HtmlInputHidden).Value
                            drrre("amount") = CType(rptdatafoot.FindControl("rpttxtamntfoot"), HtmlInputText).Value
                            drrre("HIC_SLNO") = CType(rptdatafoot.FindControl("hidHospInsSlnoFoot"), HtmlInputHidden).Value
                            ' When the added customer is the bill's own customer, the page's
                            ' hospital-insurance serial replaces the footer value.
                            If drrre("cucode") = hidmaincucode.Value Then
                                drrre("HIC_SLNO") = hidHospInsSlno.Value
                            End If
                            totalcredit = totalcredit + Convert.ToDecimal(CType(rptdatafoot.FindControl("rpttxtamntfoot"), HtmlInputText).Value)
                            ptcusdummy.Rows.Add(drrre)
                            slno += 1

                        Else
                            genFun.RunScript(Me, "ShowError('Warning','Customer amount cannot be zero');", False)
                            rptList1.Controls(rptList1.Controls.Count - 1).Controls(0).FindControl("rpttxtamntfoot").Focus()
                            Exit Sub
                        End If
                    Else
                        genFun.RunScript(Me, "ShowError('Warning','Select a customer');", False)
                        rptList1.Controls(rptList1.Controls.Count - 1).Controls(0).FindControl("txtcustfoot").Focus()
                        Exit Sub
                    End If
                    rptdatafoot = Nothing

                    ' Both sides are rounded to the credit digits before comparing. Example with 2
                    ' digits: rows 600.004 and 455.003 sum to 1055.007, which rounds to 1055.01
                    ' against a bill of 1055.00, so the add is rejected. An empty digit field
                    ' counts as 0 through Val.
                    If (Math.Round(totalcredit, Convert.ToInt32(Val(hfRoundCredit.Value)))) > (Math.Round(Convert.ToDecimal(Val(hdntotlblAmnval.Value)), Convert.ToInt32(Val(hfRoundCredit.Value)))) Then
                        genFun.RunScript(Me, "ShowError('Warning','Credit amount cannot be greater than bill amount');", False)

                    Else
                        ptcusdummy.AcceptChanges()
                        rptList1.DataSource = ptcusdummy
                        rptList1.DataBind()
                        rptList1.Controls(rptList1.Controls.Count - 1).Controls(0).FindControl("txtcustfoot").Focus()
                        ViewState("Added") = "Y"
                    End If

                ' Rows are renumbered from 1 after removal. Example: deleting serial 2 of rows 1,
                ' 2, 3 leaves rows numbered 1 and 2, where the old row 3 is now 2.
                Case "DeleteRow"

                    ptcusdummy.Clear()
                    For innerLoop = 0 To rptList1.Items.Count - 1
                        If e.CommandArgument <> CType(rptList1.Items(innerLoop).FindControl("lblsl"), Label).Text Then

                            drrre = ptcusdummy.NewRow()

                            drrre("slno") = slno
                            drrre("customer") = CType(rptList1.Items(innerLoop).FindControl("txtcust"), HtmlInputText).Value
                            drrre("cucode") = CType(rptList1.Items(innerLoop).FindControl("hidcust"), HtmlInputHidden).Value
                            drrre("amount") = CType(rptList1.Items(innerLoop).FindControl("rpttxtamnt"), HtmlInputText).Value
                            drrre("HIC_SLNO") = CType(rptList1.Items(innerLoop).FindControl("hidHospInsSlno"), HtmlInputHidden).Value
                            ptcusdummy.Rows.Add(drrre)
                            slno += 1

                        End If

                    Next
                    ptcusdummy.AcceptChanges()
                    rptList1.DataSource = ptcusdummy
                    rptList1.DataBind()
            End Select
            ' When staff credit is ticked, the row for the staff-credit customer code from
            ' Setopparam gets its name input disabled. If that customer is no longer listed, the
            ' checkbox is cleared and the client-side staff fields are reset.
            count = 0
            For innerLoop = 0 To rptList1.Items.Count - 1
                If chkstaffcredit.Checked = True And CType(rptList1.Items(innerLoop).FindControl("hidcust"), HtmlInputHidden).Value = hidopccrcode.Value Then
                    CType(rptList1.Items(innerLoop).FindControl("txtcust"), HtmlInputText).Disabled = True
                    count = 1
                End If
            Next
            If chkstaffcredit.Checked = True Then
                If count <> 1 Then
                    chkstaffcredit.Checked = False
                    genFun.RunScript(Me, "clearstaffcredit();", True)
                End If
            End If
            genFun.RunScript(Me, "setPageNation();", True)

        Catch ex As Exception
            Dim gnFn As New GenFunction
            gnFn.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod.Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
            gnFn.RunScript(Me, "setPageNation();", True)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the allocation after a lock check and a credit-ceiling check. It writes one "R" line
    ''' per customer with a positive amount, plus one "C" line for the patient payable. The master
    ''' carries the totals, taxes, remarks, claim number and the ticked advances. The business layer
    ''' returns the text "True" on success, or a message that is shown as it stands.
    ''' </summary>
    Protected Sub BtnsevrSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnsevrSave.Click

        ' Checksystem must return True for the save to run. Otherwise the user is told the bill is
        ' open for editing on another system.
        Dim dat As Boolean = _bedshiftlistbll.Checksystem(hiddmcslno.Value)
        Dim setbll As SettingsBLL
        setbll = New SettingsBLL
        Dim pytc As DataTable
        ' Rounding digits are read again here from the IP parameter row, so the values used for
        ' saving come from the table rather than from the posted hidden fields.
        pytc = _bedshiftlistbll.GetIPparamdetl(Session("HoCode").ToString())
        hfRoundFigure.Value = pytc.Rows(0)("ipn_netdecround").ToString()
        hfRoundCredit.Value = pytc.Rows(0)("ipn_crdecround").ToString()

        If dat Then
            ' hidlbltotleftval holds the customer-credit total kept on the client. It may not
            ' exceed the bill total once both are rounded to the credit digits.
            If (Math.Round(Convert.ToDouble(hidlbltotleftval.Value), Convert.ToInt32(hfRoundCredit.Value))) > (Math.Round(Convert.ToDouble(hdntotlblAmnval.Value), Convert.ToInt32(hfRoundCredit.Value))) Then
                _genFun.RunScript(Me, "ShowError('Warning','Credit amount cannot be greater than bill amount');", False)
                _genFun.RunScript(Me, "setPageNation();", True)
                Exit Sub
            End If
            Dim disboutpatmast As New DisbillpayeeallocDtomast
            Dim disboutpatlist As DisbillpayeeallocDto
            Dim strdisboutstat As String
            ' The allocation date is the header date combined with the current time of day.
            _genFun.ConvertToDate(toplbldateval.InnerHtml + " " + DateTime.Now.ToString("hh:mm:ss tt"), dpddate, "dd/MM/yyyy hh:mm:ss tt")
            _genFun.ConvertToDate(hidtopbilltxtval.Value, dmddate, "dd/MM/yyyy hh:mm:ss tt")
            Dim totlblAmnval As Decimal
            Dim cusval, roundcusval, roundbilval As Decimal
            Dim disboutadvdto As DisbillpayeeAdvanceDto
            Dim advcount As Integer
            If rptList1.Items.Count > 0 Then
                For count As Integer = 0 To rptList1.Items.Count - 1
                    If Convert.ToDouble(CType(rptList1.Items(count).FindControl("rpttxtamnt"), HtmlInputText).Value) > 0 Then
                        disboutpatlist = New DisbillpayeeallocDto
                        disboutpatlist.CN_CODE = Session("IpCounter").ToString()
                        disboutpatlist.CU_CODE = CType(rptList1.Items(count).FindControl("hidcust"), HtmlInputHidden).Value
                        disboutpatlist.DMC_CACR = "R"
                        disboutpatlist.DMC_SLNO = hiddmcslno.Value
                        disboutpatlist.DP_NO = _bedshiftlistbll.GetAllocbillno(Session("HoCode").ToString())
                        disboutpatlist.DPC_FINYEAR = setbll.GetFinancialYear(DateTime.Now.Date)
                        disboutpatlist.DPC_SLNO = hiddpcslno.Value
                        disboutpatlist.DPD_DATE = dpddate
                        disboutpatlist.DPD_EDDATE = DateTime.Now
                        cusval = CType(rptList1.Items(count).FindControl("rpttxtamnt"), HtmlInputText).Value
                        ' Math.Round on Decimal rounds half to even. With 2 digits, 333.335
                        ' becomes 333.34 and 333.345 also becomes 333.34.
                        roundcusval = Math.Round(cusval, Convert.ToInt32(hfRoundCredit.Value))
                        disboutpatlist.DPN_CREDIT = roundcusval
                        disboutpatlist.DPN_PTPAYABLE = "0"
                        disboutpatlist.DPN_ROWSLNO = CType(rptList1.Items(count).FindControl("lblsl"), Label).Text
                        disboutpatlist.IP_NO = hidipno.Value
                        disboutpatlist.MH_CODE = Session("HoCode").ToString()
                        disboutpatlist.PT_NO = toplblpatientval.InnerHtml
                        disboutpatlist.US_CODE = Session("UserCode").ToString()
                        ' Staff-credit employee details attach only to the row whose customer is
                        ' the configured staff-credit customer.
                        If chkstaffcredit.Checked = True And CType(rptList1.Items(count).FindControl("hidcust"), HtmlInputHidden).Value = hidopccrcode.Value Then
                            disboutpatlist.DPC_EMPCODE = txtstaffcredit.Value
                            disboutpatlist.DPC_STAFFCREDIT = "Y"
                        Else
                            disboutpatlist.DPC_EMPCODE = ""
                            disboutpatlist.DPC_STAFFCREDIT = "N"
                        End If
                        disboutpatlist.HIC_SLNO = CType(rptList1.Items(count).FindControl("hidHospInsSlno"), HtmlInputHidden).Value
                        disboutpatmast.DisbillpayeeallocList.Add(disboutpatlist)

                    End If
                Next
            End If


            ' The patient-payable "C" line is always added, with an empty customer and zero
            ' credit. Its row number is the repeater item count plus one, whether or not
            ' zero-amount rows were skipped.
            disboutpatlist = New DisbillpayeeallocDto
            disboutpatlist.CN_CODE = Session("IpCounter").ToString()
            disboutpatlist.CU_CODE = ""
            disboutpatlist.DMC_CACR = "C"
            disboutpatlist.DMC_SLNO = hiddmcslno.Value
            disboutpatlist.DP_NO = _bedshiftlistbll.GetAllocbillno(Session("HoCode").ToString())
            disboutpatlist.DPC_FINYEAR = setbll.GetFinancialYear(DateTime.Now.Date)
            disboutpatlist.DPC_SLNO = hiddpcslno.Value
            disboutpatlist.DPD_DATE = dpddate
            disboutpatlist.DPD_EDDATE = DateTime.Now
            disboutpatlist.DPN_CREDIT = "0"
            ' The patient payable is rounded with the net-rounding digits, not the credit digits.
            roundbilval = Math.Round(Convert.ToDouble(hidtoplblpatpayval.Value), Convert.ToInt32(hfRoundFigure.Value))
            disboutpatlist.DPN_PTPAYABLE = roundbilval
            disboutpatlist.DPN_ROWSLNO = rptList1.Items.Count + 1
            disboutpatlist.IP_NO = hidipno.Value
            disboutpatlist.MH_CODE = Session("HoCode").ToString()
            disboutpatlist.PT_NO = toplblpatientval.InnerHtml
            disboutpatlist.US_CODE = Session("UserCode").ToString()
            disboutpatmast.DisbillpayeeallocList.Add(disboutpatlist)

            disboutpatmast.DMD_DATE = dpddate
            disboutpatmast.DMN_ADVANCECH = hidlbltotAdvVal.Value
            totlblAmnval = hidlbltotleftval.Value
            ' Both DMN_CREDIT and DMN_FINALCREDIT receive the same rounded customer-credit total.
            Dim tamountfnl As Decimal = Math.Round(totlblAmnval, Convert.ToInt32(hfRoundCredit.Value))
            disboutpatmast.DMN_CREDIT = tamountfnl.ToString()
            disboutpatmast.DMN_FINALCREDIT = tamountfnl.ToString()
            disboutpatmast.DMN_FINALPTPAYABLE = Math.Round(Convert.ToDouble(hidtoplblpatpayval.Value), Convert.ToInt32(hfRoundFigure.Value))
            disboutpatmast.DMN_PTPAYABLE = roundbilval.ToString()
            disboutpatmast.DMC_SLNO = hiddmcslno.Value
            disboutpatmast.MH_CODE = Session("HoCode").ToString()
            disboutpatmast.DPN_TOTALAMT = Convert.ToDouble(hdntotlblAmnval.Value)
            disboutpatmast.DMC_ALLOCREMARKS = txtremarks.Value
            disboutpatmast.DMC_INSCLAIM = claimno.Value.Replace("'", "")
            ' The master type depends only on whether the repeater has items, including rows
            ' skipped above for a zero amount.
            If rptList1.Items.Count > 0 Then
                disboutpatmast.DMC_CACR = "R"
                hidfinaldisbilltype.Value = "R"
            Else
                disboutpatmast.DMC_CACR = "C"
                hidfinaldisbilltype.Value = "C"
            End If
            ' Only ticked advances are sent, each with its displayed balance as the amount and the
            ' literal text "NULL" as its cancel flag.
            For advcount = 0 To rptList2.Items.Count - 1
                disboutadvdto = New DisbillpayeeAdvanceDto
                If CType(rptList2.Items(advcount).FindControl("chkadv"), HtmlInputCheckBox).Checked Then
                    disboutadvdto.AR_SLNO = CType(rptList2.Items(advcount).FindControl("hidrptarslno"), HtmlInputHidden).Value
                    disboutadvdto.OAC_AMOUNT = CType(rptList2.Items(advcount).FindControl("lbladvbal"), Label).Text
                    disboutadvdto.OAC_CANCEL = "NULL"
                    disboutadvdto.OAC_MHCODE = Session("HoCode").ToString()
                    disboutpatmast.DisbillpayeeAdvance.Add(disboutadvdto)
                End If
            Next

            disboutpatmast.DMN_SALESTAXCH = Val(hdnSALESTAXCH.Value)
            disboutpatmast.DMN_SALESTAXCR = Val(hdnSALESTAXCR.Value)
            disboutpatmast.DMN_CESSCH = Val(hidCESSCH.Value)
            disboutpatmast.DMN_CESSCR = Val(hidCESSCR.Value)

            strdisboutstat = _bedshiftlistbll.SaveDisbillPayeeAlloc(disboutpatmast)
            If strdisboutstat = "True" Then

                _genFun.RunScript(Me, "ShowError('Info','Saved Successfully. Allocation No: " + disboutpatmast.DPNO + "');", False)
                ' When opened from the pending list, the hosting dialog is closed and every iframe
                ' of the grandparent window reloads. Otherwise the form resets through
                ' clearfields.
                If Request("from") = "pending" Or Request("from") = "pendingsearch" Then
                    _genFun.RunScript(Me, " window.parent.$('#CallingDisbillpayeealloc').dialog('close');", False)
                    _genFun.RunScript(Me, " window.parent.parent.$('iframe').each(function () { this.contentWindow.location.reload(true); }); ", True)
                Else
                    clearfields()
                End If
                DivRecpConfm.InnerText = DivRecpConfm.InnerText + "   Allocation No: " + disboutpatmast.DPNO
                ' hdnchksetlmntpopup comes from the IP parameters loaded in getIPParam. "Y" opens
                ' the settlement confirmation on the client.
                If hdnchksetlmntpopup.Value = "Y" Then
                    _genFun.RunScript(Me, " showconfirmrecp();", False)
                End If
            Else
                _genFun.RunScript(Me, "ShowError('Warning','" + strdisboutstat + "');", False)
            End If

        Else
            _genFun.RunScript(Me, "ShowError('Warning','Bill opened in another system in edit mode');", False)
        End If
        _genFun.RunScript(Me, "setPageNation();", True)

    End Sub

    ''' <summary>
    ''' Loads a bill by the typed number and date. Example: "123" is padded to "000123". The entered
    ''' date is combined with the current time for the lookup. The lock check follows the search
    ''' because the search sets hiddmcslno, and default advances are then ticked.
    ''' </summary>
    Protected Sub BtntxtclickServr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtntxtclickServr.Click
        toptxtbillval.Value = toptxtbillval.Value.PadLeft(6, "0"c)
        _genFun.ConvertToDate(toptxtbilldateval.Value + " " + DateTime.Now.ToString("hh:mm:ss tt"), ppdate, "dd/MM/yyyy hh:mm:ss tt")
        getsinglebillSearchmode(toptxtbillval.Value, ppdate)
        CheckingBlockedBill(hiddmcslno.Value)
        selAdvance()
        _genFun.RunScript(Me, "setPageNation();", False)

    End Sub

    ''' <summary>
    ''' Deletes a saved allocation. It requires FA posting not to have happened, no receipt amount
    ''' on the bill, and an allocation date inside the configured day window. The advances ticked in
    ''' the repeater are marked for cancellation.
    ''' </summary>
    Protected Sub BtndeleteServr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtndeleteServr.Click
        Dim disoutpatmast As New DisbillpayeeallocDtomast
        Dim disoutpatlist As New DisbillpayeeallocDto
        Dim isStatus As Boolean
        Dim disboutadvdto As DisbillpayeeAdvanceDto
        Dim advcount As Integer
        ' When GetFAPostvalidation returns False, nothing else runs here, including setPageNation.
        isStatus = GetFAPostvalidation(hiddmcslno.Value, "delete")
        If isStatus = False Then

        Else
            ' An empty received amount is treated as 0. Any non-zero receipt blocks deletion.
            If Convert.ToDecimal(IIf(hidDMN_RECVD.Value = "", "0", hidDMN_RECVD.Value)) = 0 Then

                _genFun.ConvertToDate(toplbldateval.InnerHtml + " " + DateTime.Now.ToString("hh:mm:ss tt"), dpddate, "dd/MM/yyyy hh:mm:ss tt")
                Dim days As Decimal
                ' Example: PayeeallocDeleteDays 3 with an allocation dated 10 days ago is refused,
                ' while one dated 1 day ago is deleted. A missing or empty setting gives 0, which
                ' removes the age limit.
                If ConfigurationManager.AppSettings("PayeeallocDeleteDays") = Nothing Then
                    days = 0
                Else
                    days = Convert.ToDecimal(IIf(ConfigurationManager.AppSettings("PayeeallocDeleteDays").ToString = "", "0", ConfigurationManager.AppSettings("PayeeallocDeleteDays").ToString))
                End If
                If dpddate > Now.AddDays(-days) Or days = 0 Then

                    disoutpatlist.PT_NO = toplblpatientval.InnerHtml
                    disoutpatmast.DPN_TOTALAMT = Convert.ToDouble(hdntotlblAmnval.Value)
                    disoutpatlist.US_CODE = Session("UserCode").ToString()
                    disoutpatlist.DPD_DATE = dpddate
                    disoutpatlist.DP_NO = toplblallocval.InnerHtml

                    ' Records the server process's OS user name and the client's IP address with
                    ' the deletion.
                    disoutpatmast.OSUSER = System.Environment.UserName
                    disoutpatmast.MACHINE = _genFun.GetClientIPAddress()

                    For advcount = 0 To rptList2.Items.Count - 1
                        disboutadvdto = New DisbillpayeeAdvanceDto
                        If CType(rptList2.Items(advcount).FindControl("chkadv"), HtmlInputCheckBox).Checked Then
                            disboutadvdto.AR_SLNO = CType(rptList2.Items(advcount).FindControl("hidrptarslno"), HtmlInputHidden).Value
                            disboutadvdto.OAC_CANCEL = "Y"
                            disboutadvdto.OAC_MHCODE = Session("HoCode").ToString()
                            disoutpatmast.DisbillpayeeAdvance.Add(disboutadvdto)

                        End If
                    Next
                    ' Single quotes in the reason are doubled before the text is passed down.
                    isStatus = _bedshiftlistbll.DeleteDisbillPayeeAlloc(hiddmcslno.Value, Session("HoCode").ToString(), disoutpatmast, disoutpatlist, hidReason.Value.Replace("'", "''"))
                    If isStatus = True Then
                        _genFun.RunScript(Me, "ShowError('Info','Deleted Successfully');", False)
                        If Request("from") = "pending" Or Request("from") = "pendingsearch" Then
                            _genFun.RunScript(Me, " window.parent.$('#CallingDisbillpayeealloc').dialog('close');", False)
                            _genFun.RunScript(Me, " window.parent.parent.$('iframe').each(function () { this.contentWindow.location.reload(true); }); ", True)
                        Else
                            clearfields()
                        End If
                    Else
                        _genFun.RunScript(Me, "ShowError('Warning','Something went wrong while saving');", False)
                    End If

                Else
                    _genFun.RunScript(Me, "ShowError('Warning','Bills saved before " + days.ToString() + " days cannot be deleted');", False)
                End If

            Else
                _genFun.RunScript(Me, "ShowError('Warning','Receipt entry done. Cannot be deleted');", False)
            End If
            _genFun.RunScript(Me, "setPageNation();", False)

        End If

    End Sub

    ''' <summary>
    ''' Sets hiddisbildelallow to "yes" when any of the user's IP menu rows carries the
    ''' payee-allocation delete identifier. Nothing here ever resets it to another value.
    ''' </summary>
    Private Sub delbillRights()
        Dim menuDataBLL As New MenuBLL
        Dim chkrgtDT As New DataTable
        chkrgtDT = menuDataBLL.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "IP", "S", "")
        If chkrgtDT.Rows.Count > 0 Then
            For count As Integer = 0 To chkrgtDT.Rows.Count - 1
                If chkrgtDT.Rows(count)("CMENU_UNIQUEID").ToString() = "ALLOW_PAYEEALLOC_DELETE" Then
                    hiddisbildelallow.Value = "yes"
                End If
            Next
        End If

    End Sub

    <WebMethod()> _
    Public Shared Function Staffcredit(ByVal paramData As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim hosBLL As New BedShiftListBLL
        Dim result As New Dictionary(Of String, String)
        Dim genfun As New GenFunction
        Try
            If paramData.Item("alias") <> "" Then
                Dim dtstaffdet As DataTable = hosBLL.GetStaffdet(paramData.Item("alias"))
                If dtstaffdet.Rows.Count > 0 Then
                    result.Add("success", "True")
                    result.Add("stname", dtstaffdet.Rows(0)("EMC_NAME").ToString())
                    result.Add("stdesignation", dtstaffdet.Rows(0)("DSC_DESC").ToString())
                    result.Add("stdepartment", dtstaffdet.Rows(0)("DPC_DESC").ToString())
                    result.Add("stage", dtstaffdet.Rows(0)("YEARS").ToString())
                    result.Add("stcompany", dtstaffdet.Rows(0)("COC_NAME").ToString())
                    result.Add("stdoj", dtstaffdet.Rows(0)("EMD_DOJ").ToString())

                Else
                    result.Add("success", "No such staff")
                End If
            Else
                result.Add("success", "Enter a staff code")
            End If
        Catch ex As Exception
            result.Add("success", "False")
            genfun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod.Name + " , Exception: " + ex.Message + " Exception Path : " + HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Reads the OP parameters (payroll flag, staff-credit customer code and name) and the IP
    ''' rounding digits into hidden fields that the repeater handler and save rely on. Missing OP
    ''' parameters only produce a warning.
    ''' </summary>
    Private Sub Setopparam()
        Try

            opparamDT = _bedshiftlistbll.GetOpParam()
            If opparamDT.Rows.Count > 0 Then
                hidopcpayroll.Value = opparamDT.Rows(0)("OPC_PAYROLL").ToString()
                hidopccrcode.Value = opparamDT.Rows(0)("opc_staffcrcocode").ToString()
                hidopccrname.Value = opparamDT.Rows(0)("CUC_NAME").ToString()
            Else
                _genFun.RunScript(Me, "ShowError('Warning','Parameter settings not found');", False)
            End If
            Dim ipparamdt As New DataTable
            ipparamdt = _bedshiftlistbll.GetIPparamdetl(Session("HoCode").ToString())
            If ipparamdt.Rows.Count > 0 Then
                hfRoundFigure.Value = ipparamdt.Rows(0)("ipn_netdecround").ToString()
                hfRoundCredit.Value = ipparamdt.Rows(0)("ipn_crdecround").ToString()
            End If
        Catch ex As Exception
            _appSetting.SaveTextToFile("Disbillpayeealloc.aspx.vb; Method Name : " + MethodBase.GetCurrentMethod().Name + _
                                       ", Exception Name: " + ex.Message + " Exception Source : " + ex.Source, Nothing, "", "")
            _genFun.RunScript(Me, "ShowError('Warning','Some thing went wrong while seting parameter values');", False)
        End Try
    End Sub

    <WebMethod()> _
    Public Shared Function EmployeeSearch(ByVal paramData As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)
        Dim hospitalBLL As New BedShiftListBLL
        Dim sb As New StringBuilder
        Dim wherecndtn As String = ""
        Dim dtemp As New DataTable

        If paramData.Item("empcode") <> "" Then
            wherecndtn = " AND upper(employmast.emc_alias) LIKE '" & paramData.Item("empcode").ToUpper().Trim().Replace("'", "''") & "%' "
        End If
        If paramData.Item("empname") <> "" Then
            wherecndtn = wherecndtn + " AND upper(employmast.emc_name) LIKE '%" & paramData.Item("empname").ToUpper().Trim().Replace("'", "''") & "%'"
        End If
        dtemp = hospitalBLL.GetEmployee(wherecndtn)
        sb.AppendLine("<table id='grdemployee' border='0' cellspacing='0' cellpadding='4' class='CommonTable dataTable'  style = 'margin-left: 0px; width:100%; margin-top:0%'><thead> ")
        sb.AppendLine("<tr role='row'> <th class='TAL W2'>Sl#</th><th class='TAL'>Employee #</th><th class='TAL'>Employee Name</th><th class='TAL'>Date Of join</th>")
        sb.AppendLine("<th class='TAL'>Designation</th><th class='TAL'> Department</th><th class='TAL'> Company</th></tr></thead><tbody>")
        If dtemp.Rows.Count > 0 Then
            For i = 0 To dtemp.Rows.Count - 1
                sb.AppendLine("<tr><td class='TAL W2'>" & (i + 1).ToString() & "</td>")
                sb.AppendLine("<td class='TAL'>" & dtemp.Rows(i)("EMC_ALIAS").ToString() & "</td>")
                sb.AppendLine("<td class='TAL' style='white-space: pre-wrap;'>" & dtemp.Rows(i)("EMC_NAME").ToString() & "</td>")
                sb.AppendLine("<td class='TAL'>" & dtemp.Rows(i)("EMD_DOJ").ToString() & "</td>")
                sb.AppendLine("<td class='TAL'  style='white-space: pre-wrap;'>" & dtemp.Rows(i)("DSC_DESC").ToString() & "</td>")
                sb.AppendLine("<td class='TAL'  style='white-space: pre-wrap;'>" & dtemp.Rows(i)("DPC_DESC").ToString() & "</td>")
                sb.AppendLine("<td class='TAL'  style='white-space: pre-wrap;'>" & dtemp.Rows(i)("coc_name").ToString() & "</td></tr>")
            Next
            result.Add("success", "True")
        Else
            sb.AppendLine("<tr><td class='TAL W2' colspan='7'>Employee not Found</td></tr>")
            result.Add("success", "False")
        End If
        sb.AppendLine("</tbody></table>")
        result.Add("emplist", sb.ToString())

        Return result


    End Function

    <WebMethod()> _
    Public Shared Function CustomerSearch(ByVal paramData As Dictionary(Of String, String)) As Dictionary(Of String, String)
        Dim customerBLL As New BedShiftListBLL
        Dim result As New Dictionary(Of String, String)
        For Each row As DataRow In customerBLL.GetCustomer(paramData.Item("prefix")).Rows
            result.Add(row("cu_code").ToString(), row("cuc_name").ToString())
        Next
        Return result
    End Function

    <WebMethod()> _
    Public Shared Function GetEmployeedetails(ByVal paramData As Dictionary(Of String, String)) As Dictionary(Of String, String)

        Dim EmployeeBLL As New BedShiftListBLL
        Dim result As New Dictionary(Of String, String)
        Dim EmployeeDT As New DataTable
        If paramData.Item("emcalias") <> "" Then
            EmployeeDT = EmployeeBLL.GetEmployeeDetails(paramData.Item("emcalias"))
            If EmployeeDT.Rows.Count > 0 Then
                result.Add("name", EmployeeDT.Rows(0)("EMC_NAME").ToString())
                result.Add("age", EmployeeDT.Rows(0)("years").ToString())
                result.Add("doj", EmployeeDT.Rows(0)("EMD_DOJ").ToString())
                result.Add("designation", EmployeeDT.Rows(0)("DSC_DESC").ToString())
                result.Add("department", EmployeeDT.Rows(0)("DPC_DESC").ToString())
                result.Add("empcode", EmployeeDT.Rows(0)("EM_CODE").ToString())
                result.Add("emcalias", EmployeeDT.Rows(0)("EMC_ALIAS").ToString())
            Else
                result.Add("emcalias", "0")
            End If
        Else
            result.Add("emcalias", "0")
        End If
        Return result
    End Function

    ''' <summary>
    ''' Uses the dpno and dmcslno from the query string. It returns False, so delete is refused,
    ''' when the page was opened without dmcslno or when CheckPostingOfIP reports "1".
    ''' </summary>
    Private Function GetFAPostvalidation(ByVal slno As String, ByVal mode As String) As Boolean

        Dim disoutbll = New BedShiftListBLL
        Dim isStatus As String
        If Request("dmcslno") <> "" Then
            isStatus = disoutbll.CheckPostingOfIP(Request("dpno").ToString(), Request("dmcslno").ToString())

            If isStatus = "1" Then
                _genFun.RunScript(Me, "ShowError('Warning','Cannot " + mode + " this bill.FA posting had done');", False)

                Return False

            Else

                Return True

            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Stores the settlement-popup and default-advance flags from the first parameter row for later
    ''' use by save and selAdvance.
    ''' </summary>
    Private Sub getIPParam()
        Dim clsParamBLL As New ParameterSettingsBLL
        IPparamDT = clsParamBLL.RetrieveparamData(Session("HoCode").ToString())
        hdnchksetlmntpopup.Value = IPparamDT.Rows(0)("IPC_ALLOCSETTLEMENTPOPUP").ToString()
        hdnloadAdvancedefault.Value = IPparamDT.Rows(0)("IPC_ALLOC_DEFADVSEL").ToString()

    End Sub

    ''' <summary>
    ''' When the default flag is "Y", every advance in rptList2 is ticked, so save and delete
    ''' include all of them unless the user unticks some.
    ''' </summary>
    Private Sub selAdvance()
        If hdnloadAdvancedefault.Value = "Y" Then
            If rptList2.Items.Count > 0 Then
                For advvcount = 0 To rptList2.Items.Count - 1
                    CType(rptList2.Items(advvcount).FindControl("chkadv"), HtmlInputCheckBox).Checked = True
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Computes the customer's available credit for the IP number. Example: HIN_MAXLIMIT 50000,
    ''' HIN_USEDAMT 20000 and CREDIT_LIMIT 10000 give 40000. Without a hospital-insurance serial
    ''' only CREDIT_LIMIT counts. An empty Mode displays the result; any other mode only computes
    ''' it.
    ''' </summary>
    Private Sub getCreditAmount(ByVal IPNo As String, Optional ByVal Mode As String = "")
        Dim _dt As New DataTable
        Dim cusval As Double = 0.0
        Dim hicslno As String = ""
        Dim cucode As String = ""
        _dt = _bedshiftlistbll.GetCreditLimit(IPNo)
        If Not IsNothing(_dt) Then
            If _dt.Rows.Count > 0 Then
                cucode = If(IsDBNull(_dt.Rows(0)("CU_CODE")), "", _dt.Rows(0)("CU_CODE"))
                If cucode.Trim().Length > 0 Then
                    hicslno = If(IsDBNull(_dt.Rows(0)("HIC_SLNO")), "", _dt.Rows(0)("HIC_SLNO"))
                    If hicslno.Trim().Length > 0 Then

                        cusval = _dt.Rows(0)("HIN_MAXLIMIT") - _dt.Rows(0)("HIN_USEDAMT") + _dt.Rows(0)("CREDIT_LIMIT")
                    Else
                        cusval = _dt.Rows(0)("CREDIT_LIMIT")
                    End If
                    If Mode.Length = 0 Then
                        hidBalance.Value = cusval
                        lblCreditLimit.InnerText = "Available Credit Limit : "
                        lblCreditLimitVal.InnerText = Val(cusval)
                    End If
                Else
                    lblCreditLimit.InnerText = ""
                    lblCreditLimitVal.InnerText = ""
                End If

            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks whether the bill is held open by another user. If so, it names that user and machine
    ''' and then resets the form through clearfields. An empty bill serial skips the check.
    ''' </summary>
    Private Sub CheckingBlockedBill(ByVal billNo As String)
        Dim _dtblocked As New DataTable
        If billNo.Length > 0 Then
            _dtblocked = _bedshiftlistbll.GetBlockedBillData(billNo)
            If _dtblocked.Rows.Count > 0 Then
                Dim user As String
                Dim machine As String
                user = If(IsDBNull(_dtblocked.Rows(0)("USC_NAME")), "", _dtblocked.Rows(0)("USC_NAME"))
                machine = If(IsDBNull(_dtblocked.Rows(0)("TRC_MACHINE")), "", _dtblocked.Rows(0)("TRC_MACHINE"))
                _genFun.RunScript(Me, "ShowError('Warning','Bill edting not completed by " + user + ", Machine : " + machine + "');", False)
                clearfields()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the form, which also reloads this page in blank-entry mode.
    ''' </summary>
    Protected Sub btnClearData_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClearData.ServerClick
        clearfields()
    End Sub
End Class
