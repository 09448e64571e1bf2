' Drives the running site over HTTP as a browser does, and puts in the rows a test needs.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Db
    Private ReadOnly ConnectionString As String = If(Environment.GetEnvironmentVariable("TEST_DB"),
        "Host=127.0.0.1;Database=hospital;Username=hospital;Password=hospital")

    ' Runs the SQL; returns the first value as text, Nothing for no row or NULL.
    Public Function Exec(sql As String, ParamArray args() As Object) As String
        Using conn As New NpgsqlConnection(ConnectionString)
            conn.Open()
            Using cmd As New NpgsqlCommand(sql, conn)
                For i = 0 To args.Length - 2 Step 2
                    cmd.Parameters.AddWithValue(CStr(args(i)), If(args(i + 1), DBNull.Value))
                Next
                Dim result = cmd.ExecuteScalar()
                Return If(result Is Nothing OrElse IsDBNull(result), Nothing, result.ToString())
            End Using
        End Using
    End Function

    Public Function NextAllocNo() As String
        Return Exec("SELECT lpad((COALESCE(MAX(dp_no::int), 0) + 1)::text, 6, '0') FROM payeealloc WHERE mh_code = 'H1'")
    End Function
End Module

' A pending discharge bill with its patient, customer (credit limit 5000, insurance 3000 less 1000 used) and admission.
Public Class Bill
    Public ReadOnly Key As String = "T" + Guid.NewGuid().ToString("N").Substring(0, 10)
    Public ReadOnly DmNo As String = Random.Shared.Next(1, 999999).ToString("000000")
    Public ReadOnly Prepared As Date = New Date(2001, 1, 1).AddDays(Random.Shared.Next(0, 9000)).AddHours(15.5)
    Public ReadOnly Property CuCode As String
        Get
            Return "CU" + Key
        End Get
    End Property

    Public Sub New(net As Decimal, Optional taxCh As Decimal = 0, Optional finalCredit As Decimal = 0)
        Exec("INSERT INTO patient VALUES (@k, 'Patient ' || @k); INSERT INTO customer VALUES ('CU' || @k, 'Insurer ' || @k, 5000);" &
             "INSERT INTO hospinsurance VALUES ('HI' || @k, 3000, 1000);" &
             "INSERT INTO admission VALUES ('IP' || @k, @k, 'CU' || @k, 'HI' || @k, 'CLM' || @k);" &
             "INSERT INTO dischargebill (dmc_slno, dm_no, mh_code, ip_no, dmd_prepareddt, dmn_netamt, dmn_salestaxch, dmn_finalcredit) " &
             "VALUES (@k, @dmno, 'H1', 'IP' || @k, @prep, @net, @tax, @final)",
             "k", Key, "dmno", DmNo, "prep", Prepared, "net", net, "tax", taxCh, "final", finalCredit)
    End Sub

    Public Function AddAdvance(amount As Decimal) As String
        Dim slno = "AR" + Guid.NewGuid().ToString("N").Substring(0, 10)
        Exec("INSERT INTO advance VALUES (@ar, @ar, 'H1', @k, 'IP' || @k, now(), 'Advance', @amount)", "ar", slno, "k", Key, "amount", amount)
        Return slno
    End Function

    Public Function AddCustomer(name As String) As String
        Exec("INSERT INTO customer VALUES (@c, @c, 0)", "c", name + Key)
        Return name + Key
    End Function

    Public Function Saved(column As String) As String
        Return Exec($"SELECT {column} FROM payeealloc WHERE dmc_slno = @k ORDER BY dpn_rowslno LIMIT 1", "k", Key)
    End Function

    Public Function Column(name As String) As String
        Return Exec($"SELECT {name} FROM dischargebill WHERE dmc_slno = @k", "k", Key)
    End Function
End Class

