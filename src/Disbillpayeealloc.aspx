<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="Disbillpayeealloc.aspx.vb" Inherits="IP_Disbillpayeealloc" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title></title>
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
    <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
    <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <link href="../CSS/jquery-DT-pagination.css" rel="stylesheet" type="text/css" />
    <script src="lib/jquery.min.js" type="text/javascript"></script>
    <script src="lib/jquery-ui.min.js" type="text/javascript"></script>
    <script src="Disbillpayeealloc.js" type="text/javascript"></script>
</head>
<body>
    <form runat="server" id="BedShifting">
    <asp:ScriptManager runat="server" ID="ScriptManager1">
    </asp:ScriptManager>
    <div>
        <asp:UpdateProgress ID="divLoadMessage" runat="server">
            <ProgressTemplate>
                <div class="divLoadStatus" style="background-color: transparent; border: none; margin-top: 20%">
                    <img src="../img/ILoad.GIF" alt="" />
                </div>
            </ProgressTemplate>
        </asp:UpdateProgress>
        <div id="divMessage" class="divNormalMessage" style="display: none">
        </div>
        <asp:UpdatePanel runat="server" ID="UpdatePanel1">
            <ContentTemplate>
                <input type="hidden" id="hidPatientID" value="0000000000" runat="server" />
                <input type="hidden" id="hidHospInsSlno" runat="server" />
                <input type="hidden" id="hidBalance" runat="server" />
                <input type="hidden" id="hiddmcslno" runat="server" />
                <input type="hidden" id="hiddpcslno" runat="server" />
                <input type="hidden" id="hidipno" runat="server" />
                <input type="hidden" id="hidmaincucode" runat="server" />
                <input type="hidden" id="hidcucname" runat="server" />
                <input type="hidden" id="hidtopbilltxtval" runat="server" />
                <input type="hidden" id="hidfinaldisbilltype" runat="server" />
                <input type="hidden" id="hidDMN_RECVD" runat="server" />
                <input type="hidden" id="hidseltxtid" runat="server" />
                <input type="hidden" id="hidselhidid" runat="server" />
                <input type="hidden" id="hidtoplblpatpayval" runat="server" />
                <input type="hidden" id="hidlbltotleftval" runat="server" />
                <input type="hidden" id="hidlbltotrightval" runat="server" />
                <input type="hidden" id="hidlbltotAdvVal" runat="server" />
                <input type="hidden" id="hidbotlblcusamtval" runat="server" />
                <input type="hidden" id="hidbotlbladvamtval" runat="server" />
                <input type="hidden" id="hidbotlblpatpayamtval" runat="server" />
                <input type="hidden" id="hidopcpayroll" runat="server" />
                <input type="hidden" id="hidopccrcode" runat="server" />
                <input type="hidden" id="hidopccrname" runat="server" />
                <input type="hidden" id="hiddisbildelallow" runat="server" />
                <input type="hidden" id="hfRoundFigure" runat="server" />
                <input type="hidden" id="hfRoundCredit" runat="server" />
                <input type="hidden" id="hfDecimalCount" runat="server" />
                <input type="hidden" id="hdnchksetlmntpopup" runat="server" />
                <input type="hidden" id="hdnloadAdvancedefault" runat="server" />
                <input type="hidden" id="hdnSALESTAXCH" runat="server" />
                <input type="hidden" id="hdnSALESTAXCR" runat="server" />
                <input type="hidden" id="hidCESSCR" runat="server" />
                <input type="hidden" id="hidCESSCH" runat="server" />
                <input type="hidden" id="hdntotlblAmnval" runat="server" />
                <input type="hidden" id="hdnbotlblbilamtval" runat="server" />
                <input type="hidden" id="hidReason" runat="server" />
                <input type="hidden" id="hidClaimStatus" runat="server" />
                <div id="DivRecpConfm" title="Confirm" runat="server" style="display: none">
                    Saved Successfully.Do you want to settle the bill?
                </div>
                <div id="DivCancelConfm" title="Confirm" style="display: none">
                    Do you want to delete?
                </div>
                <asp:Button ID="BtnsevrSave" runat="server" Style="display: none" UseSubmitBehavior="false" />
                <asp:Button ID="BtntxtclickServr" runat="server" Style="display: none" UseSubmitBehavior="false" />
                <asp:Button ID="BtndeleteServr" runat="server" Style="display: none" UseSubmitBehavior="false" />
                <div class="hidden">
                </div>
                <div id="divbilltop">
                    <table style="width: 100%">
                        <tbody>
                            <tr>
                                <td style="width: 10%;">
                                    <label id="toplblalloc" runat="server" class="toplbl">
                                    Allocation #</label>
                                </td>
                                <td style="width: 15%;">
                                    <label id="toplblallocval" runat="server" class="toplblvalred">
                                    000000</label>
                                </td>
                                <td style="width: 10%;">
                                    <label id="toplbldate" runat="server" class="toplbl">
                                    Date</label>
                                </td>
                                <td style="width: 15%;">
                                    <label id="toplbldateval" runat="server" class="toplblvalred">
                                    00/00/0000</label>
                                </td>
                                <td style="width: 10%;">
                                    <label id="toplblbilldate" runat="server" class="toplbl">
                                    Bill Date</label>
                                </td>
                                <td style="width: 15%;">
                                    <input type="text" id="toptxtbilldateval" runat="server" class="todisable" style="width: 70%;"
                                        value="00/00/0000" readonly="readonly" onfocus="javascript:NewCal('toptxtbilldateval','ddmmyyyy')" />
                                </td>
                                <td style="text-align: right; width: 10%;">
                                    <label id="toplblbillamnt" runat="server" class="toplbl">
                                    Bill Amount</label>
                                </td>
                                <td style="text-align: right; width: 15%;">
                                    <label id="toplblbillamntval" runat="server" class="toplblvalred amtlbl" style="font-weight: bold;
                                    font-size: 16px">
                                    0.00</label>
                                </td>
                            </tr>
                            <tr>
                                <td style="width: 10%;">
                                    <label id="toplblbill" runat="server" class="toplbl">
                                    Bill #</label>
                                </td>
                                <td>
                                    <input type="text" id="toptxtbillval" runat="server" onkeypress="return NumbersOnly(event);"
                                        class="todisable" style="width: 70%;" value="000000" />
                                </td>
                                <td style="width: 10%;">
                                    <label id="toplblpatient" runat="server" class="toplbl">
                                    Patient ID</label>
                                </td>
                                <td>
                                    <label id="toplblpatientval" runat="server" class="toplblvalred">
                                    0000000000</label>
                                </td>
                                <td style="width: 10%;">
                                    <label id="toplblname" runat="server" class="toplbl">
                                    Patient Name</label>
                                </td>
                                <td>
                                    <label id="toplblnameval" runat="server" class="toplblvalred">
                                    Patient Name</label>
                                </td>
                                <td style="text-align: right; width: 10%;" class="yellowbak">
                                    <label id="toplblpatpay" runat="server" class="toplbl">
                                    Patient Payable</label>
                                </td>
                                <td style="text-align: right" class="yellowbak">
                                    <label id="toplblpatpayval" runat="server" class="toplblvalred amtlbl" style="font-weight: bold;
                                    font-size: 16px">
                                    0.00</label>
                                </td>
                            </tr>
                        </tbody>
                    </table>
                </div>
                <div id="CreditJournal" style="clear: both; overflow-y: scroll; max-height: 340px">
                    <table class="gridcolor_pay DisplayFontStyle" border="0" style="width: 100%">
                        <tr style="vertical-align: top">
                            <td style="width: 70%; vertical-align: top">
                                <asp:Repeater ID="rptList1" runat="server">
                                    <HeaderTemplate>
                                        <table border="1" style="border-collapse: collapse; width: 100%">
                                            <thead>
                                                <tr class="gridheader">
                                                    <th>
                                                        Slno
                                                    </th>
                                                    <th style="text-align: left">
                                                        Customer
                                                    </th>
                                                    <th style="text-align: left">
                                                        Amount
                                                    </th>
                                                    <th style="width: 30px; text-align: center">
                                                        X
                                                    </th>
                                                </tr>
                                            </thead>
                                            <tbody>
                                    </HeaderTemplate>
                                    <ItemTemplate>
                                        <tr>
                                            <td>
                                                <asp:Label Text='<%#IIf(IsDBNull(Container.DataItem("slno")), "", Container.DataItem("slno").ToString())%>' ID="lblsl"
                                                    runat="server" />
                                            </td>
                                            <td>
                                                <input type="text" class="cusnameclass todisable" value='<%#IIf(IsDBNull(Container.DataItem("customer")), "", Container.DataItem("customer").ToString())%>'
                                                    style="width: 250px;" id="txtcust" runat="server" />
                                                <input type="hidden" id="hidcust" value='<%#Container.DataItem("cucode")%>' runat="server" />
                                                <input type="hidden" id="hidHospInsSlno" value='<%#Container.DataItem("HIC_SLNO")%>' runat="server" />
                                            </td>
                                            <td style="text-align: right">
                                                <input type="text" id="rpttxtamnt" value='<%#IIf(IsDBNull(Container.DataItem("amount")), "", Container.DataItem("amount").ToString())%>'
                                                    runat="server" class="custamntclass amttxt todisable" style="text-align: right"
                                                    onkeypress="return NumbersOnly(event);" />
                                            </td>
                                            <td style="text-align: center">
                                                <asp:ImageButton runat="server" ID="imgDelete" title="Clear" Style="padding: 1px;
                                                    cursor: pointer;" CssClass="NewButton nd todisableserver" ImageUrl="../Img/Clear.png"
                                                    ToolTip="Delete Row" CommandArgument='<%#Container.DataItem("Slno")%>' CommandName="DeleteRow"
                                                    UseSubmitBehavior="false"></asp:ImageButton>
                                            </td>
                                        </tr>
                                    </ItemTemplate>
                                    <FooterTemplate>
                                        <tr class="todisableserver">
                                            <td>
                                                <label id="rptlblsl" runat="server">
                                                </label>
                                            </td>
                                            <td>
                                                <input type="text" id="txtcustfoot" runat="server" style="width: 250px;" class="cusnameclass  todisable" />
                                                <input type="hidden" id="hidcustfoot" runat="server" />
                                                <input type="hidden" id="hidHospInsSlnoFoot" runat="server" />
                                            </td>
                                            <td style="text-align: right">
                                                <input type="text" id="rpttxtamntfoot" runat="server" style="text-align: right" onkeypress="return NumbersOnly(event);" class="todisable" />
                                            </td>
                                            <td style="text-align: center">
                                                <asp:ImageButton ImageUrl="../Img/OK.png" TabIndex="42" Style="padding: 1px" CommandName="AddRow"
                                                    CssClass="NewButton nd" ID="imgAdd" runat="server" ToolTip="Add Item"
                                                    UseSubmitBehavior="false"></asp:ImageButton>
                                            </td>
                                        </tr>
                                        </tbody> </table>
                                    </FooterTemplate>
                                </asp:Repeater>
                            </td>
                            <td style="vertical-align: top">
                                <asp:Repeater ID="rptList2" runat="server">
                                    <HeaderTemplate>
                                        <table border="1" style="border-collapse: collapse; width: 100%">
                                            <thead>
                                                <tr class="gridheader">
                                                    <th>
                                                        Adv No
                                                    </th>
                                                    <th style="text-align: left">
                                                        Date
                                                    </th>
                                                    <th style="text-align: left">
                                                        Description
                                                    </th>
                                                    <th style="text-align: right">
                                                        Amount
                                                    </th>
                                                    <th style="text-align: left">
                                                        S
                                                    </th>
                                                </tr>
                                            </thead>
                                            <tbody>
                                    </HeaderTemplate>
                                    <ItemTemplate>
                                        <tr>
                                            <td>
                                                <asp:Label Text='<%#IIf(IsDBNull(Container.DataItem("AR_NO")), "", Container.DataItem("AR_NO").ToString())%>'
                                                    ID="lbladvno" runat="server" />
                                                <input runat="server" type="hidden" id="hidrptarslno" value='<%#IIf(IsDBNull(Container.DataItem("AR_SLNO")), "", Container.DataItem("AR_SLNO").ToString())%>' />
                                            </td>
                                            <td>
                                                <asp:Label Text='<%#Format(Container.DataItem("ARD_DATE"), "dd/MM/yyyy hh:mm:ss tt")%>' ID="lbladvdate"
                                                    runat="server" />
                                            </td>
                                            <td>
                                                <asp:Label Text='<%#IIf(IsDBNull(Container.DataItem("ARC_DESCRIPTION")), "", Container.DataItem("ARC_DESCRIPTION").ToString())%>'
                                                    ID="lbladvdesc" runat="server" />
                                            </td>
                                            <td style="text-align: right">
                                                <asp:Label CssClass="advamntclass amtlb advamnt" Text='<%#IIf(IsDBNull(Container.DataItem("Balance")), "", Container.DataItem("Balance").ToString())%>'
                                                    ID="lbladvbal" runat="server" />
                                            </td>
                                            <td>
                                                
                                                <input runat="server" type="checkbox" id="chkadv" class="chkadvclass todisable" checked='<%#IIf(IsDBNull(Container.DataItem("DMC_SLNO")),"false","true")%>' />
                                            </td>
                                        </tr>
                                    </ItemTemplate>
                                    <FooterTemplate>
                                        </tbody> </table>
                                    </FooterTemplate>
                                </asp:Repeater>
                            </td>
                        </tr>
                    </table>
                </div>
                <div>
                    <input type="checkbox" runat="server" id="chkstaffcredit" style="margin: 6px" />
                    <label>
                        Staff Credit
                    </label>
                    <input type="text" runat="server" id="txtstaffcredit" readonly="readonly" />
                    <textarea id="txtremarks" runat="server" maxlength="200" cols="35" rows="2" style="width: 100%;
                                            resize: none;" class="todisable"></textarea>
                </div>
                <div>
                    <table>
                        <tr>
                            <td>
                                <div style="float: left; width: 200px">
                                    <input type="text" runat="server" id="claimno" name="claimno" maxlength="30" />
                                </div>
                                <div style="float: right; margin-top: 5%">
                                    <label id="lbltotleft" runat="server" class="toplblvalred" style="float: left; margin-right: 10px">
                                        Total</label>
                                    <label id="lbltotleftval" runat="server" style="float: left; margin-right: 5px" class="toplblvalred amtlbl">
                                        0.00</label>
                                    <br />
                                    <label id="lblCreditLimit" runat="server" class="toplblvalred" style="float: left;
                                        margin-right: 10px; color: Black;">
                                    </label>
                                    <label id="lblCreditLimitVal" runat="server" class="toplblvalred" style="float: left;
                                        margin-right: 10px; color: Black;">
                                    </label>
                                </div>
                            </td>
                            <td>
                                <label id="lbltotright" runat="server" class="toplblvalred" style="margin-left: 50%">
                                    Total</label>
                                <label id="lbltotrightval" runat="server" style="float: right; margin-right: 1%"
                                    class="toplblvalred amtlbl">
                                    0.00</label><br />
                                <label id="lbltotAdv" runat="server" class="toplbl" style="margin-left: 50%">
                                    Settled Advance</label>
                                <label id="lbltotAdvVal" runat="server" style="float: right; margin-right: 1%" class="toplbl amtlbl">
                                    0.00</label>
                            </td>
                        </tr>
                    </table>
                </div>
                <div style="clear: both">
                    <label id="botlblbillamt" runat="server" class="toplbl">
                                Bill Amount:</label>
                            <label id="botlblbillamtval" runat="server" style="float: right;"
                                class="toplblvalred amtlbl">
                                0.00</label>
                </div>
                <div style="clear: both">
                    <label id="botlblcusamt" runat="server" class="toplbl">
                                Customer:</label>
                            <label id="botlblcusamtval" runat="server" style="float: right;"
                                class="toplblvalred amtlbl">
                                0.00</label>
                </div>
                <div style="clear: both">
                    <label id="botlbladvamt" runat="server" class="toplbl">
                                Patient Advance:</label>
                            <label id="botlbladvamtval" runat="server" style="float: right;"
                                class="toplblvalred amtlbl">
                                0.00</label>
                </div>
                <div style="clear: both">
                    <label id="botlblpatpayamt" runat="server" class="toplbl">
                                Patient Payable:</label>
                            <label id="botlblpatpayamtval" runat="server" style="float: right;"
                                class="toplblvalred amtlbl">
                                0.00</label>
                </div>
                <div id="divpaymnt" style="margin-top: 10px">
                    <asp:Button ID="BtnSave" runat="server" CssClass="NewButton" AccessKey="S" Style="height: 30px; width: 100px;
                        margin-right: 10px; float: right" Text="Save[Alt+S]" UseSubmitBehavior="false" OnClientClick="return SaveAlloc();" />
                    <input type="button" id="BtnCancel" class="NewButton" style="width: 100px; height: 30px;
                        display: none; margin-right: 10px; float: right" value="Delete" />
                    <input type="button" id="btnClearData" runat="server" accesskey="C" class="NewButton"
                        style="width: 100px; height: 30px;
                        display: none; margin-right: 10px; float: right;"
                        value="Clear [Alt+C]" visible="false" />
                    
                    <input type="button" id="BtnSearch" runat="server" class="NewButton" accesskey="R"
                        style="width: 100px; height: 30px;
                        margin-right: 10px; float: right" value="Search [Alt+R]" />
                </div>
                <div id="divEmployeeDetails">
                    <div id="divSearchTitle">
                    </div>
                    <div id="divEmpDetails">
                        <div class="AppDetails">
                            <table>
                                <tr>
                                    <td style="width: 13%">
                                        <label runat="server" id="lblstaffcom">
                                        </label>
                                        <span style="color: Red;"></span>
                                        <div style="float: left; width: 11%;">
                                            Employee Code
                                        </div>
                                    </td>
                                    <td style="width: 23%">
                                        <input runat="server" type="text" id="txtstaffcode" class="todisable" />
                                    </td>
                                    <td style="width: 13%">
                                        Age
                                    </td>
                                    <td style="width: 23%">
                                        <input runat="server" type="text" id="txtage" readonly="readonly" />
                                    </td>
                                    <td style="width: 13%">
                                        Employee Name
                                    </td>
                                    <td style="width: 23%">
                                        <input type="text" runat="server" id="txtstaffname" readonly="readonly" />
                                </td>
                                <td>
                                    D O J
                                </td>
                                <td>
                                    <input type="text" runat="server" id="txtstaffdoj" readonly="readonly" />
                                    </td>
                                </tr>
                                <tr>
                                    <td style="width: 13%">
                                        Designation
                                    </td>
                                    <td style="width: 23%">
                                        <input type="text" runat="server" id="txtstaffdsgnatn" readonly="readonly" style="width: 98%" />
                                    </td>
                                    <td style="width: 13%">
                                        Department
                                    </td>
                                    <td style="width: 23%">
                                        <input type="text" runat="server" id="txtstaffdprtmnt" readonly="readonly" style="width: 98%" />
                                    </td>
                                </tr>
                            </table>
                        </div>
                        <div id="divstaffDetails">
                            <table>
                                <tbody>
                                    <tr>
                                        <td style="width: 15%; padding-left: 5px">
                                            Employee
                                        </td>
                                        <td style="width: 28%">
                                        </td>
                                        <td style="width: 51%">
                                            <table style="width: 100%">
                                                <tbody>
                                                    <tr>
                                                        <td style="width: 17%; padding-left: 5px">
                                                            Employee Code
                                                        </td>
                                                        <td style="width: 59%">
                                                            <asp:TextBox runat="server" ID="txtempcode" Style="margin-right: 5px;"></asp:TextBox>
                                                            <asp:TextBox runat="server" ID="txtemployeename" Style="width: 79%;"></asp:TextBox>
                                                        </td>
                                                        <td style="width: 23%;">
                                                            <button id="btsearch" runat="server" type="button" title="Search" style="width: 100px;
                                                                height: 30px; margin-right: 2px;" class="NewButton">
                                                                Search</button>
                                                            <button id="btnclear" runat="server" accesskey="C" style="width: 100px; height: 30px;
                                                                display: none;" type="button" title="Clear" class="NewButton">
                                                                Clear[Alt+C]</button>
                                                        </td>
                                                    </tr>
                                                </tbody>
                                            </table>
                                        </td>
                                    </tr>
                                </tbody>
                            </table>
                        </div>
                    </div>
                </div>
            </ContentTemplate>
        </asp:UpdatePanel>
    </div>
    <!--SummaryDiv"-->
    <div id="divCancel" style="height: auto; display: none;">
        <asp:Label runat="server" ID="lblCanctext" Text="Reason for cancellation :" Font-Bold="true" />
        <textarea id="txtCancelRemarks" runat="server" class="AppSearchText Mandatory" placeholder=""
            rows="10" maxlength="250" style="margin: 5px; width: 90%; height: 80px;"></textarea>
        <input type="hidden" id="Hidden1" runat="server" value="" />
    </div>
    </form>
</body>
</html>
