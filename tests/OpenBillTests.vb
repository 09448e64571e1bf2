''' <summary>
''' Opens bills through the page and checks what it fills in. A pending bill shows its number, date,
''' patient and amount with tax, the insurer as the only customer row, its advances unticked, and
''' the credit limit. The tests also cover finding a bill by number and preparation day, the "No
''' Bill Found" warning for an unknown serial, and the warning and cleared page when a lock row
''' exists. The last test shows that ipc_alloc_defadvsel 'Y' ticks every advance.
''' </summary>
Public Class OpenBillTests
    <Fact>
    Public Sub PendingBillOpensWithAmountCustomerAdvancesAndCreditLimit()
        Dim bill As New Bill(1000, taxCh:=50)
        bill.AddAdvance(200)
        bill.AddAdvance(300)
        Dim page = Browser.SignedIn().OpenPending(bill)
        Assert.Equal(bill.DmNo, page.Value("toptxtbillval"))
        Assert.Equal(bill.Prepared.ToString("dd/MM/yyyy"), page.Value("toptxtbilldateval"))
        Assert.Equal(bill.Key, page.Text("toplblpatientval"))
        Assert.Equal("Patient " + bill.Key, page.Text("toplblnameval"))
        ' A bill of 1000 plus charged tax of 50 shows as 1050.00.
        Assert.Equal("1050.00", page.Text("toplblbillamntval"))
        Assert.Equal({"Insurer " + bill.Key}, page.Rows("txtcust").Select(Function(n) page.Fields(n)))
        ' For this bill the insurer's row carries the full 1050.
        Assert.Equal("1050", Decimal.Parse(page.Fields(page.Rows("rpttxtamnt")(0))).ToString("0"))
        Assert.Equal("HI" + bill.Key, page.Value("hidHospInsSlno"))
        Assert.Equal("CLM" + bill.Key, page.Value("claimno"))
        Assert.Equal(2, page.Rows("chkadv").Count)
        ' Both advances get rows, but none posts a checked field, so none is ticked by default.
        Assert.Empty(page.Rows("chkadv").Where(Function(n) page.Fields.ContainsKey(n)))
        Assert.Equal("Available Credit Limit :", page.Text("lblCreditLimit"))
        Assert.Equal("7000", page.Text("lblCreditLimitVal"))
    End Sub

    <Fact>
    Public Sub BillIsFoundByItsNumberAndDate()
        Dim bill As New Bill(800, finalCredit:=650)
        Dim user = Browser.SignedIn()
        Dim page = user.Open("Disbillpayeealloc.aspx")
        ' The search postback sends the number as plain digits along with the preparation day.
        page = user.PostBack(page, "BtntxtclickServr", "toptxtbillval", CInt(bill.DmNo).ToString(),
                                "toptxtbilldateval", bill.Prepared.ToString("dd/MM/yyyy"))
        Assert.Equal(bill.Key, page.Value("hiddmcslno"))
        Assert.Equal("800.00", page.Text("toplblbillamntval"))
        Assert.Equal({"Insurer " + bill.Key}, page.Rows("txtcust").Select(Function(n) page.Fields(n)))
        ' With a final credit of 650, the row carries 650 rather than the bill amount of 800.
        Assert.Equal("650", Decimal.Parse(page.Fields(page.Rows("rpttxtamnt")(0))).ToString("0"))
    End Sub

    <Fact>
    Public Sub UnknownBillShowsNoBillFound()
        Dim page = Browser.SignedIn().Open("Disbillpayeealloc.aspx?from=pending&dmcslno=NOSUCHBILL")
        Assert.True(page.Has("ShowError('Warning','No Bill Found')"))
    End Sub

    <Fact>
    Public Sub BillHeldByAnotherUserWarnsAndClears()
        Dim bill As New Bill(500)
        Exec("INSERT INTO billlock VALUES (@k, 'ADMIN', 'WS-7', 'nurse')", "k", bill.Key)
        Dim page = Browser.SignedIn().OpenPending(bill)
        Assert.True(page.Has("ShowError('Warning','Bill edting not completed by Administrator, Machine : WS-7')"))
        ' The bill number box goes back to 000000 and no customer rows remain.
        Assert.Equal("000000", page.Value("toptxtbillval"))
        Assert.Empty(page.Rows("txtcust"))
    End Sub

    <Fact>
    Public Sub DefaultAdvanceSelectionTicksEveryAdvance()
        Dim bill As New Bill(500)
        bill.AddAdvance(100)
        bill.AddAdvance(150)
        Exec("UPDATE ipparam SET ipc_alloc_defadvsel = 'Y' WHERE mh_code = 'H1'")
        Try
            Dim page = Browser.SignedIn().OpenPending(bill)
            Assert.Equal(2, page.Rows("chkadv").Where(Function(n) page.Fields.ContainsKey(n)).Count())
        Finally
            ' Restored in Finally so that a failed assertion does not leave later tests with every
            ' advance ticked.
            Exec("UPDATE ipparam SET ipc_alloc_defadvsel = 'N' WHERE mh_code = 'H1'")
        End Try
    End Sub
End Class
