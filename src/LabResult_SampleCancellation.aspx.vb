Imports System.Reflection.MethodBase
Imports System.Web
Imports System.IO
Imports System.Data
Imports System.Web.UI
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core
Imports System.Text
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class LabResult_SampleCancellation
    Inherits System.Web.UI.Page
    ''GLobal Declaration
    Dim _genFun As New GenFunction
    ''' <summary>
    ''' On the first request this loads the user's rights, builds the search-type list, sets both
    ''' dates to today, reads the lab parameter that picks dropdown or free-text cancel reasons,
    ''' disables Update and Close, and then runs a search. The date-picker and pagination scripts
    ''' below are registered on every request, postbacks included.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The session check runs before any Session value is read further down.
        _genFun.CheckSession()
        If Not Page.IsPostBack Then
            ' LoadRights must run before CheckAcceptedRights, which reads the table this stores in
            ' ViewState("Rights").
            LoadRights()
            FillcmbWiseSelection()
            txtFromDate.Value = _genFun.GetDateString(Date.Now.Date, "dd/MM/yyyy")
            txtToDate.Value = _genFun.GetDateString(Date.Now.Date, "dd/MM/yyyy")
            Dim objlabParam As New LABParameterSettingDTO()
            Dim objLR As New LabResultBLL()
            objlabParam = objLR.GetLabParameter(Session("HoCode"), Session("LbCode"))
            ' A value of "Y" means cancel reasons come from a master list. Search and
            ' btnUpdate_Click both branch on this hidden field, so it has to be set before the
            ' Search call below. Keeping it in a hidden field lets it survive postbacks.
            hdnCancelReasonParam.Value = objlabParam.ShowCancelReason
            ' Both buttons start disabled; Search re-enables them only when it returns rows.
            _genFun.RunScript(Me, "$('#btnUpdate').attr('disabled', 'disabled');", True)
            _genFun.RunScript(Me, "$('#btnclose').attr('disabled', 'disabled');", True)
            txtSeachId.Focus()
            Search()
        End If
        _genFun.RunScript(Me, "FromDatePicker();ToDatePicker();SetPagination();", True)
    End Sub
    ''' <summary>
    ''' Appends the search types to cmbCancelSearchType: Patient, Bill and Sample always, and
    ''' Service only when the parameter allows it. It also stores the sample-collection flag for the
    ''' save. It is called only on the first load, since a second call would add duplicate items.
    ''' </summary>
    Public Sub FillcmbWiseSelection()
        Try
            Dim objlabRes As New LabResultBLL()
            Dim objLabParam As LABParameterSettingDTO
            Dim Labcode As String = ""
            ' With no lab code in the session, the outlet looked up for the hospital code is used
            ' to read the parameters.
            If IsNothing(Session("LbCode")) = True Then
                Labcode = (New LabResultBLL()).GetLabOutLet(Session("HoCode").ToString().Trim()).Trim()
            Else
                Labcode = Session("LbCode").ToString()
            End If
            objLabParam = objlabRes.GetLabParameter(Session("HoCode"), Labcode)
            Dim item1 As New ListItem("Patient ID", "PW")
            cmbCancelSearchType.Items.Add(item1)
            item1 = New ListItem("Bill #", "BW")
            cmbCancelSearchType.Items.Add(item1)
            item1 = New ListItem("Sample #", "SW")
            cmbCancelSearchType.Items.Add(item1)

            ' The "SR" option appears only when EnableSrvceNosearch is "Y".
            If objLabParam.EnableSrvceNosearch = "Y" Then
                item1 = New ListItem("Service #", "SR")
                cmbCancelSearchType.Items.Add(item1)
            End If
            ' btnUpdate_Click copies this flag into each cancellation record's SampCollRequired.
            hidSampCollRequired.Value = objLabParam.SCRequired

        Catch ex As Exception
            ' Errors are only logged, so the dropdown may be left partly filled while the page
            ' carries on.
            Dim _genFun As New GenFunction()
            _genFun.AddToLogFile("Method : " & GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the user's menu rows for "LR"/"S" and keeps the whole DataTable in ViewState, so it
    ''' travels with the page between requests.
    ''' </summary>
    Private Sub LoadRights()
        Dim objMenu As New MenuBLL()
        Dim objData As New DataTable()
        Dim sb As New StringBuilder()
        Dim path As String = ""
        objData = objMenu.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "LR", "S", "")

        Me.ViewState("Rights") = objData
    End Sub
    ''' <summary>
    ''' Checks both dates, builds a SQL fragment of " AND ..." clauses, passes it to
    ''' GetSampleCancellationData and binds the repeater. Each failed check shows a warning, focuses
    ''' the field and exits; the Finally block still registers SetPagination.
    ''' </summary>
    Sub Search(Optional ByVal fromsave As Boolean = False)
        Try
            Dim objData As New DataTable()
            Dim objlabRes As New LabResultBLL()
            Dim Condition As String = ""
            Dim FromDate, ToDate As Date
            If txtFromDate.Value.Trim.Length <= 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','From date cannot be blank  ');", True)
                txtFromDate.Focus()
                _genFun.RunScript(Me, "SetPagination();", True)

                Exit Sub
            End If
            If txtToDate.Value.Trim.Length <= 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','To date cannot be blank  ');", True)
                txtToDate.Focus()
                _genFun.RunScript(Me, "SetPagination();", True)
                Exit Sub
            End If
            ' Dates must be day-first (dd/MM/yyyy); the parsed values fill FromDate and ToDate,
            ' which are used in the date clauses.
            If _genFun.ConvertToDate(txtFromDate.Value.Trim, FromDate, "dd/MM/yyyy") = False Then
                _genFun.RunScript(Me, "ShowError('Warning','Invalid from date  ');", True)
                txtFromDate.Focus()
                _genFun.RunScript(Me, "SetPagination();", True)
                Exit Sub
            End If
            If _genFun.ConvertToDate(txtToDate.Value.Trim, ToDate, "dd/MM/yyyy") = False Then
                _genFun.RunScript(Me, "ShowError('Warning','Invalid to date  ');", True)
                txtToDate.Focus()
                _genFun.RunScript(Me, "SetPagination();", True)
                Exit Sub
            End If

            ' The search text is read according to the selected type. Single quotes are doubled so
            ' the text stays inside the SQL literal, for example a'b becomes a''b.
            Select Case (cmbCancelSearchType.Value)
                Case "PW"
                    If txtSeachId.Value.Trim.Length > 0 Then
                        ' The patient number goes through PatientNumberConvert and is written back
                        ' into the box, so the user sees the value that was searched.
                        txtSeachId.Value = New PatientBLL().PatientNumberConvert(txtSeachId.Value.Trim)
                        Condition = Condition & " AND billmast.pt_no  ='" & txtSeachId.Value.Trim().Replace("'", "''") & "' "
                    End If
                Case "BW"
                    If txtSeachId.Value.Trim.Length > 0 Then
                        ' Bill numbers are left-padded with zeros to six characters, so "42"
                        ' becomes "000042" and longer values stay as they are. The padded value is
                        ' written back into the box.
                        txtSeachId.Value = txtSeachId.Value.Trim().PadLeft(6, "0"c)
                        Condition = Condition & " AND billmast.bm_no  ='" & txtSeachId.Value.Trim().Replace("'", "''") & "' "
                    End If
                Case "SW"
                    If txtSeachId.Value.Trim.Length > 0 Then
                        Condition = Condition & " AND testresult.smc_slno  ='" & txtSeachId.Value.Trim().Replace("'", "''") & "' "
                    End If
                Case "SR"
                    ' Unlike the other types, this clause is added even when the box is empty. It
                    ' does an upper-cased substring match on the patient's service number through
                    ' a subquery on PATIENT.
                    Condition = Condition & " AND (SELECT upper(PATIENT.PTC_SERVNO) FROM PATIENT WHERE PATIENT.PT_NO    =billmast.pt_no) like '%" & txtSeachId.Value.Trim.ToUpper.Replace("'", "''") & "%' "
            End Select
            ' The range includes both ends. TRUNC removes the time of day, so bills from any time
            ' on the To date match.
            Condition = Condition & " AND TRUNC(billmast.BMD_DATE )      >= to_date('" & New GenFunction().GetDateString(FromDate, "dd/MM/yyyy") & "','dd/MM/yyyy') "
            Condition = Condition & " AND TRUNC(billmast.BMD_DATE)       <= to_date('" & New GenFunction().GetDateString(ToDate, "dd/MM/yyyy") & "','dd/MM/yyyy') "
            ' A row is kept only if it belongs to the session lab. A delivered sample
            ' (TSC_SMPDELIVERED 'Y') must have LABOUTLET equal to the lab code. Any other value,
            ' with null read as 'N', must instead have TSC_FRLABOUTLET equal to it.
            Condition = Condition & "  AND  (case when (NVL(testresult.TSC_SMPDELIVERED,'N')='Y') and (testresult.LABOUTLET            ='" & Session("LbCode") & "') then 1 when (NVL(testresult.TSC_SMPDELIVERED,'N') <>'Y') and  (testresult.TSC_FRLABOUTLET='" & Session("LbCode") & "') then 1 else 0  end) = 1 "
            objData = objlabRes.GetSampleCancellationData(Condition)
            If objData.Rows.Count > 0 Then
                Me.rptCancelGrid.DataSource = objData
                Me.rptCancelGrid.DataBind()
                _genFun.RunScript(Me, "$('#btnUpdate').removeAttr('disabled');", True)
                _genFun.RunScript(Me, "$('#btnclose').removeAttr('disabled');", True)
                Dim i As Integer
                With rptCancelGrid
                    For i = 0 To rptCancelGrid.Items.Count - 1
                        ' Each row shows either the reason dropdown (parameter "Y") or the text
                        ' box. The dropdown is filled from the reason master for every row, with
                        ' "--Select--" (value "0") at index 0, which btnUpdate_Click treats as no
                        ' choice.
                        If hdnCancelReasonParam.Value = "Y" Then
                            DirectCast(rptCancelGrid.Items(i).FindControl("txtCancelReason"), HtmlInputText).Visible = False
                            DirectCast(rptCancelGrid.Items(i).FindControl("ddlCancelreason"), DropDownList).Visible = True
                            Dim ddlcancelreason As New DropDownList
                            Dim objlabRes1 As New LabResultBLL()
                            ddlcancelreason = DirectCast(rptCancelGrid.Items(i).FindControl("ddlCancelreason"), DropDownList)
                            Dim dt1 As DataTable
                            dt1 = objlabRes1.GetLabCancelReasonMaster()
                            If Not IsNothing(objData) And objData.Rows.Count > 0 Then
                                ddlcancelreason.DataSource = dt1
                                ddlcancelreason.DataTextField = "RSC_DESC"
                                ddlcancelreason.DataValueField = "RS_CODE"
                                ddlcancelreason.DataBind()
                                ddlcancelreason.Items.Insert(0, New ListItem("--Select--", "0"))
                            Else
                                ddlcancelreason.Items.Insert(0, New ListItem("--Select--", "0"))
                            End If

                        Else
                            DirectCast(rptCancelGrid.Items(i).FindControl("txtCancelReason"), HtmlInputText).Visible = True
                            DirectCast(rptCancelGrid.Items(i).FindControl("ddlCancelreason"), DropDownList).Visible = False
                        End If
                    Next
                End With

            End If

            ' An empty result is still bound so earlier rows are cleared; the buttons are not
            ' re-enabled on this path.
            If objData.Rows.Count <= 0 Then
                Me.rptCancelGrid.DataSource = objData
                Me.rptCancelGrid.DataBind()
                _genFun.RunScript(Me, "SetPagination();", True)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
            _genFun.RunScript(Me, "ShowError('Error','Failed to load cancellation details  ');", True)
        Finally
            _genFun.RunScript(Me, "SetPagination();", True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs Search with the current inputs; SetPagination is registered again in Finally.
    ''' </summary>
    Protected Sub BtnSearch_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSearch.ServerClick
        Try
            Search()
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")

            _genFun.RunScript(Me, "ShowError('Error','Failed to load cancellation details  ');", True)
        Finally
            _genFun.RunScript(Me, "SetPagination();", True)
        End Try

    End Sub
    ''' <summary>
    ''' Returns True when the cached rights table has a row whose CMENU_UNIQUEID is
    ''' 'ALLOW_CANCEL_ACCEPTED_SAMPLE'. It depends on LoadRights having stored the table; without
    ''' it, DirectCast gives Nothing and the Select call fails.
    ''' </summary>
    Protected Function CheckAcceptedRights() As Boolean
        Dim cnt As Integer = 0
        cnt = DirectCast(Me.ViewState("Rights"), DataTable).Select("CMENU_UNIQUEID='ALLOW_CANCEL_ACCEPTED_SAMPLE'").Count

        If cnt > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds one record per checked row. The first checked row with a missing reason or an
    ''' unparsable bill date stops the save, so nothing is sent. Otherwise all records go to
    ''' UpdateSampleCancellation in one call, and success reloads the grid.
    ''' </summary>
    Protected Sub btnUpdate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        Try
            Dim Cancedata As New List(Of LabResultVerifyDTO)()
            Dim objlabRes As New LabResultBLL()
            Dim Count As Integer = 0
            For Each cancel As RepeaterItem In rptCancelGrid.Items
                If DirectCast(cancel.FindControl("ChkMark"), HtmlInputCheckBox).Checked = True Then 'check mark is checked
                    If hdnCancelReasonParam.Value = "Y" Then
                        ' Index 0 is the "--Select--" placeholder and -1 means nothing is
                        ' selected; both count as no reason.
                        If DirectCast(cancel.FindControl("ddlCancelreason"), DropDownList).SelectedIndex <= 0 Then
                            _genFun.RunScript(Me, "ShowError('Warning','Please select cancel reason  ');", True)
                            DirectCast(cancel.FindControl("ddlCancelreason"), DropDownList).Focus()
                            _genFun.RunScript(Me, "SetPagination();", True)
                            Exit Sub
                        End If
                    Else
                        If DirectCast(cancel.FindControl("txtCancelReason"), HtmlInputText).Value.Trim.Length <= 0 Then
                            _genFun.RunScript(Me, "ShowError('Warning','Please enter cancel reason  ');", True)
                            DirectCast(cancel.FindControl("txtCancelReason"), HtmlInputText).Focus()
                            _genFun.RunScript(Me, "SetPagination();", True)
                            Exit Sub
                        End If
                    End If

                    Dim Labcancel As New LabResultVerifyDTO()
                    ' Count matches Cancedata.Count and is used only to detect that no rows were
                    ' checked.
                    Count = Count + 1
                    With Labcancel
                        ' Row identifiers come from hidden fields in each repeater item, while the
                        ' hospital and user codes come from the session.
                        .BmcSlno = DirectCast(cancel.FindControl("hidBmcSlno"), HtmlInputHidden).Value.Trim
                        .BmcCnt = DirectCast(cancel.FindControl("hidBmcCnt"), HtmlInputHidden).Value.Trim
                        .MultiHospitalCode = Session("HoCode")
                        .PdCode = DirectCast(cancel.FindControl("hidMainPdCode"), HtmlInputHidden).Value.Trim
                        .PdCodeSub = DirectCast(cancel.FindControl("hidSubPdCode"), HtmlInputHidden).Value.Trim
                        .PtNo = DirectCast(cancel.FindControl("hidPtNo"), HtmlInputHidden).Value.Trim
                        .ProDescription = DirectCast(cancel.FindControl("hidProdesc"), HtmlInputHidden).Value.Trim
                        .UserCode = Session("UserCode")
                        .SmcSlno = DirectCast(cancel.FindControl("hidSmcSlno"), HtmlInputHidden).Value.Trim
                        ' The bill date is parsed with a 12-hour clock and an AM/PM marker, unlike
                        ' the day-only search dates, and goes straight into BmDate.
                        If _genFun.ConvertToDate(DirectCast(cancel.FindControl("hidBillDate"), HtmlInputHidden).Value.Trim, .BmDate, "dd/MM/yyyy hh:mm:ss tt") = False Then
                            _genFun.RunScript(Me, "ShowError('Warning','Invalid bill date format  ');", True)
                            _genFun.RunScript(Me, "SetPagination();", True)
                            Exit Sub
                        End If
                        If hdnCancelReasonParam.Value = "Y" Then
                            ' In dropdown mode the stored reason is the description text, not the
                            ' RS_CODE value.
                            .CancelReason = DirectCast(cancel.FindControl("ddlCancelreason"), DropDownList).SelectedItem.Text
                        Else
                            .CancelReason = DirectCast(cancel.FindControl("txtCancelReason"), HtmlInputText).Value.Trim
                        End If
                        .SampCollRequired = hidSampCollRequired.Value.Trim()
                    End With

                    Cancedata.Add(Labcancel)
                End If
            Next
            ' With no checked rows, a warning is shown and nothing is saved.
            If Count <= 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','No data found for save  ');", True)
                Exit Sub
            End If
            Dim result As Boolean = False
            result = objlabRes.UpdateSampleCancellation(Cancedata)
            If result = True Then
                _genFun.RunScript(Me, "ShowError('Info','Cancelled successfully  ');", True)
                _genFun.RunScript(Me, "SetPagination();", True)
                ' The grid is reloaded with the current filters to show the updated state after
                ' cancelling.
                Search(True)
            Else
                _genFun.RunScript(Me, "ShowError('Error','Error on save  ');", True)
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
            _genFun.RunScript(Me, "ShowError('Error','Failed to load cancellation details  ');", True)
        End Try
    End Sub
End Class
