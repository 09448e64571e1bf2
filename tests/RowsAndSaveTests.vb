''' <summary>
''' Drives the allocation grid and the save. Adding a footer customer appends a numbered row, and
''' deleting a row renumbers the rest from one. A save writes the credit rows, a patient-payable
''' row, the bill totals and the ticked advance; it then refuses a second save and hides the bill
''' from search. Other tests check refusals: duplicate, zero, missing or excess-credit rows, a bill
''' locked after opening, and a first amount above the bill. The last test shows that two pages
''' previewing the same number save under different ones.
''' </summary>
Public Class RowsAndSaveTests
    Private ReadOnly _user As Browser = Browser.SignedIn()

    ' Opens the bill and adds a row for another customer through the footer.
    Private Function WithSecondRow(bill As Bill, firstAmount As String, amount As String) As WebPage
        Dim page = _user.OpenPending(bill)
        Dim other = bill.AddCustomer("Other")
        ' The same postback sets the first row's amount to firstAmount and adds the new customer
        ' row with amount.
        Return _user.AddRow(page, other, other, amount, page.Rows("rpttxtamnt")(0), firstAmount)
    End Function

    Private Shared Function Values(page As WebPage, id As String) As String()
        Return page.Rows(id).Select(Function(n) page.Fields(n)).ToArray()
    End Function

    <Fact>
    Public Sub AddRowPutsTheFooterCustomerInANewNumberedRow()
        Dim bill As New Bill(1000)
        Dim page = WithSecondRow(bill, "600", "400")
        Assert.Equal({bill.CuCode, "Other" + bill.Key}, Values(page, "hidcust"))
        Assert.Equal({"600", "400"}, Values(page, "rpttxtamnt"))
        Assert.Equal({"1", "2"}, page.Labels("lblsl"))
    End Sub

    <Fact>
    Public Sub DeleteRowRemovesTheRowAndNumbersTheRestFromOne()
        Dim bill As New Bill(1000)
        Dim page = WithSecondRow(bill, "600", "400")
        ' Swapping hidcust for imgDelete in the first row's id gives that row's delete button.
        page = _user.Click(page, page.Rows("hidcust")(0).Replace("hidcust", "imgDelete"))
        Assert.Equal({"Other" + bill.Key}, Values(page, "hidcust"))
        Assert.Equal({"1"}, page.Labels("lblsl"))
    End Sub

    <Fact>
    Public Sub SaveWritesTheRowsTheBillAndTheAdvance()
        Dim bill As New Bill(1000)
        Dim advance = bill.AddAdvance(200)
        bill.AddAdvance(50)
        Dim number = NextAllocNo()
        Dim page = WithSecondRow(bill, "500", "200")
        ' Ticks only the first advance, the one of 200.
        page.Fields(page.Rows("chkadv")(0)) = "on"
        Dim saved = _user.Save(page)
        Assert.True(saved.Has("ShowError('Info','Saved Successfully. Allocation No: " + number + "')"))
        Assert.True(saved.Has("showconfirmrecp();"))
        ' Posting the same page again reaches the duplicate check inside the save.
        Assert.True(_user.Save(page).Has("ShowError('Warning','Allocation already saved for this bill')"))
        Assert.Equal(number, Exec("SELECT string_agg(DISTINCT dp_no, ',') FROM payeealloc WHERE dmc_slno = @k", "k", bill.Key))
        ' Traced: bill 1000, credits 500 and 200 as R rows, advance 200; the patient row (C, no
        ' customer) is payable 1000 − 700 − 200 = 100.
        Assert.Equal("R:" + bill.CuCode + ":500:0 R:Other" + bill.Key + ":200:0 C::0:100",
                     Exec("SELECT string_agg(dmc_cacr || ':' || COALESCE(cu_code, '') || ':' || dpn_credit::float || ':' || dpn_ptpayable::float, ' ' " &
                          "ORDER BY dpn_rowslno) FROM payeealloc WHERE dmc_slno = @k AND dp_no = @n", "k", bill.Key, "n", number))
        ' Bill totals: credit 500 + 200 = 700, payable 100, advance 200, marked R, claim number
        ' kept.
        Assert.Equal("700:100:200:R:CLM" + bill.Key, Exec("SELECT dmn_credit::float || ':' || dmn_ptpayable::float || ':' || " &
                     "dmn_advancech::float || ':' || dmc_cacr || ':' || dmc_insclaim FROM dischargebill WHERE dmc_slno = @k", "k", bill.Key))
        ' Only the ticked advance is linked; the one of 50 is not.
        Assert.Equal(advance + ":1", Exec("SELECT min(ar_slno) || ':' || count(*) FROM advanceadjust WHERE dmc_slno = @k AND oac_cancel IS NULL", "k", bill.Key))

        Dim search = _user.Open("Disbillpayeealloc.aspx")
        search = _user.PostBack(search, "BtntxtclickServr", "toptxtbillval", bill.DmNo, "toptxtbilldateval", bill.Prepared.ToString("dd/MM/yyyy"))
        ' The search mode leaves out bills that already have an allocation.
        Assert.True(search.Has("ShowError('Warning','No Bill Found')"))
    End Sub

    <Fact>
    Public Sub AddRowRefusesADuplicateAZeroAmountNoCustomerAndTooMuchCredit()
        Dim bill As New Bill(1000)
        Dim page = _user.OpenPending(bill)
        Dim add = Function(customer As String, amount As String, firstAmount As String) _
            _user.AddRow(page, customer, customer, amount, page.Rows("rpttxtamnt")(0), firstAmount)
        Dim other = bill.AddCustomer("Other")
        Assert.True(add(bill.CuCode, "10", "500").Has("ShowError('Warning','Customer already exists')"))
        Assert.True(add(other, "0", "500").Has("ShowError('Warning','Customer amount cannot be zero')"))
        Assert.True(add("", "10", "500").Has("ShowError('Warning','Select a customer')"))
        ' Adding 0.01 to a first row of 1000 exceeds the 1000 bill, so the row is refused and a
        ' single row remains.
        Dim over = add(other, "0.01", "1000")
        Assert.True(over.Has("ShowError('Warning','Credit amount cannot be greater than bill amount')"))
        Assert.Single(over.Rows("hidcust"))
    End Sub

    <Fact>
    Public Sub BillHeldByAnotherUserIsNotSaved()
        Dim bill As New Bill(1000)
        Dim page = _user.OpenPending(bill)
        ' The lock is added after the page was opened, so the save has to check it again.
        Exec("INSERT INTO billlock VALUES (@k, 'ADMIN', 'WS-7', 'nurse')", "k", bill.Key)
        Assert.True(_user.Save(page).Has("ShowError('Warning','Bill opened in another system in edit mode')"))
        Assert.Null(bill.Saved("dp_no"))
    End Sub

    <Fact>
    Public Sub CreditAboveTheBillAmountIsRefusedAtSave()
        Dim bill As New Bill(1000)
        Dim page = _user.OpenPending(bill)
        page.Fields(page.Rows("rpttxtamnt")(0)) = "1000.01"
        Assert.True(_user.Save(page).Has("ShowError('Warning','Credit amount cannot be greater than bill amount')"))
        Assert.Null(bill.Saved("dp_no"))
    End Sub

    <Fact>
    Public Sub TwoSavesOpenedAtOnceGetDifferentNumbers()
        Dim first As New Bill(300), second As New Bill(400)
        Dim firstPage = _user.OpenPending(first)
        Dim secondPage = Browser.SignedIn().OpenPending(second)
        ' Both pages preview the same number because it is read outside any lock.
        Assert.Equal(firstPage.Text("toplblallocval"), secondPage.Text("toplblallocval"))
        _user.Save(firstPage)
        Browser.SignedIn().Save(secondPage)
        Assert.NotNull(first.Saved("dp_no"))
        ' The save takes its number under the table lock, so the second save gets the next one.
        Assert.NotEqual(first.Saved("dp_no"), second.Saved("dp_no"))
    End Sub
End Class
