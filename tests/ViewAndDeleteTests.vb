''' <summary>
''' Saves one allocation for each test through the pending page, then reopens it by number from the
''' search side to check the read-only view and the delete postback. The constructor's save is what
''' every test starts from: bill net 1000, customer row 600, one advance ticked, and a second
''' advance of 50 left unticked. Delete posts BtndeleteServr with a reason. The refusal tests first
''' change database flags or Web.config, then check the warning and that the allocation number is
''' still stored.
''' </summary>
Public Class ViewAndDeleteTests
    Private ReadOnly _user As Browser = Browser.SignedIn()
    Private ReadOnly _bill As New Bill(1000)
    ''' <summary>
    ''' Keeps the receipt number of the 200 advance so that the delete test can check its adjustment
    ''' is cancelled.
    ''' </summary>
    Private ReadOnly _advance As String = _bill.AddAdvance(200)
    Private ReadOnly _number As String

    ' Saves the bill through the page: its customer 600, the advance 200 ticked, the patient 200.
    Public Sub New()
        ' This advance stays unticked, so the saved page shows two advance rows with only the
        ' first ticked, and the pending page shows both again after a delete.
        _bill.AddAdvance(50)
        Dim page = _user.OpenPending(_bill)
        page.Fields(page.Rows("rpttxtamnt")(0)) = "600"
        ' Save runs SetTotals, so the patient's payable is the page total less 600 and the ticked
        ' advance's balance; the tests expect 200.
        page.Fields(page.Rows("chkadv")(0)) = "on"
        _user.Save(page, "txtremarks", "part insured")
        ' The allocation number is read from the first saved payeealloc row of the bill.
        _number = _bill.Saved("dp_no")
    End Sub

    Private Function OpenSaved(Optional user As Browser = Nothing) As WebPage
        ' from=search with dpno opens the saved allocation rather than the pending bill; a test
        ' may pass another signed-in browser to see it as a different user.
        Return If(user, _user).Open($"Disbillpayeealloc.aspx?from=search&dpno={_number}&dmcslno={_bill.Key}")
    End Function

    Private Function Delete(page As WebPage) As WebPage
        ' The reason holds an apostrophe, and the delete test expects it stored unchanged.
        Return _user.PostBack(page, "BtndeleteServr", "hidReason", "wrong payer's")
    End Function

    <Fact>
    Public Sub SavedAllocationOpensReadOnlyWithItsRowsPayableAndAdvance()
        Dim page = OpenSaved()
        Assert.Equal(_number, page.Text("toplblallocval"))
        ' Parsing and formatting with "0" compares the amount whatever number of decimals the page
        ' shows.
        Assert.Equal("200", Decimal.Parse(page.Text("toplblpatpayval")).ToString("0"))
        Assert.Equal({_bill.CuCode}, page.Rows("hidcust").Select(Function(n) page.Value(n)))
        Assert.Equal("600", Decimal.Parse(page.Value(page.Rows("rpttxtamnt")(0))).ToString("0"))
        Assert.Equal("part insured", page.Fields("txtremarks"))
        Assert.Equal({True, False}, page.Rows("chkadv").Select(Function(n) page.Fields.ContainsKey(n)))
        Assert.DoesNotContain("id=""BtnSave""", page.Html)
        Assert.True(page.Has("$('.todisable').attr('disabled','disabled');"))
        Assert.True(page.Has("$('#BtnCancel').show();"))
    End Sub

    <Fact>
    Public Sub DeletePutsTheBillBackToPendingAndFreesTheAdvance()
        Assert.True(Delete(OpenSaved()).Has("ShowError('Info','Deleted Successfully')"))
        Assert.Null(_bill.Saved("dp_no"))
        ' ::float turns stored amounts such as 0.00 into 0, so a cleared bill reads "0:0:0:" with
        ' an empty dmc_cacr.
        Assert.Equal("0:0:0:", Exec("SELECT dmn_credit::float || ':' || dmn_ptpayable::float || ':' || dmn_advancech::float || ':' || " &
                                    "COALESCE(dmc_cacr, '') FROM dischargebill WHERE dmc_slno = @k", "k", _bill.Key))
        Assert.Equal("Y", Exec("SELECT oac_cancel FROM advanceadjust WHERE ar_slno = @ar", "ar", _advance))
        Assert.Equal("wrong payer's:ADMIN", Exec("SELECT reason || ':' || us_code FROM payeeallocdel WHERE dmc_slno = @k AND dp_no = @n",
                                                 "k", _bill.Key, "n", _number))
        Dim pending = _user.OpenPending(_bill)
        Assert.Equal(2, pending.Rows("chkadv").Count)
    End Sub

    Private Sub AssertRefused(message As String)
        Assert.True(Delete(OpenSaved()).Has("ShowError('Warning','" + message + "')"))
        Assert.Equal(_number, _bill.Saved("dp_no"))
    End Sub

    <Fact>
    Public Sub DeleteIsRefusedWhenPostedToAccountsOrReceiptDone()
        Exec("UPDATE payeealloc SET dpc_faposted = 'Y' WHERE dmc_slno = @k", "k", _bill.Key)
        AssertRefused("Cannot delete this bill.FA posting had done")
        ' The posting flag is set back to 'N' before the amount received is set, so the second
        ' refusal cannot come from the first flag.
        Exec("UPDATE payeealloc SET dpc_faposted = 'N' WHERE dmc_slno = @k; UPDATE dischargebill SET dmn_recvd = 200 WHERE dmc_slno = @k", "k", _bill.Key)
        AssertRefused("Receipt entry done. Cannot be deleted")
    End Sub

    <Fact>
    Public Sub DeleteIsRefusedForAnAllocationOlderThanPayeeallocDeleteDays()
        ' Web.config is found four directories above the test output directory, and the whole text
        ' is kept so that the Finally block can write it back even when an assertion fails.
        Dim config = IO.Path.GetFullPath(IO.Path.Combine(AppContext.BaseDirectory, "../../../../src/Web.config"))
        Dim original = IO.File.ReadAllText(config)
        ' The bill is dated five days back and the limit is set to 3, so the allocation is two
        ' days past the limit.
        Exec("UPDATE dischargebill SET dmd_date = now() - interval '5 days' WHERE dmc_slno = @k", "k", _bill.Key)
        Try
            IO.File.WriteAllText(config, original.Replace("key=""PayeeallocDeleteDays"" value=""""", "key=""PayeeallocDeleteDays"" value=""3"""))
            Threading.Thread.Sleep(3000)
            ' A new browser signs in after the edited Web.config has been written and the three
            ' seconds have passed.
            Dim user = Browser.SignedIn()
            Assert.True(user.PostBack(OpenSaved(user), "BtndeleteServr", "hidReason", "late").Has("ShowError('Warning','Bills saved before 3 days cannot be deleted')"))
            Assert.Equal(_number, _bill.Saved("dp_no"))
        Finally
            IO.File.WriteAllText(config, original)
            Threading.Thread.Sleep(3000)
        End Try
    End Sub

    <Fact>
    Public Sub UserWithoutTheRightGetsNoDeleteButton()
        Dim clerk = "CLERK" + _bill.Key
        ' This user is inserted for this test only, and the test expects the Cancel button hidden
        ' for them.
        Exec("INSERT INTO users VALUES (@u, 'Clerk', 'H1', 'C1')", "u", clerk)
        Dim page = OpenSaved(Browser.SignedIn(clerk))
        Assert.True(page.Has("$('#BtnCancel').hide();"))
        Assert.False(page.Has("$('#BtnCancel').show();"))
    End Sub

    <Fact>
    Public Sub SubmittedClaimWarnsThatTheBillCannotBeDeleted()
        Exec("UPDATE dischargebill SET dmc_claimsubmitted = 'Y' WHERE dmc_slno = @k", "k", _bill.Key)
        Dim page = OpenSaved()
        Assert.True(page.Has("ShowError('Warning','Cannot delete this bill.Claim submission had started')"))
        ' The claim status also reaches the page in the hidden field hidClaimStatus.
        Assert.Equal("Y", page.Value("hidClaimStatus"))
    End Sub
End Class
