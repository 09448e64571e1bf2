Namespace Cylaza.Mediware.CAS.Core
    ' Discharge bills, their payee allocations and the staff-credit employees.
    Public Class BedShiftListBLL

        ' The bill with its patient, admission and main customer; dates as text that ConvertToDate reads back.
        Private Const BillSelect As String =
            "SELECT d.dmc_slno, d.dm_no, to_char(d.dmd_prepareddt, 'DD/MM/YYYY HH12:MI:SS AM') AS dmd_prepareddt, " &
            "to_char(d.dmd_date, 'DD/MM/YYYY HH12:MI:SS AM') AS dmd_date, p.pt_no, p.ptc_name AS ptname, d.ip_no, " &
            "d.dmn_netamt, d.dmn_salestaxch, d.dmn_salestaxcr, d.dmn_cessch, d.dmn_cesscr, d.dmn_finalcredit, d.dmn_recvd, " &
            "d.dmc_allocremarks, c.cu_code AS cucode, c.cuc_name AS cucname, a.hic_slno, a.ipc_insclaim " &
            "FROM dischargebill d JOIN admission a ON a.ip_no = d.ip_no JOIN patient p ON p.pt_no = a.pt_no " &
            "LEFT JOIN customer c ON c.cu_code = a.cu_code "

        ' Employees; callers add conditions on employmast.
        Private Const EmployeeSelect As String =
            "SELECT employmast.em_code, employmast.emc_alias, employmast.emc_name, " &
            "date_part('year', age(employmast.emd_dob))::int AS years, to_char(employmast.emd_doj, 'DD/MM/YYYY') AS emd_doj, " &
            "designation.dsc_desc, department.dpc_desc, company.coc_name FROM employmast " &
            "LEFT JOIN designation ON designation.ds_code = employmast.ds_code " &
            "LEFT JOIN department ON department.dp_code = employmast.dp_code " &
            "LEFT JOIN company ON company.co_code = employmast.co_code WHERE 1 = 1 "

        ''' <summary>
        ''' Next allocation number for a hospital: the largest dp_no read as an integer, plus one,
        ''' left-padded with zeros to six characters. For example, a largest "000041" gives
        ''' "000042", and a hospital with no rows gives "000001". lpad also cuts a longer result
        ''' down to six characters. GetAllocbillno and SaveDisbillPayeeAlloc both use it, but only
        ''' the value read inside the save's table lock is stored.
        ''' </summary>
        Private Const AllocNoSelect As String =
            "SELECT lpad((COALESCE(MAX(dp_no::int), 0) + 1)::text, 6, '0') FROM payeealloc WHERE mh_code = @ho"

        ''' <summary>
        ''' Gives a preview outside any transaction, so two users opening bills at once can be shown
        ''' the same number. On any error the failure is logged and an empty string is returned
        ''' instead of an exception.
        ''' </summary>
        Public Function GetAllocbillno(ByVal hoCode As String) As String
            Try
                Return SqlHelper.Scalar(AllocNoSelect, "ho", hoCode).ToString()
            Catch ex As Exception
                Call New AppSettings().SaveTextToFile("GetAllocbillno: " + ex.Message, ex, "", "")
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Next serial within a hospital and the calendar year of dpd_eddate: the largest dpc_slno
        ''' plus one, unpadded, or "1" when that year has none. year must be text that casts to an
        ''' integer; otherwise the cast fails in the database, the error is logged and "" is
        ''' returned.
        ''' </summary>
        Public Function GetDPCSLNO(ByVal year As String, ByVal hoCode As String) As String
            Try
                Return SqlHelper.Scalar("SELECT (COALESCE(MAX(dpc_slno::int), 0) + 1)::text FROM payeealloc " &
                                        "WHERE mh_code = @ho AND date_part('year', dpd_eddate) = @year::int", "ho", hoCode, "year", year).ToString()
            Catch ex As Exception
                Call New AppSettings().SaveTextToFile("GetDPCSLNO: " + ex.Message, ex, "", "")
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Finds the bill by its serial whether or not it already has an allocation; an unknown
        ''' serial gives an empty table.
        ''' </summary>
        Public Function GetDisbillPendingsingle(ByVal dmcSlno As String) As DataTable
            Return SqlHelper.Query(BillSelect & "WHERE d.dmc_slno = @slno", "slno", dmcSlno)
        End Function

        ' A bill with that number prepared on that day that has no allocation yet.
        Public Function GetDisbillPendingsinglesearchmode(ByVal dmNo As String, ByVal prepDate As DateTime) As DataTable
            ' Casting both sides to date matches any time on the preparation day, so the time part
            ' of prepDate is ignored. The NOT EXISTS drops bills already allocated, which is why a
            ' saved bill is no longer found by this search.
            Return SqlHelper.Query(BillSelect & "WHERE d.dm_no = @dmno AND d.dmd_prepareddt::date = @day::date " &
                                   "AND NOT EXISTS (SELECT 1 FROM payeealloc x WHERE x.dmc_slno = d.dmc_slno)", "dmno", dmNo, "day", prepDate)
        End Function

        ''' <summary>
        ''' Returns the saved rows of one allocation for the bill in row order; the LEFT JOIN keeps
        ''' a row whose customer code has no customer, with a NULL name.
        ''' </summary>
        Public Function GetDisbillPendingsinglesearchLoadmode(ByVal dpNo As String, ByVal dmcSlno As String) As DataTable
            Return SqlHelper.Query("SELECT x.dp_no, x.dpn_ptpayable, x.dmc_cacr, x.dpn_rowslno AS slno, c.cuc_name AS customer, " &
                                   "x.cu_code AS cucode, x.dpn_credit AS amount, d.dmc_insclaim, x.dpc_staffcredit, x.dpc_empcode " &
                                   "FROM payeealloc x JOIN dischargebill d ON d.dmc_slno = x.dmc_slno LEFT JOIN customer c ON c.cu_code = x.cu_code " &
                                   "WHERE x.dp_no = @dpno AND x.dmc_slno = @slno ORDER BY x.dpn_rowslno", "dpno", dpNo, "slno", dmcSlno)
        End Function

        ''' <summary>
        ''' Gives one row per admission: the LEFT JOINs keep it when the customer or insurance is
        ''' missing, and COALESCE turns their limits and used amount into 0. An unknown admission
        ''' gives no row.
        ''' </summary>
        Public Function GetCreditLimit(ByVal ipNo As String) As DataTable
            Return SqlHelper.Query("SELECT a.cu_code, a.hic_slno, COALESCE(h.hin_maxlimit, 0) AS hin_maxlimit, " &
                                   "COALESCE(h.hin_usedamt, 0) AS hin_usedamt, COALESCE(c.cun_creditlimit, 0) AS credit_limit " &
                                   "FROM admission a LEFT JOIN customer c ON c.cu_code = a.cu_code " &
                                   "LEFT JOIN hospinsurance h ON h.hic_slno = a.hic_slno WHERE a.ip_no = @ip", "ip", ipNo)
        End Function

        ''' <summary>
        ''' Returns every billlock row for the bill, with the holder's machine and user name; the
        ''' name is NULL when the user code matches no user.
        ''' </summary>
        Public Function GetBlockedBillData(ByVal dmcSlno As String) As DataTable
            Return SqlHelper.Query("SELECT u.usc_name, l.trc_machine FROM billlock l " &
                                   "LEFT JOIN users u ON u.us_code = l.us_code WHERE l.dmc_slno = @slno", "slno", dmcSlno)
        End Function

        ' True unless another user holds the bill open for editing.
        Public Function Checksystem(ByVal dmcSlno As String) As Boolean
            ' Any lock row counts, whichever user or machine it names; only a bill with no lock
            ' row gives True.
            Return GetBlockedBillData(dmcSlno).Rows.Count = 0
        End Function

        ''' <summary>
        ''' Rounding settings per hospital; a hospital with no ipparam entry gives an empty table.
        ''' </summary>
        Public Function GetIPparamdetl(ByVal hoCode As String) As DataTable
            Return SqlHelper.Query("SELECT ipn_netdecround, ipn_crdecround FROM ipparam WHERE mh_code = @ho", "ho", hoCode)
        End Function

        ''' <summary>
        ''' Reads every opparam row, with no filter, and joins in the name of the staff-credit
        ''' customer.
        ''' </summary>
        Public Function GetOpParam() As DataTable
            Return SqlHelper.Query("SELECT o.opc_payroll, o.opc_staffcrcocode, c.cuc_name FROM opparam o " &
                                   "LEFT JOIN customer c ON c.cu_code = o.opc_staffcrcocode")
        End Function

        ''' <summary>
        ''' Matches the prefix without regard to case; % and _ in the prefix act as LIKE wildcards,
        ''' and an empty prefix lists every customer by name.
        ''' </summary>
        Public Function GetCustomer(ByVal prefix As String) As DataTable
            Return SqlHelper.Query("SELECT cu_code, cuc_name FROM customer WHERE upper(cuc_name) LIKE upper(@prefix) || '%' " &
                                   "ORDER BY cuc_name", "prefix", prefix)
        End Function

        Public Function GetStaffdet(ByVal empAlias As String) As DataTable
            ' Looks for an exact alias match within the shared employee query.
            Return SqlHelper.Query(EmployeeSelect & "AND employmast.emc_alias = @alias", "alias", empAlias)
        End Function

        Public Function GetEmployeeDetails(ByVal empAlias As String) As DataTable
            Return GetStaffdet(empAlias)
        End Function

        ''' <summary>
        ''' whereCondition is appended after WHERE 1 = 1, so it must be empty or start with AND. It
        ''' goes into the SQL text exactly as given, not as a parameter.
        ''' </summary>
        Public Function GetEmployee(ByVal whereCondition As String) As DataTable
            Return SqlHelper.Query(EmployeeSelect & whereCondition & " ORDER BY employmast.emc_alias")
        End Function

        ' "1" when the allocation has been posted to accounts.
        Public Function CheckPostingOfIP(ByVal dpNo As String, ByVal dmcSlno As String) As String
            ' EXISTS always yields exactly one row, so the result is "1" or "0" and never Nothing.
            Return SqlHelper.Scalar("SELECT CASE WHEN EXISTS (SELECT 1 FROM payeealloc WHERE dp_no = @dpno AND dmc_slno = @slno " &
                                    "AND dpc_faposted = 'Y') THEN '1' ELSE '0' END", "dpno", dpNo, "slno", dmcSlno).ToString()
        End Function

        ' Writes the allocation under a number of its own, the bill's new state and the advances it takes;
        ' a bill that already has an allocation is refused.
        Public Function SaveDisbillPayeeAlloc(ByVal mast As DisbillpayeeallocDtomast) As String
            ' An error in any step, including a failed insert, is logged and its message returned;
            ' by then the Using has already rolled the transaction back.
            Try
                Using db As New SqlHelper
                    db.BeginTransaction()
                    ' SHARE ROW EXCLUSIVE conflicts with itself, so a second save waits here until
                    ' the first commits. The duplicate check and the number below then see the
                    ' first save's rows, which is how two concurrent saves end up with different
                    ' numbers.
                    db.ExecuteNonQuery("LOCK TABLE payeealloc IN SHARE ROW EXCLUSIVE MODE")
                    ' Returning here leaves the Using, whose Dispose rolls back the open
                    ' transaction and releases the lock; the caller gets this warning text instead
                    ' of "True".
                    If db.ExecuteScalar("SELECT count(*) FROM payeealloc WHERE dmc_slno = @slno", "slno", mast.DMC_SLNO) > 0 Then Return "Allocation already saved for this bill"
                    ' The number is taken now, under the lock, so the stored dp_no can differ from
                    ' the one GetAllocbillno showed earlier.
                    Dim dpNo As String = db.ExecuteScalar(AllocNoSelect, "ho", mast.MH_CODE).ToString()
                    For Each row As DisbillpayeeallocDto In mast.DisbillpayeeallocList
                        ' Every row gets the same dp_no; the row's own DP_NO is not used. Empty
                        ' customer, employee and insurance codes become NULL, and a missing
                        ' staff-credit flag becomes "N". dpc_billbefore keeps the bill row as JSON
                        ' taken before the UPDATE below changes it; DeleteDisbillPayeeAlloc
                        ' restores from this copy.
                        db.ExecuteNonQuery("INSERT INTO payeealloc (mh_code, dp_no, dpn_rowslno, dpc_slno, dpc_finyear, dpd_date, dpd_eddate, " &
                            "cn_code, us_code, dmc_slno, pt_no, ip_no, cu_code, dmc_cacr, dpn_credit, dpn_ptpayable, dpc_staffcredit, " &
                            "dpc_empcode, hic_slno, dpc_billbefore) VALUES (@ho, @dpno, @rowslno, @dpcslno, @finyear, @date, @eddate, " &
                            "@cn, @us, @slno, @pt, @ip, NULLIF(@cu, ''), @cacr, @credit, @payable, @staff, NULLIF(@emp, ''), NULLIF(@hic, ''), " &
                            "(SELECT to_jsonb(d) FROM dischargebill d WHERE d.dmc_slno = @slno))",
                            "ho", row.MH_CODE, "dpno", dpNo, "rowslno", row.DPN_ROWSLNO, "dpcslno", row.DPC_SLNO, "finyear", row.DPC_FINYEAR,
                            "date", row.DPD_DATE, "eddate", row.DPD_EDDATE, "cn", row.CN_CODE, "us", row.US_CODE, "slno", row.DMC_SLNO,
                            "pt", row.PT_NO, "ip", row.IP_NO, "cu", row.CU_CODE, "cacr", row.DMC_CACR, "credit", row.DPN_CREDIT,
                            "payable", row.DPN_PTPAYABLE, "staff", If(row.DPC_STAFFCREDIT, "N"), "emp", row.DPC_EMPCODE, "hic", row.HIC_SLNO)
                    Next
                    ' Runs after the inserts so the stored copy holds the old values, then
                    ' overwrites the bill's totals, taxes, remarks, claim and date with those from
                    ' mast.
                    db.ExecuteNonQuery("UPDATE dischargebill SET dmn_credit = @credit, dmn_finalcredit = @finalcredit, dmn_ptpayable = @payable, " &
                        "dmn_finalptpayable = @finalpayable, dmn_advancech = @advance, dmn_salestaxch = @taxch, dmn_salestaxcr = @taxcr, " &
                        "dmn_cessch = @cessch, dmn_cesscr = @cesscr, dmc_cacr = @cacr, dmc_allocremarks = @remarks, dmc_insclaim = @claim, " &
                        "dmd_date = @date WHERE dmc_slno = @slno",
                        "credit", mast.DMN_CREDIT, "finalcredit", mast.DMN_FINALCREDIT, "payable", mast.DMN_PTPAYABLE,
                        "finalpayable", mast.DMN_FINALPTPAYABLE, "advance", mast.DMN_ADVANCECH, "taxch", mast.DMN_SALESTAXCH,
                        "taxcr", mast.DMN_SALESTAXCR, "cessch", mast.DMN_CESSCH, "cesscr", mast.DMN_CESSCR, "cacr", mast.DMC_CACR,
                        "remarks", mast.DMC_ALLOCREMARKS, "claim", mast.DMC_INSCLAIM, "date", mast.DMD_DATE, "slno", mast.DMC_SLNO)
                    ' Each advance taken is linked to the bill with no cancel mark, which
                    ' GetAdvance in OPBillBLL reads as an advance set against this bill.
                    For Each adv As DisbillpayeeAdvanceDto In mast.DisbillpayeeAdvance
                        db.ExecuteNonQuery("INSERT INTO advanceadjust (ar_slno, dmc_slno, oac_amount, oac_mhcode) VALUES (@ar, @slno, @amount, @ho)",
                                           "ar", adv.AR_SLNO, "slno", mast.DMC_SLNO, "amount", adv.OAC_AMOUNT, "ho", adv.OAC_MHCODE)
                    Next
                    ' Commit clears the transaction so Dispose does not roll it back; DPNO is
                    ' filled in only once the rows are committed.
                    db.Commit()
                    mast.DPNO = dpNo
                End Using
                Return "True"
            Catch ex As Exception
                Call New AppSettings().SaveTextToFile("SaveDisbillPayeeAlloc: " + ex.Message, ex, "", "")
                Return ex.Message
            End Try
        End Function

        ' Removes the allocation, puts the bill back as it was before the save, frees its advances and records why.
        Public Function DeleteDisbillPayeeAlloc(ByVal dmcSlno As String, ByVal hoCode As String, ByVal mast As DisbillpayeeallocDtomast,
                                                ByVal alloc As DisbillpayeeallocDto, ByVal reason As String) As Boolean
            ' Any exception is rolled back through Dispose, logged, and gives False.
            Try
                Using db As New SqlHelper
                    db.BeginTransaction()
                    ' Must run before the DELETE, because it reads the stored copy from the
                    ' allocation's rows. Only a row with dmc_cacr 'C' drives it, and only the
                    ' listed columns are taken back from that copy.
                    db.ExecuteNonQuery("UPDATE dischargebill d SET dmn_credit = b.dmn_credit, dmn_finalcredit = b.dmn_finalcredit, " &
                        "dmn_ptpayable = b.dmn_ptpayable, dmn_finalptpayable = b.dmn_finalptpayable, dmn_advancech = b.dmn_advancech, " &
                        "dmc_cacr = b.dmc_cacr, dmd_date = b.dmd_date FROM payeealloc x, jsonb_populate_record(NULL::dischargebill, x.dpc_billbefore) b " &
                        "WHERE x.mh_code = @ho AND x.dp_no = @dpno AND x.dmc_slno = @slno AND x.dmc_cacr = 'C' AND d.dmc_slno = x.dmc_slno",
                        "ho", hoCode, "dpno", alloc.DP_NO, "slno", dmcSlno)
                    ' ExecuteNonQuery returns the number of allocation rows deleted.
                    Dim removed As Integer = db.ExecuteNonQuery("DELETE FROM payeealloc WHERE mh_code = @ho AND dp_no = @dpno AND dmc_slno = @slno",
                                                                "ho", hoCode, "dpno", alloc.DP_NO, "slno", dmcSlno)
                    ' Nothing matched: returning leaves the Using, whose Dispose rolls back the
                    ' bill update above, so an unknown allocation changes nothing.
                    If removed = 0 Then Return False
                    ' Marks the given advances cancelled for this bill. Rows that already carry a
                    ' cancel value are left alone, so a repeated call does not overwrite the first
                    ' mark.
                    For Each adv As DisbillpayeeAdvanceDto In mast.DisbillpayeeAdvance
                        db.ExecuteNonQuery("UPDATE advanceadjust SET oac_cancel = @cancel WHERE ar_slno = @ar AND dmc_slno = @slno AND oac_cancel IS NULL",
                                           "cancel", adv.OAC_CANCEL, "ar", adv.AR_SLNO, "slno", dmcSlno)
                    Next
                    ' Writes an audit row for the deletion; each doubled single quote in reason is
                    ' turned back into one before it is stored.
                    db.ExecuteNonQuery("INSERT INTO payeeallocdel (mh_code, dp_no, dpd_date, dmc_slno, us_code, osuser, machine, reason) " &
                                       "VALUES (@ho, @dpno, @date, @slno, @us, @osuser, @machine, @reason)",
                                       "ho", hoCode, "dpno", alloc.DP_NO, "date", alloc.DPD_DATE, "slno", dmcSlno, "us", alloc.US_CODE,
                                       "osuser", mast.OSUSER, "machine", mast.MACHINE, "reason", reason.Replace("''", "'"))
                    db.Commit()
                End Using
                Return True
            Catch ex As Exception
                Call New AppSettings().SaveTextToFile("DeleteDisbillPayeeAlloc: " + ex.Message, ex, "", "")
                Return False
            End Try
        End Function
    End Class
End Namespace
