Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
Imports System.Globalization
Imports System.Reflection
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Linq
Imports System.Data
Imports System.Text

Partial Class BloodBank_BBProcedureRequest
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Not read by any method in this class.
    ''' </summary>
    Private _DtDoct As New DataTable
    Private _DtLab As New DataTable
    ''' <summary>
    ''' Holds the container list that RptProcedReq_ItemDataBound loads each time the footer binds.
    ''' </summary>
    Private _DtCont As New DataTable
    ''' <summary>
    ''' Holds the common procedure and package list loaded by LoadCommonProc, which is also the
    ''' DataSource of DdlCommnProc.
    ''' </summary>
    Private _DtCommnProc As New DataTable
    Private _SaveEdit As Boolean = False
    Private _ItemEdit As Boolean = False
    ''' <summary>
    ''' Shared helper for this request, used for log entries, CheckSession and client script
    ''' registration. Shared methods cannot reach it and create their own GenFunction.
    ''' </summary>
    Private _genfun As New GenFunction
    Public Timeval As String = ""

    ''' <summary>
    ''' Page method for client script. It returns "S" when the selected outlet is among the outlets
    ''' returned for the procedure in the session's hospital. It returns "E" when the outlet is not
    ''' listed or no outlets come back, and "Error" after logging an exception. Example: rows with
    ''' OU_CODE "A1" and "B2" and SelOuCode " B2 " give "S", because the selected code is trimmed
    ''' before the match.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function CheckProOutLet(ByVal ProCode As String, ByVal SelOuCode As String) As String
        Dim bl As New BloodBankBLL
        Dim OutLet As String
        OutLet = ""
        Try
            ' A Shared method has no page instance, so the session's hospital code is read through
            ' HttpContext.Current and trimmed before the lookup.
            Dim dtProOutLet As DataTable = bl.GetProOutLet(ProCode, Trim(System.Web.HttpContext.Current.Session("HoCode")))
            If dtProOutLet.Rows.Count > 0 Then

                ' The DataTable filter expression looks for an exact match on OU_CODE. Any number
                ' of matching rows counts as success.
                Dim dr() As DataRow = dtProOutLet.Select("[OU_CODE]='" + SelOuCode.Trim() + "'")
                If dr.Count > 0 Then
                    OutLet = "S"
                Else
                    OutLet = "E"
                End If
            Else
                OutLet = "E"
            End If
            Return OutLet
        Catch ex As Exception
            ' The instance field _genfun cannot be reached from a Shared method, so a local
            ' GenFunction is created here for logging.
            Dim genfun As New GenFunction
            genfun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            Return "Error"
        End Try
    End Function

    ''' <summary>
    ''' Fills the patient header from the Pt_No request value: id, name, and a gender and age line.
    ''' It then copies DocCode and DocName into the doctor hidden field and text box. Passing no
    ''' arguments therefore empties the doctor fields. Example: sex "F", 34 years, 0 months and 5
    ''' days renders as "Female / 34Y 5D".
    ''' </summary>
    Private Sub LoadInPatientInfo(Optional ByVal ReqNo As String = "", Optional ByVal LabCode As String = "", Optional ByVal DocCode As String = "", Optional ByVal DocName As String = "")

        Dim PtGender As String = ""
        Dim patientbll As New PatientBLL
        Dim dtpatient As New DataTable()
        ' Request.Item searches the query string, form, cookies and server variables in that
        ' order. When Pt_No is absent, pno is Nothing and the Length check throws. The catch then
        ' logs, shows an error, and the doctor fields are left unset.
        Dim pno As String = Request.Item("Pt_No")
        Dim strPtName As String
        Try
            If pno.Length > 0 Then
                dtpatient = patientbll.GetPatientById(pno, "", "", "", "")
                divLbl_pId.InnerText = pno
                ' Reads the first row of the lookup. A patient number that returns no rows throws
                ' here and goes to the catch.
                strPtName = dtpatient.Rows(0).Item("PTC_PTNAME")
                PtGender = GetGender(dtpatient.Rows(0).Item("PTC_SEX"))
                ' The age columns are compared with 0 through late-bound conversion. Each part is
                ' added only when it is positive, so zero parts are omitted.
                If dtpatient.Rows(0).Item("PTN_YEARAGE") > 0 Then
                    ' GetGender never returns an empty string, so the " / " separator is always
                    ' placed before the years. Later parts are joined with a single space.
                    If PtGender <> "" Then PtGender = PtGender & " / "
                    PtGender = PtGender & dtpatient.Rows(0).Item("PTN_YEARAGE") & "Y"
                End If
                If dtpatient.Rows(0).Item("PTN_MONTHAGE") > 0 Then
                    If PtGender <> "" Then PtGender = PtGender & " "
                    PtGender = PtGender & dtpatient.Rows(0).Item("PTN_MONTHAGE") & "M"
                End If
                If dtpatient.Rows(0).Item("PTN_DAYAGE") > 0 Then
                    If PtGender <> "" Then PtGender = PtGender & " "
                    PtGender = PtGender & dtpatient.Rows(0).Item("PTN_DAYAGE") & "D"
                End If
                divLbl_PatientName.InnerText = strPtName
                ' Set through InnerHtml so the span wrapper is rendered as markup; the text itself
                ' is what the patient lookup returned.
                divLbl_age.InnerHtml = "   <span>" & PtGender & "</span>"


            End If

            HidDocCode.Value = DocCode
            txtDocName.Value = DocName
        Catch ex As Exception
            Dim gen As New GenFunction
            gen.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            gen.RunScript(Me, "ShowError('Error','Something wrong happens');", False)
        End Try

    End Sub
    ''' <summary>
    ''' Fills the outlet dropdown with the billing counter outlets of the session's hospital. The
    ''' placeholder with value "0" is inserted after DataBind so it stays at index 0. SaveProcedure
    ''' uses that value to reject a missing outlet. Failures are only logged; no message reaches the
    ''' user.
    ''' </summary>
    Private Sub LoadLaboratory()
        Try
            Dim dtOutLets As New DataTable
            Dim bll As New BloodBankBLL
            dtOutLets = bll.GetBillCounterOutLets(Session("HoCode"), "")
            DdlOutLets.DataSource = dtOutLets
            DdlOutLets.DataTextField = "OUC_DESC"
            DdlOutLets.DataValueField = "OU_Code"
            DdlOutLets.DataBind()
            DdlOutLets.Items.Insert(0, New ListItem("--Select--", "0"))
        Catch ex As Exception
            Dim gen As New GenFunction
            gen.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Maps the single-letter sex code to a label. "O", any unrecognised code and an empty string
    ''' all give "Other", so the result is never empty.
    ''' </summary>
    Private Function GetGender(ByVal GenderCode As String) As String
        Dim gender As String
        Select Case GenderCode
            Case "M"
                gender = "Male"
            Case "F"
                gender = "Female"
            Case "T"
                gender = "Transgender"
            Case "O"
                gender = "Other"
            Case Else
                gender = "Other"
        End Select
        Return gender
    End Function
    ''' <summary>
    ''' Binds the procedure grid and the patient's request history. With no ReqNo, the grid is bound
    ''' to an empty table whose columns match what the item template reads. With a ReqNo, it binds
    ''' the saved lines of that request, and the cancel flag and package of the first line decide
    ''' what stays editable. It always ends by setting the footer date to today.
    ''' </summary>
    Private Sub FillRepeater(Optional ByVal ReqNo As String = "")
        Try
            Dim BloodBankBLL As New BloodBankBLL
            Dim dtData As New DataTable
            ' This schema is used only for the empty bind. When ReqNo is given, the whole table is
            ' replaced by the one the BLL returns. That table must then also carry PRC_CANCEL,
            ' PKC_DESC and PK_CODE, which are read below.
            dtData.Columns.Add("Slno")                  '0
            dtData.Columns.Add("Procedure")             '1
            dtData.Columns.Add("ProcedureCode")         '2
            dtData.Columns.Add("Priority")              '3
            dtData.Columns.Add("PickContainer")         '4
            dtData.Columns.Add("PickContainerCode")     '5
            dtData.Columns.Add("PickBy")                '6
            dtData.Columns.Add("PickDate")              '7
            dtData.Columns.Add("PickTime")              '8
            dtData.Columns.Add("PickTimeCode")          '9
            dtData.Columns.Add("Qty")                   '10
            dtData.Columns.Add("FutureDate")            '11
            dtData.Columns.Add("Removed")               '12 
            dtData.Columns.Add("Saved")                 '13    
            dtData.Columns.Add("PR_SLNO")               '14
            dtData.Columns.Add("ItemSlno")              '15
            dtData.Columns.Add("BMC_SLNO")              '16
            dtData.Columns.Add("PAC_MARK")              '17
            dtData.Columns.Add("Edited")                '18

            If ReqNo <> "" Then
                dtData = BloodBankBLL.GetAllProcedureDataByRequestNo(ReqNo, Trim(Session("HoCode")))
            End If
            ' When the BLL returns Nothing, the grid is not rebound and the save, doctor and
            ' outlet controls keep whatever state they had.
            If Not IsNothing(dtData) Then
                RptProcedReq.DataSource = dtData
                RptProcedReq.DataBind()

                ' The controls are re-enabled before the first row is inspected. Without this, a
                ' cancelled request viewed earlier would leave them locked for a request that is
                ' not cancelled.
                btSave.Enabled = True
                txtDocName.Disabled = False
                DdlOutLets.Enabled = True

                If dtData.Rows.Count > 0 Then
                    ' Only the first row's PRC_CANCEL is checked, so the flag is treated as
                    ' applying to the whole request.
                    If dtData.Rows(0).Item("PRC_CANCEL") = "Y" Then
                        btSave.Enabled = False
                        txtDocName.Disabled = True
                        DdlOutLets.Enabled = False
                    Else
                        btSave.Enabled = True
                        txtDocName.Disabled = False
                        DdlOutLets.Enabled = True
                    End If

                    ' A request with lines shows the package taken from its first line and locks
                    ' the package box. Passing True wraps the hide call in a document-ready
                    ' handler.
                    txtPackage.Value = dtData.Rows(0).Item("PKC_DESC").ToString
                    hidPackage.Value = dtData.Rows(0).Item("PK_CODE").ToString
                    txtPackage.Disabled = True
                    RunScript("$('.noclass').hide();", True)
                End If

            End If


            Dim dtDataproreq As New DataTable
            dtDataproreq.Columns.Add("Slno")            '0
            dtDataproreq.Columns.Add("ReqNo")                 '1
            dtDataproreq.Columns.Add("OutletName")            '2
            dtDataproreq.Columns.Add("OutletCode")            '3
            dtDataproreq.Columns.Add("DoctorName")            '4
            dtDataproreq.Columns.Add("DoctorCode")            '5
            dtDataproreq.Columns.Add("ProcedureDate")         '6

            ' Rebinds the history list for the patient and module. The Module value is trimmed, so
            ' a request without Module throws here and goes to the catch.
            dtDataproreq = BloodBankBLL.GetMasterDataByPatientNo(Request.Item("Pt_No"), Request.Item("Module").Trim, "")
            RptItemDetails.DataSource = dtDataproreq
            RptItemDetails.DataBind()

            ' The repeater's last child is its footer item. FindControl from its first child
            ' resolves inside that item's naming container, which reaches the footer inputs. The
            ' same lookup is used throughout this class.
            Dim cntl As Control = RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0)
            ' The footer date is always text in dd/MM/yyyy. SaveProcedure parses that format, and
            ' the duplicate checks compare this exact text.
            DirectCast(cntl.FindControl("txtFootFuturedate"), HtmlInputText).Value = DateTime.Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            cntl = Nothing
        Catch ex As Exception
            _genfun.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            _genfun.RunScript(Me, "ShowError('Error','Something wrong happens');", False)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the request in four steps. It checks doctor and outlet, then rebuilds the lines from
    ''' the grid's hidden fields to reject a repeated procedure and date. It then builds a header
    ''' DTO plus one DTO per grid item with its edited, removed and saved flags. Finally it calls
    ''' SaveProcedureRequest. On success the grid, history, request number and header fields are
    ''' reset for a new entry.
    ''' </summary>
    Private Sub SaveProcedure()
        Dim dto As New ProcedureRequestDto
        Dim bl As New BloodBankBLL
        Dim _Gen As New GenFunction
        ' These lists act only as counters. Each flagged line adds one entry, and a Count above
        ' zero sets the matching flag on the header DTO.
        Dim EditCount As New ArrayList()
        Dim RemoveCount As New ArrayList()
        Dim SaveCount As New ArrayList()
        Try
            ' The save button, doctor box and outlet list are locked while the save runs. The
            ' validation exits, the save outcome and the catch each unlock them again.
            btSave.Enabled = False
            txtDocName.Disabled = True
            DdlOutLets.Enabled = False
            ' Doctor selection is judged by the hidden code, not the visible name. A name typed
            ' without picking from the list leaves the code empty and fails here.
            If HidDocCode.Value = "" Then
                _Gen.RunScript(Me, "ShowError('Warning','Please select a doctor');", False)
                txtDocName.Focus()
                btSave.Enabled = True
                txtDocName.Disabled = False
                DdlOutLets.Enabled = True
                Exit Sub
            End If
            ' "0" is the placeholder value that LoadLaboratory inserts.
            If DdlOutLets.SelectedItem.Value = "0" Then
                _Gen.RunScript(Me, "ShowError('Warning','Please select an outlet');", False)
                DdlOutLets.Focus()
                btSave.Enabled = True
                txtDocName.Disabled = False
                DdlOutLets.Enabled = True
                Exit Sub
            End If


            Dim dtData As New DataTable
            Dim SlNo As Integer = 0

            dtData.Columns.Add("Slno")                  '0
            dtData.Columns.Add("Procedure")             '1
            dtData.Columns.Add("ProcedureCode")         '2
            dtData.Columns.Add("Qty")                   '3
            dtData.Columns.Add("FutureDate")            '4
            dtData.Columns.Add("Removed")               '5            
            dtData.Columns.Add("Saved")                 '6
            dtData.Columns.Add("Edited")                '7
            dtData.Columns.Add("PR_SLNO")               '8
            dtData.Columns.Add("ItemSlno")              '9
            dtData.Columns.Add("BMC_SLNO")              '10
            dtData.Columns.Add("PAC_MARK")              '11
            dtData.Columns.Add("ProcedureCodeOld")      '12

            Dim Repeat As Repeater = RptProcedReq
            Dim drnew As DataRow

            dtData.Clear()
            ' Each item is checked against the rows already accepted, using the ProcedureCode plus
            ' the FutureDate text as the key. The same procedure on two different dates passes,
            ' while a second copy with the same date stops the save. Removed items still take part
            ' in this check.
            For cou As Integer = 0 To RptProcedReq.Items.Count - 1
                drnew = dtData.NewRow
                SlNo = SlNo + 1
                drnew.Item("Slno") = SlNo
                If dtData.Select("ProcedureCode='" & DirectCast(Repeat.Items(cou).FindControl("hidProcedureCode"), HtmlInputHidden).Value & "' And FutureDate = '" & DirectCast(Repeat.Items(cou).FindControl("hidFuturedate"), HtmlInputHidden).Value & "'").Count = 0 Then
                    drnew.Item("Procedure") = DirectCast(Repeat.Items(cou).FindControl("hidProcedure"), HtmlInputHidden).Value
                    drnew.Item("ProcedureCode") = DirectCast(Repeat.Items(cou).FindControl("hidProcedureCode"), HtmlInputHidden).Value
                    ' Every row receives the same footer-held old code: the one recorded by the
                    ' last EditRow or DeleteRow.
                    drnew.Item("ProcedureCodeOld") = hidProcedureCodeOldFOOTER.Value
                    drnew.Item("Qty") = DirectCast(Repeat.Items(cou).FindControl("hidPickupQty"), HtmlInputHidden).Value
                    drnew.Item("FutureDate") = DirectCast(Repeat.Items(cou).FindControl("hidFuturedate"), HtmlInputHidden).Value
                    drnew.Item("Saved") = DirectCast(Repeat.Items(cou).FindControl("hidSaved"), HtmlInputHidden).Value
                    drnew.Item("Removed") = DirectCast(Repeat.Items(cou).FindControl("hidRemoved"), HtmlInputHidden).Value
                    drnew.Item("Edited") = DirectCast(Repeat.Items(cou).FindControl("hidEdited"), HtmlInputHidden).Value
                    drnew.Item("ItemSlno") = DirectCast(Repeat.Items(cou).FindControl("hidItemSlno"), HtmlInputHidden).Value
                    drnew.Item("PR_SLNO") = DirectCast(Repeat.Items(cou).FindControl("hidPrSlNo"), HtmlInputHidden).Value
                    drnew.Item("BMC_SLNO") = "N"
                    drnew.Item("PAC_MARK") = "N"
                    dtData.Rows.Add(drnew)
                Else
                    _Gen.RunScript(Me, "ShowError('Warning','" & drnew.Item("Procedure") & " already added');", False)
                    DirectCast(Repeat.FindControl("TxtProcedurelist"), HtmlInputText).Focus()
                    Exit Sub
                End If
            Next
            Repeat = Nothing

            ' The header takes the selected outlet as both LabCode and OuCode. The user and
            ' hospital come from the session, which must hold UserCode and HoCode.
            dto.DoctorCode = HidDocCode.Value
            dto.PatientNo = divLbl_pId.InnerText
            dto.LabCode = DdlOutLets.SelectedItem.Value
            dto.OuCode = DdlOutLets.SelectedItem.Value
            dto.UserCode = Session("UserCode").ToString()
            dto.MultiHospitalCode = Session("HoCode").ToString()
            dto.ModuleCode = Request.Item("Module").Trim


            Dim ListPro As New List(Of ProcedureRequestDto)

            Dim dtoIP As ProcedureRequestDto
            With RptProcedReq
                ' One DTO is built per repeater item, including hidden removed items, so removals
                ' reach the BLL with IsRemoved set.
                For i As Integer = 0 To RptProcedReq.Items.Count - 1
                    dtoIP = New ProcedureRequestDto
                    dtoIP.ProcCode = DirectCast(.Items(i).FindControl("hidProcedureCode"), HtmlInputHidden).Value
                    ' An edited line reports the code held in hidProcedureCodeOldFOOTER as its
                    ' previous code, which EditRow stores there. Other lines report their current
                    ' code.
                    dtoIP.ProcCodeOld = IIf(DirectCast(.Items(i).FindControl("hidEdited"), HtmlInputHidden).Value = 1, hidProcedureCodeOldFOOTER.Value, dtoIP.ProcCode)

                    dtoIP.Qty = DirectCast(.Items(i).FindControl("hidPickupQty"), HtmlInputHidden).Value
                    Dim dateval As Date
                    ' The footer date text is parsed in dd/MM/yyyy into dateval, which is passed
                    ' by reference.
                    _Gen.ConvertToDate(DirectCast(.Items(i).FindControl("hidFuturedate"), HtmlInputHidden).Value, dateval, "dd/MM/yyyy")
                    dtoIP.ReqDate = dateval
                    ' The flag fields hold numeric text compared with numbers through late-bound
                    ' conversion. IsEdited and IsRemoved are true only for 1, while IsSaved is
                    ' true for any value except 0.
                    dtoIP.IsEdited = IIf(DirectCast(.Items(i).FindControl("hidEdited"), HtmlInputHidden).Value = 1, True, False)
                    dtoIP.IsRemoved = IIf(DirectCast(.Items(i).FindControl("hidRemoved"), HtmlInputHidden).Value = 1, True, False)
                    dtoIP.IsSaved = IIf(DirectCast(.Items(i).FindControl("hidSaved"), HtmlInputHidden).Value = 0, False, True)
                    ' Val returns 0 for text that does not start with a number.
                    dtoIP.ItemSlno = Val(DirectCast(.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value)

                    dtoIP.PatientNo = divLbl_pId.InnerText
                    If dtoIP.IsEdited = True Or dtoIP.IsRemoved = True Then
                        dtoIP.ProcedureNo = Div_Proc_ReqNo.InnerText
                    Else
                        dtoIP.ProcedureNo = Div_Proc_ReqNo.InnerText
                    End If
                    If dtoIP.IsEdited = True Then
                        EditCount.Add(1)
                    End If
                    If dtoIP.IsRemoved = True Then
                        RemoveCount.Add(1)
                    End If
                    If dtoIP.IsSaved = True Then
                        SaveCount.Add(1)
                    End If
                    dtoIP.OuCode = DdlOutLets.SelectedItem.Value
                    dtoIP.UserCode = Session("UserCode").ToString()
                    ListPro.Add(dtoIP)
                Next


            End With

            ' The list holds one DTO per grid item, so it is empty only when the grid has no items
            ' at all.
            If ListPro.Count <= 0 Then
                _Gen.RunScript(Me, "ShowError('Warning','Please select any procedure');", True)
                _Gen.RunScript(Me, "$('#RptProcedReq_TxtProcedurelist').focus();", True)
                btSave.Enabled = True
                txtDocName.Disabled = False
                DdlOutLets.Enabled = True
                Exit Sub
            End If
            ' Each header flag is true when at least one line carries it. ProcedureNo comes from
            ' the request number label, which is empty for a request not yet saved.
            If EditCount.Count > 0 Then
                dto.IsEdited = True
                dto.ProcedureNo = Div_Proc_ReqNo.InnerText
            Else
                dto.IsEdited = False
                dto.ProcedureNo = Div_Proc_ReqNo.InnerText
            End If
            If RemoveCount.Count > 0 Then
                dto.IsRemoved = True
                dto.ProcedureNo = Div_Proc_ReqNo.InnerText
            Else
                dto.IsRemoved = False
                dto.ProcedureNo = Div_Proc_ReqNo.InnerText
            End If
            If SaveCount.Count > 0 Then
                dto.IsSaved = True
                dto.ProcedureNo = Div_Proc_ReqNo.InnerText
            End If

            ' The package code is empty when no package was loaded. The pickup date is sent as
            ' Nothing.
            dto.PackageCode = hidPackage.Value
            dto.PicupDate = Nothing

            ' Module is passed here untrimmed, while the header's ModuleCode is the trimmed value.
            Dim retVal As Boolean = bl.SaveProcedureRequest(dto, ListPro, Request.Item("Module"))
            If retVal Then
                ' For the dialysis module, a successful save also asks DialysisBLL to change the
                ' pending status of the DVSLNO request value to "N".
                If Request.Item("Module") = "DL" Then
                    Dim bb As New DialysisBLL
                    bb.ChangePendInvgstStatus(Request.Item("DVSLNO"), "N")
                End If

                RunScript("ShowSuccess();")
                ' Called with no request number, so the grid is rebound empty with a fresh footer
                ' date and the history list is reloaded.
                FillRepeater()

                btSave.Enabled = True
                txtDocName.Disabled = False
                DdlOutLets.Enabled = True
                ' Clearing the label means the next save sends an empty ProcedureNo.
                Div_Proc_ReqNo.InnerHtml = ""
                _Gen.RunScript(Me, "$('.ReqNum').hide();", False)
                Clear()
            Else
                RunScript("ShowError('Error','Items cannot be saved');")
                btSave.Enabled = True
                txtDocName.Disabled = False
                DdlOutLets.Enabled = True
            End If


        Catch ex As Exception
            ' The log entry records the method name, the message and the raw URL. The user sees
            ' only a generic error.
            _Gen.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            btSave.Enabled = True
            txtDocName.Disabled = False
            DdlOutLets.Enabled = True
            _Gen.RunScript(Me, "ShowError('Error','Something wrong happens');", False)
        End Try
    End Sub

    ''' <summary>
    ''' Registers a script block for this response. The key is the current second plus a number from
    ''' Rnd, so several calls in one request are registered under different keys. addScriptTag does
    ''' not control the script element: it wraps the code in a document-ready handler. ScriptManager
    ''' adds the script tags itself because of the final True.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag = True Then Script = "$(document).ready(function() {   " & Script & "});"


        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & CStr(Rnd(1500)), Script, True)
    End Sub
    ''' <summary>
    ''' Drives the divMessage box. An empty message clears and hides it. Otherwise the text is shown
    ''' and, when bAutoHide is set, faded out after 6000 ms. The text is placed inside a
    ''' single-quoted script literal, so it must not contain a single quote or a line break.
    ''' </summary>
    Private Sub ShowMessage(ByVal sMessage As String, Optional bAutoHide As Boolean = True)

        Dim genfunbll As New GenFunction
        Dim sHTML As String

        If sMessage = "" Then
            sHTML = "$('#divMessage').html('').hide();"
        Else
            sHTML = "$('#divMessage').html('" & sMessage & "');$('#divMessage').show();"
            If bAutoHide = True Then
                sHTML = sHTML & "$('#divMessage').delay(6000).fadeOut('slow');"
            End If


        End If

        genfunbll.RunScript(Me, sHTML, False)

    End Sub

    ''' <summary>
    ''' Fills the common procedure dropdown from IPProcRequestBLL and keeps the table in
    ''' _DtCommnProc. A "0" placeholder is inserted at the top after binding.
    ''' </summary>
    Public Sub LoadCommonProc()
        Try
            Dim bll As New IPProcRequestBLL
            _DtCommnProc = bll.GetCommonProcPackage()
            DdlCommnProc.DataSource = _DtCommnProc
            DdlCommnProc.DataTextField = "COC_DESC"
            DdlCommnProc.DataValueField = "CO_CODE"
            DdlCommnProc.DataBind()
            DdlCommnProc.Items.Insert(0, New ListItem("--Select--", "0"))
        Catch ex As Exception
            Dim gen As New GenFunction
            gen.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            gen.RunScript(Me, "ShowError('Error','Something wrong happens');", False)
        End Try
    End Sub

    Private Sub FillCommonProc()
        Dim dtDataCProc As New DataTable
        dtDataCProc.Columns.Add("Slno")                  '0
        dtDataCProc.Columns.Add("Procedure")             '1
        dtDataCProc.Columns.Add("ProcedureCode")         '2   
        dtDataCProc.Columns.Add("Qty")                   '3
        dtDataCProc.Columns.Add("Removed")               '4              
        dtDataCProc.Columns.Add("Saved")                 '5
        dtDataCProc.Columns.Add("Edited")                '6
        dtDataCProc.Columns.Add("PR_SLNO")               '7
        dtDataCProc.Columns.Add("ItemSlno")              '8
        dtDataCProc.Columns.Add("BMC_SLNO")              '9
        dtDataCProc.Columns.Add("PAC_MARK")              '10
    End Sub
    ''' <summary>
    ''' Resets the doctor and package fields, unlocks the inputs, shows the doctor and outlet
    ''' sections and restores the panel heights. The grid is not changed.
    ''' </summary>
    Private Sub Clear()

        txtDocName.Value = ""
        HidDocCode.Value = ""
        txtPackage.Value = ""
        hidPackage.Value = ""
        txtPackage.Disabled = False
        btSave.Enabled = True
        txtDocName.Disabled = False
        DdlOutLets.Enabled = True
        _genfun.RunScript(Me, "$('.doctor').show();", False)
        _genfun.RunScript(Me, "$('.outlet').show();", False)
        _genfun.RunScript(Me, "$('#divdetl').css('height','80%');", False)
        _genfun.RunScript(Me, "$('.subHeader').css('height','85px');", False)
    End Sub
    ''' <summary>
    ''' Checks the session on every request. The first load follows a fixed order. Outlets must be
    ''' bound before the session's OutletCode is selected, because assigning a value that is not in
    ''' the list makes the setter throw. LoadInPatientInfo empties the doctor fields, so
    ''' setDefaultDoctor must run after it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _genfun.CheckSession()
        If Not IsPostBack Then
            ' Only the dialysis module hides the close button and warns when no billing outlet is
            ' configured.
            If Request.Item("Module") = "DL" Then
                DivRightCloseButton.Visible = False
                CheckBillOutlet()
            End If
            LoadLaboratory()
            FillRepeater()
            LoadInPatientInfo()
            divlistdetl.Visible = False
            LoadCommonProc()
            If Not IsNothing(Session("OutletCode")) Then
                DdlOutLets.SelectedValue = Session("OutletCode").ToString.Trim
            End If
            If Request.Item("CallFrom") = "PT" Then
                setDefaultDoctor()
            End If

        End If
        ' Registered scripts are not kept between requests, so the picker setup is registered
        ' again on every load, postbacks included.
        _genfun.RunScript(Me, "DrawPicker();", False)

    End Sub
    ''' <summary>
    ''' Handles the grid commands. The lines exist only as hidden inputs inside the rendered items.
    ''' AddRow and DeleteRow rebuild a DataTable from those inputs and rebind it, EditRow copies one
    ''' line into the footer, and ClearItem blanks the footer. Any exception is logged and shown as
    ''' a generic error.
    ''' </summary>
    Protected Sub RptProcedReq_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptProcedReq.ItemCommand
        Dim dtData As New DataTable
        Dim SlNo As Integer = 0
        Dim ItemSl As Integer = 0
        Dim _Gen As New GenFunction
        Dim drnew As DataRow
        Try
            dtData.Columns.Add("Slno")                  '0
            dtData.Columns.Add("Procedure")             '1
            dtData.Columns.Add("ProcedureCode")         '2
            dtData.Columns.Add("Qty")                   '3
            dtData.Columns.Add("FutureDate")            '4
            dtData.Columns.Add("Removed")               '5
            dtData.Columns.Add("Saved")                 '6
            dtData.Columns.Add("Edited")                '7
            dtData.Columns.Add("PR_SLNO")               '8
            dtData.Columns.Add("ItemSlno")              '9
            dtData.Columns.Add("BMC_SLNO")              '10
            dtData.Columns.Add("PAC_MARK")              '11
            dtData.Columns.Add("ProcedureCodeOld")      '12
            ' Registered before the command branches so the date picker is set up again after this
            ' postback, whichever command ran.
            _Gen.RunScript(Me, "DrawPicker();", False)
            Select Case e.CommandName
                Case "AddRow"

                    Dim cntlFoot As Control = RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0)

                    ' The name check reads the hidden TxtFootProcedurelist, which holds the chosen
                    ' procedure, not the visible text.
                    If DirectCast(cntlFoot.FindControl("TxtFootProcedurelist"), HtmlInputHidden).Value = "" Then
                        _Gen.RunScript(Me, "ShowError('Warning','Procedure name cannot be blank');", False)
                        DirectCast(cntlFoot.FindControl("TxtProcedurelist"), HtmlInputText).Focus()
                        Exit Sub
                    ElseIf DirectCast(cntlFoot.FindControl("TxtQty"), HtmlInputText).Value = "" Then
                        _Gen.RunScript(Me, "ShowError('Warning','Quantity cannot be blank');", False)
                        DirectCast(cntlFoot.FindControl("TxtQty"), HtmlInputText).Focus()
                        Exit Sub
                    ElseIf DirectCast(cntlFoot.FindControl("TxtQty"), HtmlInputText).Value <= 0 Then
                        _Gen.RunScript(Me, "ShowError('Warning','Quantity must be greater than zero');", False)
                        DirectCast(cntlFoot.FindControl("TxtQty"), HtmlInputText).Focus()
                        Exit Sub

                    End If
                    cntlFoot = Nothing
                    Dim Repeat As Repeater = RptProcedReq
                    dtData.Clear()
                    ' Each existing item becomes a row, numbered 1, 2, 3 in order. ItemSl ends as
                    ' the ItemSlno of the last row, not the largest one. A new line gets that
                    ' value plus 1: ItemSlno 1, 5, 2 gives 3, and an empty grid gives 1.
                    For i As Integer = 0 To RptProcedReq.Items.Count - 1
                        drnew = dtData.NewRow
                        SlNo = SlNo + 1
                        drnew.Item("Slno") = SlNo

                        drnew.Item("Procedure") = DirectCast(Repeat.Items(i).FindControl("hidProcedure"), HtmlInputHidden).Value
                        drnew.Item("ProcedureCode") = DirectCast(Repeat.Items(i).FindControl("hidProcedureCode"), HtmlInputHidden).Value
                        drnew.Item("ProcedureCodeOld") = hidProcedureCodeOldFOOTER.Value
                        drnew.Item("Qty") = DirectCast(Repeat.Items(i).FindControl("hidPickupQty"), HtmlInputHidden).Value

                        drnew.Item("FutureDate") = DirectCast(Repeat.Items(i).FindControl("hidFuturedate"), HtmlInputHidden).Value
                        drnew.Item("Saved") = DirectCast(Repeat.Items(i).FindControl("hidSaved"), HtmlInputHidden).Value
                        drnew.Item("Removed") = DirectCast(Repeat.Items(i).FindControl("hidRemoved"), HtmlInputHidden).Value
                        drnew.Item("Edited") = DirectCast(Repeat.Items(i).FindControl("hidEdited"), HtmlInputHidden).Value
                        drnew.Item("ItemSlno") = DirectCast(Repeat.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value
                        drnew.Item("PR_SLNO") = DirectCast(Repeat.Items(i).FindControl("hidPrSlNo"), HtmlInputHidden).Value
                        drnew.Item("BMC_SLNO") = "N"
                        drnew.Item("PAC_MARK") = "N"
                        ItemSl = drnew.Item("ItemSlno")
                        dtData.Rows.Add(drnew)
                    Next
                    Repeat = Nothing
                    Dim cntlFooter As Control = RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0)
                    ' Edit mode applies only when hdnMode is "E", as set by EditRow, and the
                    ' footer's ItemSlno matches an existing row. Otherwise the footer is treated
                    ' as a new line.
                    If Not dtData.Select("ItemSlno='" & DirectCast(cntlFooter.FindControl("hidFootItemSlno"), HtmlInputHidden).Value & "'").Count = 0 And hdnMode.Value = "E" Then
                        ' In edit mode the duplicate check leaves out the row being edited, so
                        ' keeping the same procedure and date is allowed.
                        If dtData.Select("ProcedureCode='" & DirectCast(cntlFooter.FindControl("hidFootprocedureCode"), HtmlInputHidden).Value & "' And FutureDate = '" & DirectCast(cntlFooter.FindControl("txtFootFuturedate"), HtmlInputText).Value & "' And ItemSlno<>'" & DirectCast(cntlFooter.FindControl("hidFootItemSlno"), HtmlInputHidden).Value & "'").Count > 0 Then
                            _Gen.RunScript(Me, "ShowError('Warning','Procedure already added');", False)
                            DirectCast(cntlFooter.FindControl("TxtProcedurelist"), HtmlInputText).Focus()
                            Exit Sub
                        Else
                            'edit values  
                            hdnMode.Value = ""
                            ' drnew now points at the existing row, so the assignments below
                            ' update that row in place. Edited is set to 1 so SaveProcedure sends
                            ' it with IsEdited and the old code.
                            drnew = dtData.Select("ItemSlno='" & DirectCast(cntlFooter.FindControl("hidFootItemSlno"), HtmlInputHidden).Value & "'").FirstOrDefault
                            drnew.Item("Edited") = 1
                        End If
                    Else
                        ' A new line is accepted only when no row has the same procedure code and
                        ' date text. It starts as unsaved, not removed and not edited, with
                        ' PR_SLNO 0.
                        If dtData.Select("ProcedureCode='" & DirectCast(cntlFooter.FindControl("hidFootprocedureCode"), HtmlInputHidden).Value & "' And FutureDate = '" & DirectCast(cntlFooter.FindControl("txtFootFuturedate"), HtmlInputText).Value & "'").Count = 0 Then
                            drnew = dtData.NewRow
                            SlNo = SlNo + 1
                            drnew.Item("SlNo") = SlNo
                            drnew.Item("Saved") = 0
                            drnew.Item("Removed") = 0
                            drnew.Item("Edited") = 0
                            drnew.Item("PR_SLNO") = 0
                            drnew.Item("BMC_SLNO") = "N"
                            drnew.Item("PAC_MARK") = "N"
                            drnew.Item("ItemSlno") = ItemSl + 1
                        Else
                            _Gen.RunScript(Me, "ShowError('Warning','Procedure already added');", False)
                            DirectCast(cntlFooter.FindControl("TxtProcedurelist"), HtmlInputText).Focus()
                            Exit Sub
                        End If

                    End If

                    ' These values come from the footer. For an edited row they overwrite the row
                    ' already in the table; for a new row they fill the detached row.
                    drnew.Item("Procedure") = DirectCast(cntlFooter.FindControl("TxtProcedurelist"), HtmlInputText).Value
                    drnew.Item("ProcedureCode") = DirectCast(cntlFooter.FindControl("hidFootprocedureCode"), HtmlInputHidden).Value
                    drnew.Item("Qty") = DirectCast(cntlFooter.FindControl("TxtQty"), HtmlInputText).Value
                    drnew.Item("FutureDate") = DirectCast(cntlFooter.FindControl("txtFootFuturedate"), HtmlInputText).Value

                    ' An edited row already sits in the table with these values, so it matches and
                    ' is not added again. A new row matches nothing and is appended.
                    If dtData.Select("ProcedureCode='" & DirectCast(cntlFooter.FindControl("hidFootprocedureCode"), HtmlInputHidden).Value & "' And FutureDate = '" & DirectCast(cntlFooter.FindControl("txtFootFuturedate"), HtmlInputText).Value & "'").Count = 0 Then
                        dtData.Rows.Add(drnew)
                    End If

                    cntlFooter = Nothing
                    ' After AcceptChanges the table is rebound, which rebuilds the footer, and
                    ' focus goes back to the procedure input.
                    dtData.AcceptChanges()
                    RptProcedReq.DataSource = dtData
                    RptProcedReq.DataBind()
                    RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0).FindControl("TxtProcedurelist").Focus()
                    ViewState("Added") = "Y"
                    ' Rebinding recreates the footer, so for a package request the procedure and
                    ' quantity inputs are disabled again here.
                    If hidPackage.Value <> "" Then
                        DirectCast(RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0).FindControl("TxtProcedurelist"), HtmlInputText).Disabled = True
                        DirectCast(RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0).FindControl("TxtQty"), HtmlInputText).Disabled = True
                    End If

                ' Copies the line whose ItemSlno equals the command argument into the footer
                ' inputs, both visible and hidden. Its code is stored in hidProcedureCodeOldFOOTER
                ' and hdnMode is set to "E". The grid is not rebound; the next AddRow writes the
                ' footer back into that line.
                Case "EditRow"
                    hdnMode.Value = "E"
                    Dim Repeat As Repeater = RptProcedReq
                    dtData.Clear()

                    For i As Integer = 0 To RptProcedReq.Items.Count - 1
                        If e.CommandArgument = DirectCast(Repeat.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value Then

                            Dim cntlEdit As Control = RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0)
                            DirectCast(cntlEdit.FindControl("TxtProcedurelist"), HtmlInputText).Value = DirectCast(RptProcedReq.Items(i).FindControl("hidProcedure"), HtmlInputHidden).Value
                            DirectCast(cntlEdit.FindControl("TxtFootProcedurelist"), HtmlInputHidden).Value = DirectCast(RptProcedReq.Items(i).FindControl("hidProcedure"), HtmlInputHidden).Value
                            DirectCast(cntlEdit.FindControl("hidFootprocedureCode"), HtmlInputHidden).Value = DirectCast(RptProcedReq.Items(i).FindControl("hidProcedureCode"), HtmlInputHidden).Value
                            hidProcedureCodeOldFOOTER.Value = DirectCast(RptProcedReq.Items(i).FindControl("hidProcedureCode"), HtmlInputHidden).Value
                            DirectCast(cntlEdit.FindControl("TxtQty"), HtmlInputText).Value = DirectCast(RptProcedReq.Items(i).FindControl("hidPickupQty"), HtmlInputHidden).Value
                            DirectCast(cntlEdit.FindControl("TxtFootQty"), HtmlInputHidden).Value = DirectCast(RptProcedReq.Items(i).FindControl("hidPickupQty"), HtmlInputHidden).Value
                            DirectCast(cntlEdit.FindControl("hidFootItemSlno"), HtmlInputHidden).Value = DirectCast(RptProcedReq.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value
                            DirectCast(cntlEdit.FindControl("txtFootFuturedate"), HtmlInputText).Value = DirectCast(RptProcedReq.Items(i).FindControl("hidFuturedate"), HtmlInputHidden).Value
                            If hidPackage.Value <> "" Then
                                DirectCast(cntlEdit.FindControl("TxtProcedurelist"), HtmlInputText).Disabled = True
                                DirectCast(cntlEdit.FindControl("TxtQty"), HtmlInputText).Disabled = True
                            End If
                            cntlEdit = Nothing
                        End If
                    Next
                    Repeat = Nothing
                Case "DeleteRow"
                    Dim Repeat As Repeater = RptProcedReq
                    dtData.Clear()
                    For i As Integer = 0 To RptProcedReq.Items.Count - 1
                        ' With a package loaded, every line is kept, and the branch below marks
                        ' each one Removed. Deleting any line therefore removes the whole package.
                        If Not hidPackage.Value = "" Or e.CommandArgument <> DirectCast(Repeat.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value Or DirectCast(Repeat.Items(i).FindControl("hidSaved"), HtmlInputHidden).Value = 1 Then
                            drnew = dtData.NewRow
                            SlNo = SlNo + 1

                            drnew.Item("Slno") = SlNo

                            drnew.Item("Procedure") = DirectCast(Repeat.Items(i).FindControl("hidProcedure"), HtmlInputHidden).Value
                            drnew.Item("ProcedureCode") = DirectCast(Repeat.Items(i).FindControl("hidProcedureCode"), HtmlInputHidden).Value
                            ' hidProcedureCodeOldFOOTER is overwritten for each kept line and ends
                            ' holding the code of the last kept line.
                            hidProcedureCodeOldFOOTER.Value = DirectCast(RptProcedReq.Items(i).FindControl("hidProcedureCode"), HtmlInputHidden).Value
                            drnew.Item("Qty") = DirectCast(Repeat.Items(i).FindControl("hidPickupQty"), HtmlInputHidden).Value

                            drnew.Item("FutureDate") = DirectCast(Repeat.Items(i).FindControl("hidFuturedate"), HtmlInputHidden).Value
                            drnew.Item("Saved") = DirectCast(Repeat.Items(i).FindControl("hidSaved"), HtmlInputHidden).Value
                            drnew.Item("Edited") = DirectCast(Repeat.Items(i).FindControl("hidEdited"), HtmlInputHidden).Value
                            If hidPackage.Value <> "" Then
                                drnew.Item("Removed") = 1
                            Else
                                ' Without a package, only the target line, when saved, becomes
                                ' Removed. Other lines keep their posted Removed value.
                                If e.CommandArgument = DirectCast(Repeat.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value And (DirectCast(Repeat.Items(i).FindControl("hidSaved"), HtmlInputHidden).Value) = 1 Then
                                    drnew.Item("Removed") = 1
                                Else
                                    drnew.Item("Removed") = DirectCast(Repeat.Items(i).FindControl("hidRemoved"), HtmlInputHidden).Value
                                End If
                            End If
                            drnew.Item("ItemSlno") = DirectCast(Repeat.Items(i).FindControl("hidItemSlno"), HtmlInputHidden).Value

                            ItemSl = drnew.Item("ItemSlno")

                            drnew.Item("BMC_SLNO") = "N"
                            drnew.Item("PAC_MARK") = "N"

                            drnew.Item("PR_SLNO") = DirectCast(Repeat.Items(i).FindControl("hidPrSlNo"), HtmlInputHidden).Value
                            dtData.Rows.Add(drnew)
                        End If
                    Next
                    dtData.AcceptChanges()
                    RptProcedReq.DataSource = dtData
                    RptProcedReq.DataBind()
                    RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0).FindControl("TxtProcedurelist").Focus()
                    ' For a request that has no number yet, removing the package also clears the
                    ' package fields, unlocks the package box and shows the .noclass elements
                    ' again.
                    If hidPackage.Value <> "" Then
                        If Div_Proc_ReqNo.InnerText.Trim = "" Then
                            txtPackage.Value = ""
                            hidPackage.Value = ""
                            txtPackage.Disabled = False
                            RunScript("$('.noclass').show();", True)
                        End If
                    End If
                    Repeat = Nothing

                ' Blanks the footer's procedure, quantity and date inputs. The date is then set
                ' back to today by the step that follows the Select block.
                Case "ClearItem"
                    Dim cntlFootBind As Control = RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0)
                    DirectCast(cntlFootBind.FindControl("TxtFootProcedurelist"), HtmlInputHidden).Value = ""
                    DirectCast(cntlFootBind.FindControl("TxtProcedurelist"), HtmlInputText).Value = ""
                    DirectCast(cntlFootBind.FindControl("TxtQty"), HtmlInputText).Value = ""
                    DirectCast(cntlFootBind.FindControl("txtFootFuturedate"), HtmlInputText).Value = ""
                    cntlFootBind = Nothing


            End Select
            ' Every command except EditRow resets the footer date to today in dd/MM/yyyy. EditRow
            ' keeps the date copied from the selected line.
            If e.CommandName <> "EditRow" Then
                Dim cntlFootDate As Control = RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0)
                DirectCast(cntlFootDate.FindControl("txtFootFuturedate"), HtmlInputText).Value = DateTime.Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
                cntlFootDate = Nothing
            End If

        Catch ex As Exception
            _Gen.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            _Gen.RunScript(Me, "ShowError('Error','Something Wrong Happens');", False)
        End Try
    End Sub

    ''' <summary>
    ''' For the footer, loads the containers into _DtCont and copies them into a two-column table
    ''' after a "--Select--" row. For data items, hides any line whose Removed value is 1.
    ''' </summary>
    Protected Sub RptProcedReq_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles RptProcedReq.ItemDataBound
        If e.Item.ItemType = ListItemType.Footer Then
            Try
                Dim bl As New InPatientBLL
                _DtCont = bl.GetContainers()
                Dim dtddl As New DataTable
                dtddl.Columns.Add("PPC_CONTAINER")
                dtddl.Columns.Add("PPC_CODE")
                Dim dr As DataRow = dtddl.NewRow
                ' The placeholder row holds no container code, so only real containers carry a
                ' PPC_CODE.
                dr.Item("PPC_CODE") = Nothing
                dr.Item("PPC_CONTAINER") = "--Select--"
                dtddl.Rows.Add(dr)
                For Each row In _DtCont.Rows
                    dr = dtddl.NewRow()
                    dr("PPC_CODE") = row("PPC_CODE")
                    dr("PPC_CONTAINER") = row("PPC_CONTAINER")
                    dtddl.Rows.Add(dr)
                Next
            Catch ex As Exception
                Dim gen As New GenFunction
                gen.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            End Try
        End If
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            ' The hidden item stays in the repeater's Items, so the loops in SaveProcedure and
            ' ItemCommand still read its values.
            If DirectCast(e.Item.FindControl("hidRemoved"), HtmlInputHidden).Value = 1 Then
                e.Item.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides the dictionary panel and resets hdnChanged to 0 before saving.
    ''' </summary>
    Protected Sub btSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btSave.Click
        _genfun.RunScript(Me, "  $('#divDictionary').hide();", True)
        hdnChanged.Value = 0
        SaveProcedure()
    End Sub

    ''' <summary>
    ''' Opens a request from the history list. The outlet and doctor come from hidden fields in the
    ''' clicked row, and its lines are loaded through FillRepeater. FillRepeater re-enables the
    ''' doctor and outlet inputs, so they are locked again only after it returns.
    ''' </summary>
    Protected Sub RptItemDetails_ItemCommand(source As Object, e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles RptItemDetails.ItemCommand
        Select Case e.CommandName
            Case "ViewRow"
                Dim ReqNo1 As String = e.CommandArgument.ToString()
                Dim LabCode As String = ""
                Dim DocCode As String = ""
                Dim DocName As String = ""

                LabCode = DirectCast(e.Item.FindControl("hdnoutletCode"), HtmlInputHidden).Value
                DocCode = DirectCast(e.Item.FindControl("hdnDoctorCode"), HtmlInputHidden).Value
                DocName = DirectCast(e.Item.FindControl("hdndocName"), HtmlInputHidden).Value
                ' The outlet code from the history row must exist in the outlet list, because the
                ' SelectedValue setter throws for a value that is not listed.
                DdlOutLets.SelectedValue = LabCode
                divlistdetl.Visible = False
                divprocdetl.Visible = True
                LoadInPatientInfo(ReqNo1, LabCode, DocCode, DocName)

                FillRepeater(ReqNo1)

                ' Shows the request number. SaveProcedure reads it back as ProcedureNo, so later
                ' saves act on this request.
                Div_Proc_ReqNo.InnerHtml = ReqNo1.Trim()
                Dim genfunbll As New GenFunction
                genfunbll.RunScript(Me, "DrawPicker();", False)
                genfunbll.RunScript(Me, "$('.ReqNum').show();", False)
                btnCancel.Visible = False
                txtDocName.Disabled = True
                DdlOutLets.Enabled = False
                genfunbll.RunScript(Me, "$('.doctor').show();", False)
                genfunbll.RunScript(Me, "$('.outlet').show();", False)
                btnView.Visible = True
        End Select
    End Sub



    ''' <summary>
    ''' Switches back to the history list. Saving is disabled, the request number, doctor and outlet
    ''' sections are hidden, and the panel heights are restored.
    ''' </summary>
    Protected Sub btnView_Click(sender As Object, e As System.EventArgs) Handles btnView.Click
        Dim genfunbll As New GenFunction
        btSave.Enabled = False
        txtDocName.Disabled = False
        DdlOutLets.Enabled = True
        genfunbll.RunScript(Me, "DrawPicker();", False)
        divlistdetl.Visible = True
        divprocdetl.Visible = False
        btnCancel.Visible = True
        genfunbll.RunScript(Me, "$('.ReqNum').hide();", False)
        genfunbll.RunScript(Me, "$('.doctor').hide();", False)
        genfunbll.RunScript(Me, "$('.outlet').hide();", False)
        genfunbll.RunScript(Me, "$('#divdetl').css('height','80%');", False)
        genfunbll.RunScript(Me, "$('.subHeader').css('height','85px');", False)
        btnView.Visible = False
    End Sub

    ''' <summary>
    ''' Leaves the history list for a blank entry. The header and package are cleared, an empty grid
    ''' is bound, and the entry panel is shown.
    ''' </summary>
    Protected Sub btnCancel_Click(sender As Object, e As System.EventArgs) Handles btnCancel.Click
        Clear()
        Dim genfunbll As New GenFunction
        genfunbll.RunScript(Me, "DrawPicker();", False)
        hidPackage.Value = ""
        txtPackage.Value = ""
        txtPackage.Disabled = False
        FillRepeater()
        divlistdetl.Visible = False

        divprocdetl.Visible = True
        btnCancel.Visible = False
        btnView.Visible = True
    End Sub

    ''' <summary>
    ''' Changing the outlet discards every grid line by binding an empty table with the same columns
    ''' as FillRepeater's empty bind. The footer date is then set back to today.
    ''' </summary>
    Protected Sub DdlOutLets_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles DdlOutLets.SelectedIndexChanged
        Dim dtData As New DataTable

        dtData.Columns.Add("Slno")                  '0
        dtData.Columns.Add("Procedure")             '1
        dtData.Columns.Add("ProcedureCode")         '2
        dtData.Columns.Add("Priority")              '3
        dtData.Columns.Add("PickContainer")         '4
        dtData.Columns.Add("PickContainerCode")     '5
        dtData.Columns.Add("PickBy")                '6
        dtData.Columns.Add("PickDate")              '7
        dtData.Columns.Add("PickTime")              '8
        dtData.Columns.Add("PickTimeCode")          '9
        dtData.Columns.Add("Qty")                   '10
        dtData.Columns.Add("FutureDate")            '11
        dtData.Columns.Add("Removed")               '12 
        dtData.Columns.Add("Saved")                 '13    
        dtData.Columns.Add("PR_SLNO")               '14
        dtData.Columns.Add("ItemSlno")              '15
        dtData.Columns.Add("BMC_SLNO")              '16
        dtData.Columns.Add("PAC_MARK")              '17
        dtData.Columns.Add("Edited")                '18
        RptProcedReq.DataSource = dtData
        RptProcedReq.DataBind()
        _genfun.RunScript(Me, "Procdatafocus();", False)
        Dim cntlFootDate As Control = RptProcedReq.Controls(RptProcedReq.Controls.Count - 1).Controls(0)
        DirectCast(cntlFootDate.FindControl("txtFootFuturedate"), HtmlInputText).Value = DateTime.Now.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
        cntlFootDate = Nothing

    End Sub
    ''' <summary>
    ''' Reads the dialysis parameters of the session's hospital and warns when the billing outlet is
    ''' missing. No rows, an empty value and a database null all give the warning, because DBNull's
    ''' ToString is an empty string. Exceptions are only logged.
    ''' </summary>
    Private Sub CheckBillOutlet()
        Dim gen As New GenFunction
        Dim BillOutlet As String = ""
        Try
            Dim bll As New DialysisBLL
            Dim dt As New DataTable
            dt = bll.GetDialysisParams(Session("HoCode"))
            If Not (IsNothing(dt)) And dt.Rows.Count > 0 Then
                BillOutlet = IIf(IsDBNull(dt.Rows(0)("Dpc_Billoutlet").ToString), "", dt.Rows(0)("Dpc_Billoutlet").ToString)
            End If
            If BillOutlet = "" Then
                _genfun.RunScript(Me, "ShowError('Warning', 'Please set billing outlet in parameter setting');", False)
            End If
        Catch ex As Exception
            gen.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Pre-selects the doctor given in the DoCode request value, with single quotes doubled inside
    ''' the filter. The name is filled only when the lookup finds a row, but the code is stored
    ''' either way.
    ''' </summary>
    Private Sub setDefaultDoctor()
        Try
            Dim _dtDocDetails As New DataTable
            Dim bll As New DoctorBLL
            _dtDocDetails = bll.GetDatatable("A.DO_CODE='" + Replace(Request.Item("DoCode"), "'", "''") + "'", "", "", "")
            If _dtDocDetails.Rows.Count > 0 Then
                txtDocName.Value = _dtDocDetails.Rows(0).Item("DocName")
            End If
            HidDocCode.Value = Request.Item("DoCode")
        Catch ex As Exception
            Dim _Gen As New GenFunction
            _Gen.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the grid with the procedures of the selected package. Each line is dated today,
    ''' numbered in order with ItemSlno equal to Slno, and marked unsaved, not removed and not
    ''' edited. The quantity comes from UNITS through Val: "2" gives 2 and text that is not numeric
    ''' gives 0. When the package returns no rows, the grid and package box are left as they were.
    ''' </summary>
    Protected Sub btSearchByPack_ServerClick(sender As Object, e As System.EventArgs) Handles btSearchByPack.ServerClick
        Try
            Dim dtData As New DataTable
            Dim dtPack As New DataTable
            dtData.Columns.Add("Slno")                  '0
            dtData.Columns.Add("Procedure")             '1
            dtData.Columns.Add("ProcedureCode")         '2   
            dtData.Columns.Add("Qty")                   '3
            dtData.Columns.Add("FutureDate")            '4
            dtData.Columns.Add("Removed")               '5              
            dtData.Columns.Add("Saved")                 '6
            dtData.Columns.Add("Edited")                '7
            dtData.Columns.Add("PR_SLNO")               '8
            dtData.Columns.Add("ItemSlno")              '9
            dtData.Columns.Add("BMC_SLNO")              '10
            dtData.Columns.Add("PAC_MARK")              '11
            dtData.Columns.Add("ProcedureCodeOld")      '12

            Dim BillingBll As New BillingBLL
            Dim SlNo As Integer = 0
            Dim drnew As DataRow
            Dim FutureDate As String = Date.Today.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
            ' The package code comes from hidPackage, so a package must have been chosen on the
            ' client before this button is used.
            dtPack = BillingBll.Billing_GetProcedureByPackage(Session("HoCode"), hidPackage.Value, "", "", "", "", "")

            If dtPack.Rows.Count > 0 Then

                For Each dr As DataRow In dtPack.Rows
                    drnew = dtData.NewRow
                    SlNo = SlNo + 1
                    drnew.Item("Slno") = SlNo
                    drnew.Item("Procedure") = dr.Item("Procedure")
                    drnew.Item("ProcedureCode") = dr.Item("PROCEDURECODE")
                    drnew.Item("ProcedureCodeOld") = dr.Item("PROCEDURECODE")
                    drnew.Item("Qty") = Val(dr.Item("UNITS").ToString())
                    drnew.Item("FutureDate") = FutureDate
                    drnew.Item("Saved") = "0"
                    drnew.Item("Removed") = "0"
                    drnew.Item("Edited") = "0"
                    drnew.Item("ItemSlno") = SlNo
                    drnew.Item("PR_SLNO") = ""
                    drnew.Item("BMC_SLNO") = "N"
                    drnew.Item("PAC_MARK") = "N"
                    dtData.Rows.Add(drnew)
                Next
                RptProcedReq.DataSource = dtData
                RptProcedReq.DataBind()
                ' After the bind, the page moves focus to the procedure data and hides the
                ' .noclass elements. The package box is locked so the loaded package stays fixed
                ' until it is removed through DeleteRow or Cancel.
                _genfun.RunScript(Me, "Procdatafocus();$('.noclass').hide();", False)
                txtPackage.Disabled = True
            End If

        Catch ex As Exception
            Dim _Gen As New GenFunction
            _Gen.AddToLogFile("Method : " & MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try

    End Sub
End Class
