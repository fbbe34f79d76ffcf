Option Explicit On

Imports System.Data.SqlClient
Imports System.Reflection.MethodBase
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain
Imports System.Reflection

Partial Public Class LabResult_ResultTypeRH
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Page-level helper used for the session check, for writing exceptions to the log file, and by
    ''' the click handlers for their client scripts.
    ''' </summary>
    Dim objGenFun As New GenFunction

    ''' <summary>
    ''' Runs only on the first request. It fills the header from the bill lookup, then loads any
    ''' saved RH result or sets up a new entry, then applies the user's rights. On a postback the
    ''' hidden fields filled here carry the same context back to the save and print handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        objGenFun.CheckSession()
        If Not Page.IsPostBack Then
            Try
                ' `And` does not short-circuit, so all four query values are always read. `Len` of
                ' a missing parameter is 0, so the page stays unpopulated unless bill serial, bill
                ' count, main procedure and sub procedure are all present.
                If Len(Request("bmcCnt")) > 0 And Len(Request("BmcSlno")) > 0 And Len(Request("Mainpro")) > 0 And Len(Request("Subpro")) > 0 Then
                    LBLtest.Text = ""
                    hdnBillBookNo.Value = Request("BmcSlno").Trim
                    hdnBillNo.Value = Request("bmcCnt").Trim
                    ' Session values are copied into hidden fields so that validateEntries can
                    ' check them on later postbacks without reading the session.
                    hdnOutletCode.Value = Session("OutletCode")
                    hdnUserCode.Value = Session("UserCode")
                    hdnTestGroup.Value = Request("Mainpro").Trim
                    hdnTestCode.Value = Request("Subpro").Trim
                    ' Query-string names are HTML-encoded before they are appended to the label
                    ' text. The result reads like "Procedure Name : X | Test Name : Y", and "Test
                    ' Name : " is still written when no test name is passed.
                    If Len(Request("namemainproc")) > 0 Then LBLtest.Text += "Procedure Name : " & HttpUtility.HtmlEncode(Request("namemainproc").Trim) & " | "
                    If Len(Request("TestName")) > 0 Then LBLtest.Text += "Test Name : " & HttpUtility.HtmlEncode(Request("TestName").Trim) Else LBLtest.Text += "Test Name : "
                    Dim dtLabInfo As New DataTable
                    Dim strPatientName As String = ""
                    Dim strPatientAge As String
                    Dim strPatientSex As String
                    ' Header data is looked up by the bill book serial, and only the first row is
                    ' used. With no rows, every header div keeps its markup content, but
                    ' LoadDataIfExists and the rights checks below still run.
                    dtLabInfo = New LabResultBLL().GetHeaderDetailsForResultScreen(hdnBillBookNo.Value.Trim())
                    If dtLabInfo.Rows.Count > 0 Then
                        If Not IsDBNull(dtLabInfo.Rows(0)("BM_NO")) Then
                            DivBillNo.InnerText = dtLabInfo.Rows(0)("BM_NO").ToString.Trim
                        Else
                            DivBillNo.InnerText = ""
                        End If

                        If Not IsDBNull(dtLabInfo.Rows(0)("PatientNo")) Then
                            DivPtId.InnerText = dtLabInfo.Rows(0)("PatientNo").ToString.Trim
                            hdnPatientNo.Value = DivPtId.InnerText.Trim
                        Else
                            DivPtId.InnerText = ""
                            hdnPatientNo.Value = ""
                        End If

                        If Not IsDBNull(dtLabInfo.Rows(0)("PatientName")) Then
                            strPatientName = dtLabInfo.Rows(0)("PatientName").ToString.Trim
                            ' The patient-type badge is reset, then set from the `ptType` query
                            ' value. It is reached only when a patient name exists; a VIP or VVIP
                            ' type also pre-ticks the hide-result box.
                            DivPtype.InnerHtml = Nothing
                            If Len(Request("ptType")) > 0 Then
                                If Request("ptType").Trim.ToLower = "vip" Then
                                    DivPtype.Attributes.Add("class", "vipStyle Legend")
                                    DivPtype.InnerText = "VIP"
                                    chkHideResult.Checked = True
                                ElseIf (Request("ptType").Trim.ToLower = "vvip") Then
                                    DivPtype.Attributes.Add("class", "vvipStyle Legend")
                                    DivPtype.InnerText = "VVIP"
                                    chkHideResult.Checked = True
                                End If
                            End If
                        Else
                            strPatientName = ""
                        End If
                        If Not IsDBNull(dtLabInfo.Rows(0)("DoctorName")) Then
                            DivDoctor.InnerText = dtLabInfo.Rows(0)("DoctorName").ToString.Trim
                            hdnDoctorCode.Value = dtLabInfo.Rows(0)("DoctorCode").ToString.Trim
                        Else
                            DivDoctor.InnerText = ""
                            hdnDoctorCode.Value = ""
                        End If

                        ' An IP/OP code of "I" or "O" picks the badge class and text. An empty or
                        ' other code leaves the badge as it is in the markup.
                        If Not IsDBNull(dtLabInfo.Rows(0)("BMC_IPOP")) Then
                            If dtLabInfo.Rows(0)("BMC_IPOP").Trim().Length > 0 Then
                                Dim strOPIP = dtLabInfo.Rows(0)("BMC_IPOP").Trim()
                                Select Case strOPIP
                                    Case "I"
                                        DivpatType.Attributes.Add("class", "IP Legend")
                                        DivpatType.InnerText = "IP"
                                    Case "O"
                                        DivpatType.Attributes.Add("class", "OP Legend")
                                        DivpatType.InnerText = "OP"
                                End Select
                            End If
                        End If

                        strPatientAge = ""
                        ' Maps the sex code to a display word, and any code other than M, F or T
                        ' falls into "Other". The same code is stored separately in hdnSex below.
                        Select Case dtLabInfo.Rows(0)("PatientSexCode")
                            Case "M"
                                strPatientSex = "Male"
                            Case "F"
                                strPatientSex = "Female"
                            Case "T"
                                strPatientSex = "Transgender"
                            Case "O"
                                strPatientSex = "Other"
                            Case Else
                                strPatientSex = "Other"

                        End Select
                        If Not IsDBNull(dtLabInfo.Rows(0)("PatientSexName")) Then
                            hdnSex.Value = dtLabInfo.Rows(0)("PatientSexCode").ToString.Trim
                        Else
                            hdnSex.Value = ""
                        End If
                        ' Only positive age parts are appended. For example, 0 years, 5 months and
                        ' 12 days gives "5M 12D", which with code "F" displays as "Female/5M 12D".
                        If Not IsDBNull(dtLabInfo.Rows(0)("PTN_YEARAGE")) Then
                            If dtLabInfo.Rows(0)("PTN_YEARAGE") > 0 Then
                                strPatientAge += dtLabInfo.Rows(0)("PTN_YEARAGE").ToString & "Y "
                            End If
                        End If
                        If Not IsDBNull(dtLabInfo.Rows(0)("PTN_MONTHAGE")) Then
                            If dtLabInfo.Rows(0)("PTN_MONTHAGE") > 0 Then
                                strPatientAge += dtLabInfo.Rows(0)("PTN_MONTHAGE").ToString & "M "
                            End If
                        End If
                        If Not IsDBNull(dtLabInfo.Rows(0)("PTN_DAYAGE")) Then
                            If dtLabInfo.Rows(0)("PTN_DAYAGE") > 0 Then
                                strPatientAge += dtLabInfo.Rows(0)("PTN_DAYAGE").ToString & "D"
                            End If
                        End If

                        DivPtName.InnerText = strPatientName
                        DivPtAge.InnerText = strPatientSex & "/" & strPatientAge

                        ' Raw year, month and day ages go into hidden fields for client-side use.
                        ' They are written only when the PatientAge column is not null.
                        If Not IsDBNull(dtLabInfo.Rows(0)("PatientAge")) Then
                            hdnYearAge.Value = dtLabInfo.Rows(0)("PTN_YEARAGE").ToString.Trim
                            hdnMothAge.Value = dtLabInfo.Rows(0)("PTN_MONTHAGE").ToString.Trim
                            hdnDayAge.Value = dtLabInfo.Rows(0)("PTN_DAYAGE").ToString.Trim
                        End If
                        If Not IsDBNull(dtLabInfo.Rows(0)("HospitalName")) Then

                            ' The hospital name is shown with a leading "Mes " changed to "MES ".
                            ' Its code is kept in a hidden field that validateEntries requires
                            ' before any save.
                            DivHospitalClinic.InnerText = dtLabInfo.Rows(0)("HospitalName").ToString.Trim.Replace("Mes ", "MES ")
                            hdnHospitalCode.Value = dtLabInfo.Rows(0)("HospitalCode").ToString.Trim
                        Else
                            DivHospitalClinic.InnerText = ""
                            hdnHospitalCode.Value = ""

                        End If
                    End If
                    ' Decides between update mode ("U") and insert mode ("I") and loads saved
                    ' values. Through ConfirmWhetherEligibleToViewPreview it also calls
                    ' LoadRights, so ViewState("Rights") already holds data here; the next call
                    ' refreshes it.
                    LoadDataIfExists()
                    LoadRights()
                    Dim validationRecord As Integer = 0
                    ' The rights table is filtered by menu id, and any matching row grants the
                    ' right. With ALLOW_LABTECH_CHANGE the user may edit the lab technician field;
                    ' otherwise it stays read-only with the loaded default.
                    validationRecord = CType(ViewState("Rights"), DataTable).Select("CMENU_UNIQUEID='ALLOW_LABTECH_CHANGE'").Count
                    If validationRecord > 0 Then
                        txtEnteredBy.Disabled = False
                    Else
                        txtEnteredBy.Disabled = True
                    End If

                    ' The provisional checkbox is enabled through the raw `disabled` attribute, so
                    ' the browser enforces it. The server-side Checked value is set separately in
                    ' LoadDataIfExists.
                    validationRecord = CType(ViewState("Rights"), DataTable).Select("CMENU_UNIQUEID='PROVI_RESULTMARK_INENTRY'").Count
                    If validationRecord > 0 Then
                        chkProvisionalResult.Attributes.Remove("disabled")
                    Else
                        chkProvisionalResult.Attributes.Add("disabled", "disabled")
                    End If

                End If

            Catch ex As Exception
                ' Any failure while loading logs the exception and tells the user. It then queues
                ' the client script that closes the window, because the page cannot be used
                ' without its header context.
                objGenFun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
                RunScript("ShowError('Warning','Page load error');")
                RunScript("closethewindow();")
            End Try


        End If
    End Sub

    ''' <summary>
    ''' Caches the user's menu rights for module "LR" in ViewState, so postback handlers can check
    ''' rights without querying again. It then applies the lab parameter settings that decide which
    ''' header panels are visible.
    ''' </summary>
    Private Sub LoadRights()
        Dim objMenu As New MenuBLL
        Dim dtUser As New DataTable
        dtUser = objMenu.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "LR", "S", "")
        ViewState("Rights") = dtUser
        Dim objDTO As New LABParameterSettingDTO
        Dim objBLL As New LabResultBLL
        Dim objFun As New GenFunction
        objFun.CheckSession()

        Dim workListRequired As Char
        Dim scRequired As Char

        ' Lab parameters come from the session's HoCode and LbCode. WorkListRequired "Y" shows the
        ' worklist panel. SCRequired "N" hides the sample and elapsed-time panels, and any other
        ' value shows them.
        objDTO = objBLL.GetLabParameter(Session("HoCode"), Session("LbCode"))
        workListRequired = objDTO.WorkListRequired
        If workListRequired = "Y" Then
            DivworkList.Visible = True
        Else
            DivworkList.Visible = False
        End If
        scRequired = objDTO.SCRequired
        If scRequired = "N" Then
            DivSample.Visible = False
            DivElapse.Visible = False
        Else
            DivSample.Visible = True
            DivElapse.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Saves the RH type result as an insert or an update, depending on hdnRequiredAction. Every
    ''' failure is logged and reported, and the RH selection script is re-run so the client view is
    ''' restored.
    ''' </summary>
    Protected Sub btnTempSave_Click(sender As Object, e As EventArgs) Handles btnTempSave.ServerClick
        Try
            ' validateEntries returns True when a check fails, and it has already shown the
            ' message, so the handler just stops.
            If validateEntries Then
                Exit Sub
            End If
            Dim objDto As New TypeRHResultEntryDto
            Dim objBll As New LabResultBLL
            objDto.TRH_RHType = hdnRHCode.Value
            objDto.TRH_Remarks = txtRemarks.Value.Trim()
            objDto.TRH_EnteredBy = hdnLabTechCode.Value.Trim()
            ' An update reuses the serial of the loaded result. An insert asks for the next serial
            ' for this head office and the current calendar year; an empty serial aborts the save
            ' through the catch block.
            If hdnRequiredAction.Value.Trim() = "U" Then
                objDto.TRH_SerialNo = hdnExistingSerial.Value.Trim()
            Else
                objDto.TRH_SerialNo = objBll.GetLastRHTypeResultSerial(Session("HoCode"), Year(Now.Date).ToString)
            End If
            If Len(objDto.TRH_SerialNo) <= 0 Then
                Throw New Exception("Invalid Serial No.")
            End If

            objDto.TRH_MHCode = Session("HoCode")
            objDto.TRH_OutLet = Session("OutletCode")
            objDto.TRH_EntryDate = DateTime.Now
            ' Bill and test identifiers are read from the request again rather than from hidden
            ' fields. Web Forms posts back to the page's own URL, so the query string is still
            ' present on the click postback.
            objDto.TRH_BillBookNo = Request("BmcSlno").Trim
            objDto.TRH_User = Session("UserCode")
            objDto.TRH_GroupOfTest = Request("Mainpro").Trim
            objDto.TRH_Test = Request("Subpro").Trim
            objDto.TRH_BillNo = Request("bmcCnt").Trim
            If chkProvisionalResult.Checked = True Then
                objDto.TRH_ProvisionalResult = True
            Else
                objDto.TRH_ProvisionalResult = False
            End If
            If chkHideResult.Checked = True Then
                objDto.TRH_HideResult = True
            Else
                objDto.TRH_HideResult = False
            End If
            Dim returnval As TypeRHResultEntryDto

            ' The action code ("I" or "U") is passed with the DTO. Status "T" means saved. Status
            ' "C" means the result was already verified, and ReturnRemark names the verified item.
            ' Any other status is raised as an exception, so the generic failure message is shown.
            returnval = objBll.SaveRHTypeResult(objDto, hdnRequiredAction.Value.Trim)
            If returnval.ReturnStatus = "T" Then
                RunScript("ShowSuccess();")
                ' Reloading after a successful save switches a new entry into update mode. It
                ' stores the new serial and enables printing for users who hold the right.
                LoadDataIfExists()
            ElseIf returnval.ReturnStatus = "C" Then
                RunScript("ShowError('Warning','Cannot save the result, " & returnval.ReturnRemark & " is already verified ');", True)
            Else
                Throw New Exception("Save Failed")
            End If
        Catch ex As Exception
            objGenFun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Warning','Something went wrong, unable to save result');")
            RunScript("AssignRH();")
        End Try
    End Sub

    ''' <summary>
    ''' Checks the hidden context fields in a fixed order and stops at the first failure, which
    ''' shows its own warning. It returns True on failure and False when the entry may be saved; an
    ''' exception also returns True, so saving is blocked.
    ''' </summary>
    Function validateEntries() As Boolean

        Try
            If hdnOutletCode.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Unable to identify outlet');")
                RunScript("AssignRH();")
                Return True
            End If
            If hdnHospitalCode.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Unable to identify hospital name');")
                RunScript("AssignRH();")
                Return True
            End If
            ' Both the RH code and its display name must be set. On failure, focus moves to the RH
            ' type selector instead of re-running the assign script.
            If hdnRHCode.Value.Trim() = "" Or hdnRHName.Value.Trim() = "" Then
                RunScript("ShowError('Warning','RH Type not specified');")
                RunScript("$('#cmbRHtypes').focus();")
                Return True
            End If
            If txtEnteredBy.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Lab technician cannot be blank');")
                RunScript("AssignRH();")
                txtEnteredBy.Focus()
                Return True
            End If
            If hdnLabTechCode.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Unable to identify lab technician');")
                RunScript("AssignRH();")
                Return True
            End If
            If hdnRequiredAction.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Unable to identify required action');")
                RunScript("AssignRH();")
                Return True
            End If
            If hdnBillBookNo.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Unable to identify billing information - M');")
                RunScript("AssignRH();")
                Return True
            End If
            If hdnBillNo.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Unable to identify billing information - D');")
                RunScript("AssignRH();")
                Return True
            End If
            If hdnUserCode.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Unable to identify logged in user');")
                RunScript("AssignRH();")
                Return True
            End If
            If hdnTestCode.Value.Trim() = "" Then
                RunScript("ShowError('Warning','Unable to identify name of test');")
                RunScript("AssignRH();")
                Return True
            End If
            ' A serial is required only in update mode. Inserts get their serial from the business
            ' layer during the save.
            If hdnExistingSerial.Value.Trim() = "" And hdnRequiredAction.Value.Trim() = "U" Then
                RunScript("ShowError('Warning','Unable to identify serial code');")
                RunScript("AssignRH();")
                Return True
            End If
            Return False
        Catch ex As Exception
            objGenFun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Warning','Unable to validate entries');")
            RunScript("AssignRH();")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' When addScriptTag is True, the script is wrapped in a jQuery ready handler so it runs after
    ''' the DOM loads. The final True passed to RegisterClientScriptBlock is what adds the script
    ''' tags.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' Each call builds its key from a timestamp plus a random number. Blocks registered with
        ' the same type and key are emitted only once, so distinct keys let several scripts from
        ' one request all reach the page.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

    ''' <summary>
    ''' Loads any saved RH result for the bill, bill count and test, which puts the page into update
    ''' mode. Otherwise it sets insert mode with the user's default technician. It then fills the
    ''' provisional, hide and sample details and settles whether the print button is enabled.
    ''' </summary>
    Public Sub LoadDataIfExists()
        Dim dt As New DataTable
        dt = New LabResultBLL().GetExistingRHTypeResult(Request("BmcSlno").Trim, Request("bmcCnt").Trim, Request("Subpro").Trim)
        If dt.Rows.Count > 0 Then
            RunScript("$('#btnPrint').removeAttr('disabled');", True)
            hdnRequiredAction.Value = "U"
            If Not IsDBNull(dt.Rows(0)("PTC_SLNO")) Then
                ' A saved result without a serial cannot be updated. The exception goes to the
                ' caller's catch block, which is Page_Load or the save handler.
                hdnExistingSerial.Value = dt.Rows(0)("PTC_SLNO")
            Else
                Throw New Exception("Unable to filter serial code")
            End If

            If Not IsDBNull(dt.Rows(0)("BGC_RHTYPE")) Then
                hdnRHCode.Value = dt.Rows(0)("BGC_RHTYPE")
                RunScript("AssignRH();")
            Else
                hdnRHCode.Value = ""
            End If

            If Not IsDBNull(dt.Rows(0)("BGC_REMARKS_TYPE")) Then
                txtRemarks.Value = dt.Rows(0)("BGC_REMARKS_TYPE")
            Else
                txtRemarks.Value = ""
            End If

            ' The technician name fills both the visible field and a hidden copy, and the
            ' technician code goes to the hidden field that validateEntries checks.
            txtEnteredBy.Value = dt.Rows(0)("LTC_DESC")
            hdnLabTechName.Value = dt.Rows(0)("LTC_DESC")
            hdnLabTechCode.Value = dt.Rows(0)("BGC_DONE")
        Else
            hdnRequiredAction.Value = "I"
            RunScript("$('#btnPrint').attr('disabled','disabled');", True)
            Dim dtLabTech As New DataTable
            ' The default technician is looked up by the logged-in user's code. When none is
            ' found, the technician fields keep their markup values, so validation will ask for a
            ' technician before saving.
            dtLabTech = New LabResultBLL().GetDefaultLabTechnician(hdnUserCode.Value)
            If dtLabTech.Rows.Count > 0 Then
                txtEnteredBy.Value = dtLabTech.Rows(0)("LTC_DESC")
                hdnLabTechName.Value = dtLabTech.Rows(0)("LTC_DESC")
                hdnLabTechCode.Value = dtLabTech.Rows(0)("LT_CODE")
            End If
        End If

        ' Provisional and hide flags plus sample details are read for this bill and test.
        ' Everything below is skipped when the lookup returns no rows.
        dt = New LabResultBLL().GetProvionalAndHideStatus(Request("BmcSlno").Trim, Request("bmcCnt").Trim, Request("Subpro").Trim, Request("Mainpro").Trim)
        If dt.Rows.Count > 0 Then
            If dt.Rows(0)("ProvisionalResult") = "P" Then
                chkProvisionalResult.Checked = True
            Else
                chkProvisionalResult.Checked = False
            End If
            ' A stored "Y" ticks hide-result. Otherwise a VIP or VVIP patient type from the query
            ' string still forces it on, matching the default set in Page_Load.
            If dt.Rows(0)("HideResult") = "Y" Then
                chkHideResult.Checked = True
            Else
                chkHideResult.Checked = False
                If Trim(Request("ptType")).ToLower = "vip" Or Trim(Request("ptType")).ToLower = "vvip" Then
                    chkHideResult.Checked = True
                End If
            End If

            ' `IIf` evaluates both branches, so the true branch must not fail on DBNull.
            ' `ToString` of a DBNull gives an empty string, and a null elapsed or duration value
            ' becomes 0.
            DivworkListNo.InnerText = IIf(Not IsDBNull(dt.Rows(0)("WorkNum")), dt.Rows(0)("WorkNum"), "")
            DivSampleNo.InnerText = IIf(Not IsDBNull(dt.Rows(0)("SampleNum")), dt.Rows(0)("SampleNum").ToString.Trim, "")
            DivSampleTime.InnerText = IIf(Not IsDBNull(dt.Rows(0)("Elapsetime")), dt.Rows(0)("Elapsetime").ToString.Trim, "")
            Dim lapseTime As Integer = IIf(Not IsDBNull(dt.Rows(0)("ActElapsetime")), dt.Rows(0)("ActElapsetime"), 0)
            Dim pdnDuration As Integer = IIf(Not IsDBNull(dt.Rows(0)("Pdn_Duration")), dt.Rows(0)("Pdn_Duration"), 0)
            ' Colours the sample time only when a positive duration is set. With a duration of 60:
            ' an elapsed time of 70 turns it red (60 < 70); 30 turns it yellow (30 × 2 = 60 ≥ 60);
            ' 20 leaves it plain (40 < 60).
            If pdnDuration > 0 Then
                If pdnDuration < lapseTime Then
                    DivSampleTime.Style.Add("background-color", "red")
                ElseIf (lapseTime * 2) >= pdnDuration Then
                    DivSampleTime.Style.Add("background-color", "yellow")
                End If
            End If
        End If

        ' Queued after the print-button scripts above, so its ready handler runs later and decides
        ' the button's final state.
        ConfirmWhetherEligibleToViewPreview()

    End Sub

    ''' <summary>
    ''' Collects the verified, completed results for this test and bill count into the table that
    ''' the print preview page reads from the session, then opens that preview.
    ''' </summary>
    Protected Sub btnPrint_ServerClick(sender As Object, e As EventArgs) Handles btnPrint.ServerClick
        Dim objfun As New GenFunction
        Try
            Dim dtPrintDetails As New DataTable
            Dim labBll As New LabResultBLL
            Dim dtResultFinalValue As New DataTable
            ' Filters for report type 'Y' on this sub-test and bill count. Single quotes in both
            ' values are doubled so they stay inside the SQL string literals of the filter clause.
            dtResultFinalValue = labBll.GetResultVerification("", HttpContext.Current.Session("lbCode"), " and TESTRESULT.PDC_TESTREPTYPE in ('Y') and testresult.TSC_PDCODESUB='" & hdnTestCode.Value.Trim().Replace("'", "''") & "' " & " and testresult.BMC_CNT='" & Replace(Request("bmcCnt"), "'", "''") & "'", HttpContext.Current.Session("HoCode"), Request("BmcSlno"), "", False, False, False, "")
            If dtResultFinalValue.Rows.Count > 0 Then
                Dim dr As DataRow
                Dim intCount As Integer = 0
                Dim validationRecord As Integer = 0
                ' Uses the rights cached in ViewState by LoadRights during the first load. Rows
                ' marked hidden are printed only when ALLOW_TO_VIEW_HIDDEN_RESU is present.
                validationRecord = CType(ViewState("Rights"), DataTable).Select("CMENU_UNIQUEID='ALLOW_TO_VIEW_HIDDEN_RESU'").Count
                dtPrintDetails.Columns.Add("BmcSlno")
                dtPrintDetails.Columns.Add("BmcCnt")
                dtPrintDetails.Columns.Add("BmNo")
                dtPrintDetails.Columns.Add("PdCode")
                dtPrintDetails.Columns.Add("PdSubCode")
                dtPrintDetails.Columns.Add("REPTYPE")
                dtPrintDetails.Columns.Add("PGCODE")
                dtPrintDetails.Columns.Add("SMC_SLNO")
                For Each drResult As DataRow In dtResultFinalValue.Rows
                    dr = dtPrintDetails.NewRow()
                    ' Rows with printed status "B" are always left out. Other rows are copied
                    ' field by field into the print layout, and hidden ones are copied only for
                    ' users who hold the right.
                    If Not drResult("tsc_printed") = "B" Then
                        If drResult("tsc_resulthide") = "Y" Then
                            If validationRecord > 0 Then
                                dr("BmcSlno") = drResult("BMC_SLNO")
                                dr("BmcCnt") = drResult("BMC_CNT")
                                dr("BmNo") = drResult("bm_no")
                                dr("PdCode") = drResult("PD_CODE")
                                dr("PdSubCode") = drResult("TSC_PDCODESUB")
                                dr("REPTYPE") = drResult("PDC_REPTYPE")
                                dr("PGCODE") = drResult("pg_code")
                                dr("SMC_SLNO") = drResult("SMC_SLNO")
                                dtPrintDetails.Rows.Add(dr)
                            End If
                        Else
                            dr("BmcSlno") = drResult("BMC_SLNO")
                            dr("BmcCnt") = drResult("BMC_CNT")
                            dr("BmNo") = drResult("bm_no")
                            dr("PdCode") = drResult("PD_CODE")
                            dr("PdSubCode") = drResult("TSC_PDCODESUB")
                            dr("REPTYPE") = drResult("PDC_REPTYPE")
                            dr("PGCODE") = drResult("pg_code")
                            dr("SMC_SLNO") = drResult("SMC_SLNO")
                            dtPrintDetails.Rows.Add(dr)
                        End If
                    End If
                Next
            Else
                objfun.RunScript(Me, "ShowError('Warning','Entry completed results no found ');", True)
                Exit Sub
            End If
            Dim strsrc As String = "ResultPrintPreview.aspx?Page=ResultPrint"
            ' The session print data is replaced before the count check, so an empty table still
            ' overwrites earlier data. An empty table is reported as a permission problem, since
            ' rows were found but all were filtered out.
            Session("PrintData") = dtPrintDetails
            If dtPrintDetails.Rows.Count > 0 Then
                objfun.RunScript(Me, "PrintPreview('" & strsrc & "');", True)
            Else
                objfun.RunScript(Me, "ShowError('Warning','Sorry you have no permission to view hidden or blocked results ');", True)
                Exit Sub
            End If
        Catch ex As Exception
            objfun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            objfun.RunScript(Me, "ShowError('Error','Something wrong happens');", True)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the cached rights, then enables printing only when the user may view hidden
    ''' results and a saved result exists (update mode). In insert mode, or without the right, the
    ''' button stays disabled.
    ''' </summary>
    Public Sub ConfirmWhetherEligibleToViewPreview()
        Try
            LoadRights()
            Dim validationRecord As Integer = 0
            validationRecord = CType(ViewState("Rights"), DataTable).Select("CMENU_UNIQUEID='ALLOW_TO_VIEW_HIDDEN_RESU'").Count
            If validationRecord > 0 Then
                If Not hdnRequiredAction.Value = "I" Then
                    RunScript("$('#btnPrint').removeAttr('disabled');", True)
                Else
                    RunScript("$('#btnPrint').attr('disabled','disabled');", True)
                End If
            Else
                RunScript("$('#btnPrint').attr('disabled','disabled');", True)
            End If
        Catch ex As Exception
            objGenFun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            RunScript("ShowError('Warning','Unable to confirm rights');")
            RunScript("AssignRH();")
        End Try
    End Sub

    ''' <summary>
    ''' Previews every result on the bill book serial for this bill, not only this test. It shares
    ''' the print preview page with btnPrint but passes preview mode "P" and PrintStat=N.
    ''' </summary>
    Protected Sub btnViewpreResult_ServerClick(sender As Object, e As EventArgs) Handles btnViewpreResult.ServerClick
        Dim objfun As New GenFunction
        Try
            Dim strbmcslno As String
            strbmcslno = Request("BmcSlno")
            Dim dtUser As DataTable
            Dim objBll As New MenuBLL
            Dim dtHiddenResultDataTable As DataTable
            Dim dtResults As DataTable
            Dim printStatusString As String
            ' Rights are fetched fresh from the menu data here rather than read from ViewState,
            ' and the same ALLOW_TO_VIEW_HIDDEN_RESU check gates hidden rows.
            dtUser = objBll.GetUserMenuData(HttpContext.Current.Session("HoCode"), HttpContext.Current.Session("UserCode"), HttpContext.Current.Session("UserName"), "LR", "S", "")
            Dim validationRecord As Integer = 0
            validationRecord = dtUser.Select("CMENU_UNIQUEID='ALLOW_TO_VIEW_HIDDEN_RESU'").Count
            dtHiddenResultDataTable = New DataTable
            dtHiddenResultDataTable.Columns.Add("BmcSlno")
            dtHiddenResultDataTable.Columns.Add("BmcCnt")
            dtHiddenResultDataTable.Columns.Add("BmNo")
            dtHiddenResultDataTable.Columns.Add("PdCode")
            dtHiddenResultDataTable.Columns.Add("PdSubCode")
            dtHiddenResultDataTable.Columns.Add("REPTYPE")
            dtHiddenResultDataTable.Columns.Add("PGCODE")
            dtHiddenResultDataTable.Columns.Add("SMC_SLNO")
            dtResults = New LabResultBLL().GetSelectedResultForTempPrint(strbmcslno)
            Dim dr As DataRow
            For Each drResult In dtResults.Rows
                dr = dtHiddenResultDataTable.NewRow()
                ' Follows the same skip-and-filter rules as the print handler. It uses the
                ' parameter-level hide flag and the test report type column from the temp-print
                ' query.
                If Not drResult("tsc_printed") = "B" Then
                    If drResult("tsc_resulthideParam") = "Y" Then
                        If validationRecord > 0 Then
                            dr("BmcSlno") = drResult("BMC_SLNO")
                            dr("BmcCnt") = drResult("BMC_CNT")
                            dr("BmNo") = drResult("BM_NO")
                            dr("PdCode") = drResult("pd_code")
                            dr("PdSubCode") = drResult("TSC_PDCODESUB")
                            dr("REPTYPE") = drResult("PDC_TESTREPTYPE")
                            dr("PGCODE") = drResult("PG_CODE")
                            dr("SMC_SLNO") = drResult("SMC_SLNO")
                            dtHiddenResultDataTable.Rows.Add(dr)
                        End If
                    Else
                        dr("BmcSlno") = drResult("BMC_SLNO")
                        dr("BmcCnt") = drResult("BMC_CNT")
                        dr("BmNo") = drResult("BM_NO")
                        dr("PdCode") = drResult("pd_code")
                        dr("PdSubCode") = drResult("TSC_PDCODESUB")
                        dr("REPTYPE") = drResult("PDC_TESTREPTYPE")
                        dr("PGCODE") = drResult("PG_CODE")
                        dr("SMC_SLNO") = drResult("SMC_SLNO")
                        dtHiddenResultDataTable.Rows.Add(dr)

                    End If
                End If
            Next
            If dtHiddenResultDataTable.Rows.Count > 0 Then
                Dim strsrc As String = ""
                '' set print preview mode
                printStatusString = "P"
                strsrc = "ResultPrintPreview.aspx?Page=ResultPreview"
                strsrc = strsrc & "&PrintStat=N&Mode=" & printStatusString
                ' The filtered table is handed over through Session("PrintData"). This is set only
                ' when at least one row passed the filter; otherwise an error message is shown.
                Session("PrintData") = dtHiddenResultDataTable
                objfun.RunScript(Me, "PrintPreview('" & strsrc & "');")
            Else
                objfun.RunScript(Me, "ShowError('Error','no result found ');")
                Exit Sub
            End If
        Catch ex As Exception
            objfun.RunScript(Me, "ShowError('Error','Failed to load previous result ');")
            objfun.AddToLogFile("Method : " & MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

End Class
