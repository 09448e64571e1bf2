''' <summary>
''' Tests the page methods that look up an employee, and the staff-credit row of the discharge-bill
''' payee allocation page, against one employee the constructor inserts under a fresh alias. xUnit
''' builds a new instance for each test, so each test gets its own signed-in browser and its own
''' company, designation, department and employee rows. Lookups go through CallMethod and compare
''' fields of the answer's "d". The page tests build a pending page with a staff row through
''' WithStaffRow, then either save it or delete that row.
''' </summary>
Public Class StaffCreditTests
    Private ReadOnly _user As Browser = Browser.SignedIn()
    Private ReadOnly _alias As String = "E" + Guid.NewGuid().ToString("N").Substring(0, 8).ToUpper()

    Public Sub New()
        ' The date of birth is 40 years and 10 days back, so the tests expect an age of 40
        ' whatever today's date is; the join date 2015-06-01 is expected back as 01/06/2015.
        Exec("INSERT INTO company VALUES (@a, 'Company ' || @a); INSERT INTO designation VALUES (@a, 'Nurse');" &
             "INSERT INTO department VALUES (@a, 'Surgery');" &
             "INSERT INTO employmast VALUES ('EM' || @a, @a, 'Asha ' || @a, @dob, '2015-06-01', @a, @a, @a)",
             "a", _alias, "dob", Date.Today.AddYears(-40).AddDays(-10))
    End Sub

    <Fact>
    Public Sub StaffcreditAnswersTheEmployeeOrWhatIsWrong()
        Dim staff = _user.CallMethod("Staffcredit", "alias", _alias)
        Assert.Equal("True", staff("success"))
        Assert.Equal("Asha " + _alias, staff("stname"))
        Assert.Equal("Nurse|Surgery|40|Company " + _alias + "|01/06/2015",
                     String.Join("|", staff("stdesignation"), staff("stdepartment"), staff("stage"), staff("stcompany"), staff("stdoj")))
        ' For an unknown alias or an empty one, "success" carries the message in place of "True".
        Assert.Equal("No such staff", _user.CallMethod("Staffcredit", "alias", "NO" + _alias)("success"))
        Assert.Equal("Enter a staff code", _user.CallMethod("Staffcredit", "alias", "")("success"))
    End Sub

    <Fact>
    Public Sub EmployeeSearchListsTheEmployeesByCodeAndName()
        ' The code is sent lower-case and the name as the fragment "sha" of "Asha ...", so the
        ' test expects a match on the code whatever its case and on part of the name.
        Dim found = _user.CallMethod("EmployeeSearch", "empcode", _alias.ToLower(), "empname", "sha")
        Assert.Equal("True", found("success"))
        Assert.Contains("<td class='TAL'>" + _alias + "</td>", found("emplist"))
        Dim none = _user.CallMethod("EmployeeSearch", "empcode", _alias, "empname", "Nobody")
        Assert.Equal("False", none("success"))
        Assert.Contains("Employee not Found", none("emplist"))
    End Sub

    <Fact>
    Public Sub GetEmployeedetailsAnswersTheEmployeeOrZero()
        Dim details = _user.CallMethod("GetEmployeedetails", "emcalias", _alias)
        Assert.Equal("EM" + _alias + "|" + _alias + "|Asha " + _alias + "|40|01/06/2015|Nurse|Surgery",
                     String.Join("|", details("empcode"), details("emcalias"), details("name"), details("age"), details("doj"),
                                 details("designation"), details("department")))
        ' An unknown alias comes back with emcalias "0" in place of an error text.
        Assert.Equal("0", _user.CallMethod("GetEmployeedetails", "emcalias", "NO" + _alias)("emcalias"))
    End Sub

    Private Function WithStaffRow(bill As Bill) As WebPage
        Dim page = _user.OpenPending(bill)
        ' Adds a STAFF row of 300 with staff credit ticked for the alias, and sets the first row
        ' to 700, so the two rows make 700 + 300 = 1000, the net of the bills the callers make.
        Return _user.AddRow(page, "Staff Credit", "STAFF", "300", "chkstaffcredit", "on", "txtstaffcredit", _alias, page.Rows("rpttxtamnt")(0), "700")
    End Function

    <Fact>
    Public Sub SaveOnStaffCreditStoresTheEmployeeOnTheStaffRow()
        Dim bill As New Bill(1000)
        _user.Save(WithStaffRow(bill))
        ' Only the STAFF row is stored with dpc_staffcredit 'Y' and the alias as its employee; the
        ' bill customer's row keeps 'N'.
        Assert.Equal("Y:" + _alias, Exec("SELECT dpc_staffcredit || ':' || dpc_empcode FROM payeealloc WHERE dmc_slno = @k AND cu_code = 'STAFF'", "k", bill.Key))
        Assert.Equal("N", Exec("SELECT dpc_staffcredit FROM payeealloc WHERE dmc_slno = @k AND cu_code = @c", "k", bill.Key, "c", bill.CuCode))
    End Sub

    <Fact>
    Public Sub RemovingTheStaffRowUnticksStaffCredit()
        Dim page = WithStaffRow(New Bill(1000))
        Assert.True(page.Fields.ContainsKey("chkstaffcredit"))
        ' The second repeater row is the staff row, and its delete image has the same name as its
        ' hidcust field with that part replaced by imgDelete.
        page = _user.Click(page, page.Rows("hidcust")(1).Replace("hidcust", "imgDelete"))
        Assert.False(page.Fields.ContainsKey("chkstaffcredit"))
        Assert.True(page.Has("clearstaffcredit();"))
    End Sub
End Class