' A page as the browser holds it: its HTML and the fields its form would post.
Public Class WebPage
    Public ReadOnly Url As String
    Public ReadOnly Html As String
    Public ReadOnly Fields As New Dictionary(Of String, String)
    Private ReadOnly Inputs As New Dictionary(Of String, String)

    Public Sub New(url As String, html As String)
        Me.Url = url
        Me.Html = html
        For Each tag As Match In Regex.Matches(html, "<input\b[^>]*>")
            Dim name = Attr(tag.Value, "name"), type = If(Attr(tag.Value, "type"), "text")
            If name Is Nothing OrElse type = "image" OrElse type = "button" OrElse type = "submit" Then Continue For
            If type = "checkbox" AndAlso Not tag.Value.Contains(" checked=") Then Continue For
            Inputs(name) = If(Attr(tag.Value, "value"), If(type = "checkbox", "on", ""))
            If Not tag.Value.Contains(" disabled=") Then Fields(name) = Inputs(name)
        Next
        For Each area As Match In Regex.Matches(html, "<textarea\b[^>]*name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            Fields(area.Groups(1).Value) = WebUtility.HtmlDecode(area.Groups(2).Value)
        Next
    End Sub

    Private Shared Function Attr(tag As String, name As String) As String
        Dim m = Regex.Match(tag, "\s" + name + "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    ' The form name of a control, given its ID (the first one, or the one in a repeater row).
    Public Function Name(id As String) As String
        Return Regex.Matches(Html, "name=""([^""]*)""").Select(Function(m) WebUtility.HtmlDecode(m.Groups(1).Value)) _
            .First(Function(k) k = id OrElse k.EndsWith("$" + id))
    End Function

    ' The value of an input, disabled or not.
    Public Function Value(id As String) As String
        Return Inputs(Name(id))
    End Function

    ' The text of the element with that client ID.
    Public Function Text(id As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(Html, "id=""" + id + """[^>]*>([^<]*)<").Groups(1).Value).Trim()
    End Function

    Public Function Has(script As String) As Boolean
        Return Html.Contains(script)
    End Function

    ' Names of the controls with that ID in every repeater row, in order.
    Public Function Rows(id As String) As List(Of String)
        Return Regex.Matches(Html, "name=""(rptList\d\$ctl\d+\$" + id + ")""").Select(Function(m) m.Groups(1).Value).ToList()
    End Function

    ' Texts of the labels with that ID in every repeater row, in order.
    Public Function Labels(id As String) As String()
        Return Regex.Matches(Html, "id=""rptList\d_ctl\d+_" + id + "(_\d+)?""[^>]*>([^<]*)<").Select(Function(m) WebUtility.HtmlDecode(m.Groups(2).Value).Trim()).ToArray()
    End Function

    ' Works out the totals into the hidden fields, as the page's script does before a postback.
    Public Sub SetTotals()
        Dim left = Rows("rpttxtamnt").Sum(Function(n) Decimal.Parse(Fields(n)))
        Dim ticks = Rows("chkadv"), balances = Labels("lbladvbal")
        Dim advance = Enumerable.Range(0, ticks.Count).Where(Function(i) Fields.ContainsKey(ticks(i))).Sum(Function(i) Decimal.Parse(balances(i)))
        Dim payable = Decimal.Parse(Fields("hdntotlblAmnval")) - left - advance
        Fields("hidlbltotleftval") = left.ToString()
        Fields("hidlbltotAdvVal") = advance.ToString()
        Fields("hidtoplblpatpayval") = payable.ToString()
    End Sub
End Class

Public Class Browser
    Public Shared ReadOnly Site As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080/")
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri(Site)}

    Public Shared Function SignedIn(Optional user As String = "ADMIN") As Browser
        Dim b As New Browser
        b.Open("Login.aspx?user=" + user)
        Return b
    End Function

    Public Function Open(path As String) As WebPage
        Dim response = _client.GetAsync(path).Result
        Return New WebPage(response.RequestMessage.RequestUri.ToString(), response.Content.ReadAsStringAsync().Result)
    End Function

    Public Function OpenPending(bill As Bill) As WebPage
        Return Open("Disbillpayeealloc.aspx?from=pending&dmcslno=" + bill.Key)
    End Function

    ' Saves as the Save button does: the script works out the totals, then posts BtnsevrSave.
    Public Function Save(page As WebPage, ParamArray changes() As String) As WebPage
        page.SetTotals()
        Return PostBack(page, "BtnsevrSave", changes)
    End Function

    ' Posts the page back as __doPostBack(target) would, with the fields changed (Nothing unticks a box).
    Public Function PostBack(page As WebPage, target As String, ParamArray changes() As String) As WebPage
        Dim fields As New Dictionary(Of String, String)(page.Fields)
        fields("__EVENTTARGET") = target
        fields("__EVENTARGUMENT") = ""
        For i = 0 To changes.Length - 2 Step 2
            If changes(i + 1) Is Nothing Then fields.Remove(changes(i)) Else fields(changes(i)) = changes(i + 1)
        Next
        Dim response = _client.PostAsync(page.Url, New FormUrlEncodedContent(fields)).Result
        Return New WebPage(page.Url, response.Content.ReadAsStringAsync().Result)
    End Function

    ' Clicks an image button of the page.
    Public Function Click(page As WebPage, name As String, ParamArray changes() As String) As WebPage
        Return PostBack(page, "", changes.Concat({name + ".x", "1", name + ".y", "1"}).ToArray())
    End Function

    ' Adds a row as the footer's OK image does, with the footer's customer and amount.
    Public Function AddRow(page As WebPage, name As String, code As String, amount As String, ParamArray changes() As String) As WebPage
        Return Click(page, page.Name("imgAdd"), changes.Concat({page.Name("txtcustfoot"), name, page.Name("hidcustfoot"), code,
                                                               page.Name("rpttxtamntfoot"), amount}).ToArray())
    End Function

    ' Calls a page method with {"paramData": {...}} and returns its answer's "d".
    Public Function CallMethod(method As String, ParamArray pairs() As String) As Dictionary(Of String, String)
        Dim param As New Dictionary(Of String, String)
        For i = 0 To pairs.Length - 2 Step 2
            param(pairs(i)) = pairs(i + 1)
        Next
        Dim body = JsonSerializer.Serialize(New With {.paramData = param})
        Dim response = _client.PostAsync("Disbillpayeealloc.aspx/" + method, New StringContent(body, Text.Encoding.UTF8, "application/json")).Result
        Dim json = JsonDocument.Parse(response.Content.ReadAsStringAsync().Result)
        Return json.RootElement.GetProperty("d").EnumerateObject().ToDictionary(Function(p) p.Name, Function(p) p.Value.GetString())
    End Function
End Class
