''' <summary>
''' A signed-in user opening a blank allocation page sees today's date, the next allocation number
''' and serial, the staff-credit code, the decimal count, and no customer or advance rows. A request
''' without sign-in is sent to the login page with a ReturnUrl.
''' </summary>
Public Class NewAllocationTests
    <Fact>
    Public Sub SignedInPageShowsTodayAndTheNextAllocationNumber()
        ' Uses the same rule as GetDPCSLNO, for hospital H1 and the current calendar year.
        Dim expectedSerial = Exec("SELECT (COALESCE(MAX(dpc_slno::int), 0) + 1)::text FROM payeealloc WHERE mh_code = 'H1' " &
                                  "AND date_part('year', dpd_eddate) = date_part('year', now())")
        Dim page = Browser.SignedIn().Open("Disbillpayeealloc.aspx")
        Dim today = Date.Today.ToString("dd/MM/yyyy")
        Assert.Equal(today, page.Text("toplbldateval"))
        Assert.Equal(today, page.Value("toptxtbilldateval"))
        Assert.Equal(NextAllocNo(), page.Text("toplblallocval"))
        Assert.Equal(expectedSerial, page.Value("hiddpcslno"))
        Assert.Equal("STAFF", page.Value("hidopccrcode"))
        Assert.Equal("2", page.Value("hfDecimalCount"))
        Assert.Empty(page.Rows("txtcust"))
        Assert.Empty(page.Rows("chkadv"))
    End Sub

    <Fact>
    Public Sub RequestWithoutSignInIsSentToTheSignIn()
        Dim page = New Browser().Open("Disbillpayeealloc.aspx")
        Assert.Contains("/Login.aspx?ReturnUrl=", page.Url)
    End Sub
End Class
