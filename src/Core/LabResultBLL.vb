Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Every method opens its own connection through GetTable or OpenConnection. Only
    ''' SaveRHTypeResult writes, and it does both of its writes inside one transaction.
    ''' </summary>
    Public Class LabResultBLL
        ' The columns that print and preview read from the entry-completed results of table testresult.
        Private Const ResultColumns As String = "SELECT testresult.tsc_printed, testresult.tsc_resulthide, testresult.tsc_resulthide AS tsc_resulthideparam, testresult.bmc_slno, testresult.bmc_cnt, bill.bm_no, testresult.pd_code, testresult.tsc_pdcodesub, testresult.pdc_testreptype, testresult.pdc_testreptype AS pdc_reptype, testresult.pg_code, testresult.smc_slno FROM testresult JOIN bill ON bill.bmc_slno = testresult.bmc_slno WHERE testresult.tsc_entrystatus = 'Y' AND testresult.bmc_slno = @p0 "

        Public Function GetHeaderDetailsForResultScreen(ByVal billBookNo As String) As DataTable
            ' Doctor and hospital are left joins, so a bill without them still gives a row with
            ' null names. A sex code other than M, F or T, or a null one, gives 'Other'.
            Return GetTable("SELECT b.bm_no, b.bmc_ipop, p.ptn_no AS patientno, p.ptn_name AS patientname, p.ptn_sex AS patientsexcode, " &
                "CASE p.ptn_sex WHEN 'M' THEN 'Male' WHEN 'F' THEN 'Female' WHEN 'T' THEN 'Transgender' ELSE 'Other' END AS patientsexname, " &
                "p.ptn_yearage, p.ptn_monthage, p.ptn_dayage, p.ptn_yearage AS patientage, d.dr_code AS doctorcode, d.dr_name AS doctorname, " &
                "h.mh_code AS hospitalcode, h.mh_name AS hospitalname FROM bill b JOIN patient p ON p.ptn_no = b.ptn_no " &
                "LEFT JOIN doctor d ON d.dr_code = b.dr_code LEFT JOIN hospital h ON h.mh_code = b.mh_code WHERE b.bmc_slno = @p0", billBookNo)
        End Function

        Public Function GetExistingRHTypeResult(ByVal billBookNo As String, ByVal billNo As String, ByVal testCode As String) As DataTable
            ' The inner join to labtech drops a saved result whose bgc_done matches no lab
            ' technician, and the screen then treats the line as having no result.
            Return GetTable("SELECT r.ptc_slno, r.bgc_rhtype, r.bgc_remarks_type, r.bgc_done, t.ltc_desc FROM rhtyperesult r " &
                "JOIN labtech t ON t.lt_code = r.bgc_done WHERE r.bmc_slno = @p0 AND r.bmc_cnt = @p1 AND r.tsc_pdcodesub = @p2", billBookNo, billNo, testCode)
        End Function

        Public Function GetDefaultLabTechnician(ByVal userCode As String) As DataTable
            ' The table is empty when no technician is linked to the user.
            Return GetTable("SELECT lt_code, ltc_desc FROM labtech WHERE user_code = @p0", userCode)
        End Function

        ' The bill line's marks, worklist and sample numbers, the time since the sample (as text and in minutes) and the test's duration.
        Public Function GetProvionalAndHideStatus(ByVal billBookNo As String, ByVal billNo As String, ByVal testCode As String, ByVal testGroup As String) As DataTable
            ' For a sample taken 2 h 5 min 40 s ago, elapsetime is the interval truncated to whole
            ' minutes as text ('02:05:00'), and actelapsetime is 125.67 minutes cast to int, which
            ' is 126. Both are null when sample_time is null.
            Return GetTable("SELECT r.tsc_provisional AS provisionalresult, r.tsc_resulthide AS hideresult, r.wl_no AS worknum, r.smc_slno AS samplenum, " &
                "date_trunc('minute', now() - r.sample_time)::text AS elapsetime, (extract(epoch FROM now() - r.sample_time) / 60)::int AS actelapsetime, " &
                "t.pdn_duration FROM testresult r JOIN labtest t ON t.tsc_pdcodesub = r.tsc_pdcodesub " &
                "WHERE r.bmc_slno = @p0 AND r.bmc_cnt = @p1 AND r.tsc_pdcodesub = @p2 AND r.pd_code = @p3", billBookNo, billNo, testCode, testGroup)
        End Function

        Public Function GetLabParameter(ByVal hoCode As String, ByVal lbCode As String) As LABParameterSettingDTO
            Dim objDTO As New LABParameterSettingDTO
            Dim dt As DataTable = GetTable("SELECT worklist_required, sc_required FROM labparameter WHERE mh_code = @p0 AND lb_code = @p1", hoCode, lbCode)
            ' Only the first row is read. With no row for the hospital and lab, both flags keep
            ' their default Char value.
            If dt.Rows.Count > 0 Then
                objDTO.WorkListRequired = dt.Rows(0)("worklist_required")
                objDTO.SCRequired = dt.Rows(0)("sc_required")
            End If
            Return objDTO
        End Function

        ' The serial after the highest one saved for the hospital and year: <hospital>/<year>/<n>.
        Public Function GetLastRHTypeResultSerial(ByVal hospitalCode As String, ByVal year As String) As String
            ' For MH01 and year 2026 the prefix is "MH01/2026/". Saved serials MH01/2026/7 and
            ' MH01/2026/10 give MAX 10 and return "MH01/2026/11". With no match, COALESCE gives 0
            ' and the result is "MH01/2026/1".
            Dim prefix As String = hospitalCode & "/" & year & "/"
            ' All three @p0 uses take the prefix, and left() keeps other hospitals and years out,
            ' so MH01/2025/9 is ignored for 2026. Suffixes compare as integers, not text. MAX
            ' always yields one row, so Rows(0) exists.
            Return prefix & GetTable("SELECT COALESCE(MAX(substr(ptc_slno, length(@p0) + 1)::int), 0) + 1 FROM rhtyperesult WHERE left(ptc_slno, length(@p0)) = @p0", prefix).Rows(0)(0)
        End Function

        ' action I inserts, U updates the result saved under TRH_SerialNo for the same bill line; ReturnStatus T saved, C the test is already verified, F nothing saved.
        Public Function SaveRHTypeResult(ByVal objDto As TypeRHResultEntryDto, ByVal action As String) As TypeRHResultEntryDto
            Dim sql As String
            If action = "I" Then
                ' The values are bound in DTO order, so the table's columns must run: serial, RH
                ' type, remarks, technician, hospital, outlet, entry date, bill book no, bill no,
                ' user, group, test, provisional, hide.
                sql = "INSERT INTO rhtyperesult VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13)"
            ElseIf action = "U" Then
                ' The row is found by serial and the same bill line. A serial saved for another
                ' bill matches nothing, 0 rows change, and the save fails without touching that
                ' row.
                sql = "UPDATE rhtyperesult SET bgc_rhtype = @p1, bgc_remarks_type = @p2, bgc_done = @p3, mh_code = @p4, outlet_code = @p5, entry_date = @p6, " &
                    "user_code = @p9, pd_code = @p10, provisional = @p12, hide = @p13 WHERE ptc_slno = @p0 AND bmc_slno = @p7 AND bmc_cnt = @p8 AND tsc_pdcodesub = @p11"
            Else
                objDto.ReturnStatus = "F"
                Return objDto
            End If
            ' In both commands that use this condition, @p0 to @p2 are bound to bill book no, bill
            ' no and test code.
            Const lineCondition As String = " WHERE bmc_slno = @p0 AND bmc_cnt = @p1 AND tsc_pdcodesub = @p2"
            ' Leaving the Using without Commit disposes the transaction, which rolls it back. So a
            ' failed second write also undoes the first.
            Using connection = OpenConnection(), transaction = connection.BeginTransaction()
                ' ExecuteScalar gives Nothing when no verified row exists. Otherwise it returns
                ' the test's name, which goes back in ReturnRemark.
                Dim verifiedTest As Object = NewCommand("SELECT t.pdn_name FROM testresult JOIN labtest t USING (tsc_pdcodesub)" & lineCondition & " AND tsc_verified = 'Y'",
                    connection, objDto.TRH_BillBookNo, objDto.TRH_BillNo, objDto.TRH_Test).ExecuteScalar()
                If verifiedTest IsNot Nothing Then
                    objDto.ReturnStatus = "C"
                    objDto.ReturnRemark = verifiedTest
                    Return objDto
                End If
                ' Set before the writes so that every path that misses the commit reports F.
                objDto.ReturnStatus = "F"
                ' Because of AndAlso, testresult is updated only if exactly one rhtyperesult row
                ' changed. The commit needs both writes to touch exactly one row.
                If NewCommand(sql, connection, objDto.TRH_SerialNo, objDto.TRH_RHType, objDto.TRH_Remarks, objDto.TRH_EnteredBy, objDto.TRH_MHCode, objDto.TRH_OutLet,
                        objDto.TRH_EntryDate, objDto.TRH_BillBookNo, objDto.TRH_BillNo, objDto.TRH_User, objDto.TRH_GroupOfTest, objDto.TRH_Test,
                        objDto.TRH_ProvisionalResult, objDto.TRH_HideResult).ExecuteNonQuery() = 1 AndAlso
                    NewCommand("UPDATE testresult SET tsc_provisional = @p3, tsc_resulthide = @p4, tsc_entrystatus = 'Y'" & lineCondition, connection,
                        objDto.TRH_BillBookNo, objDto.TRH_BillNo, objDto.TRH_Test, If(objDto.TRH_ProvisionalResult, "P", "N"), If(objDto.TRH_HideResult, "Y", "N")).ExecuteNonQuery() = 1 Then
                    transaction.Commit()
                    objDto.ReturnStatus = "T"
                End If
            End Using
            Return objDto
        End Function

        ' The entry-completed results of the lab, hospital and bill, narrowed by the caller's condition on table testresult.
        Public Function GetResultVerification(ByVal unusedText1 As String, ByVal lbCode As String, ByVal condition As String, ByVal hoCode As String, ByVal bmcSlno As String,
                ByVal unusedText2 As String, ByVal unusedFlag1 As Boolean, ByVal unusedFlag2 As Boolean, ByVal unusedFlag3 As Boolean, ByVal unusedText3 As String) As DataTable
            ' The condition is appended as is after the bound filters. It must continue the WHERE
            ' clause, for example by starting with AND, or be empty.
            Return GetTable(ResultColumns & "AND testresult.lb_code = @p1 AND bill.mh_code = @p2 " & condition, bmcSlno, lbCode, hoCode)
        End Function

        Public Function GetSelectedResultForTempPrint(ByVal bmcSlno As String) As DataTable
            ' Uses the bill filter alone, with no lab or hospital filter.
            Return GetTable(ResultColumns, bmcSlno)
        End Function
    End Class
End Namespace
