Imports System.Web.UI
Imports Cylaza.Mediware.CAS.Core
Imports System.Web
Imports Cylaza.Mediware.CAS.Domain
Imports System.Globalization

Partial Class Pharmacy_PhPettyCash
    Inherits System.Web.UI.Page
    Dim _genFun As New GenFunction
    Dim _hospSettingDto As New HospitalSettingsDto
    ''' <summary>
    ''' Number of decimal places for amounts, read from the hospital record on every request. Page
    ''' fields are rebuilt for each postback, so Page_Load must refill this before any handler
    ''' formats an amount.
    ''' </summary>
    Dim _decimalCount As Decimal
    Dim _settingsBll As New SettingsBLL
    Dim _phPettyCashBll As New PhPettyCashBLL

#Region "Page Events"
    ''' <summary>
    ''' Runs on every request. It checks the session, then reloads the settings and the decimal
    ''' count, because handlers that run after Page_Load depend on them. The form is seeded only on
    ''' the first request.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim currentDate As DateTime
        Dim strDate As String
        Try
            _genFun.CheckSession()
            _hospSettingDto = _settingsBll.GetHospitalSettings()

            Dim hospitalDto As HospitalDto
            Dim hospitalBll As New HospitalBLL()
            Dim hospitalCriteria As New Criteria
            ' Retrieve is given an empty Criteria and the first row is taken. If no hospital row
            ' comes back, the index throws, the exception is logged, and the rest of the load is
            ' skipped.
            hospitalDto = hospitalBll.Retrieve(hospitalCriteria)(0)
            _decimalCount = hospitalDto.HospitalDecimal

            If IsPostBack = False Then
                strDate = _phPettyCashBll.GetWorkDate(Session("PHCode"), Session("HoCode"))
                ' The work date comes back as text and is parsed with the same dd/MM/yyyy pattern
                ' the save and update paths use. The label is then written with InvariantCulture,
                ' so the separator stays "/" whatever the server culture is.
                _genFun.ConvertToDate(strDate, currentDate, "dd/MM/yyyy")

                lblDate.InnerText = currentDate.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
                lblPettyNo.InnerText = _phPettyCashBll.GetPhPettyCashNo(Session("PHCode"))
                ' hidEdit carries the form mode between postbacks: "S" means a new entry, "E"
                ' means editing a loaded entry and "D" means a cancellation.
                ' btnAdvSave_ServerClick branches on it.
                hidEdit.Value = "S"

                ' Request(...) searches the query string, form, cookies and server variables. A
                ' missing key yields Nothing, which VB compares as equal to "", so a fresh entry
                ' skips the load.
                If Request("Pcc_Slno") <> "" Then
                    LoadPhPettyDetails(Request("Pcc_Slno"))
                End If
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex)
        End Try
    End Sub
#End Region

#Region "Method"
    ''' <summary>
    ''' Fills the form from the first row for the given serial. If nothing is found, the controls
    ''' stay as they are. DBNull columns become "" or 0, so a null amount shows as 0 formatted to
    ''' _decimalCount places, for example "0.00" with two decimals.
    ''' </summary>
    Public Sub LoadPhPettyDetails(ByVal pccSlno As String)
        Dim details As DataTable = _phPettyCashBll.PettyCashDetailsPharmacy(pccSlno)
        If details.Rows.Count > 0 Then
            ddlMode.SelectedValue = IIf(IsDBNull(details.Rows(0).Item("Pcc_Type")), "", details.Rows(0).Item("Pcc_Type").ToString())
            txtAmount.Value = FormatNumber(IIf(IsDBNull(details.Rows(0).Item("Pcn_Amount")), 0, details.Rows(0).Item("Pcn_Amount").ToString()), Convert.ToInt32(_decimalCount))
            txtDescription.Value = IIf(IsDBNull(details.Rows(0).Item("Pcc_Desc")), "", details.Rows(0).Item("Pcc_Desc").ToString())
            lblDate.InnerText = IIf(IsDBNull(details.Rows(0).Item("Pcd_Date")), "", details.Rows(0).Item("Pcd_Date").ToString())
            lblPettyNo.InnerText = IIf(IsDBNull(details.Rows(0).Item("Pc_No")), "", details.Rows(0).Item("Pc_No").ToString())
            hidSlno.Value = IIf(IsDBNull(details.Rows(0).Item("Pcc_Slno")), "", details.Rows(0).Item("Pcc_Slno").ToString())
            hidCancel.Value = IIf(IsDBNull(details.Rows(0).Item("Pcc_Cancel")), "", details.Rows(0).Item("Pcc_Cancel").ToString())
            ' A cancelled entry ("C") is shown read-only, with save and delete disabled. Any other
            ' value switches the page into edit mode.
            If hidCancel.Value = "C" Then
                lblCancel.InnerText = "Cancelled"
                lblCancel.Visible = True
                txtAmount.Disabled = True
                txtDescription.Disabled = True
                lblDate.Disabled = True
                ddlMode.Enabled = False
                btnSave.Disabled = True
                btnDelete.Disabled = True
            Else
                lblCancel.Visible = False
                txtAmount.Disabled = False
                txtDescription.Disabled = False
                lblDate.Disabled = False
                ddlMode.Enabled = True
                btnSave.Disabled = False
                hidEdit.Value = "E"
                btnDelete.Disabled = False
                btnPrint.Disabled = False
                ' A positive count from GetPhDayClose marks the entry with "CL" in hidDayClose.
                ' Otherwise the hidden field keeps its previous value.
                Dim dayclose As Integer = _phPettyCashBll.GetPhDayClose(hidSlno.Value, Session("PHCounter"), Session("PHCode"))
                If dayclose > 0 Then
                    hidDayClose.Value = "CL"
                End If
                ' Before-image for the audit log, read later by UpdatePettyCash and
                ' DeletePettyCash as APC_BEFORE. For example, a mode shown as "Cash" with amount
                ' 150 and two decimals gives "CASH 150.00" followed by the row's user code.
                hidBval.Value = ddlMode.SelectedItem.Text.ToUpper() & " " & FormatNumber(txtAmount.Value, Convert.ToInt32(_decimalCount)) & " " & details.Rows(0).Item("Us_Code").ToString()
            End If
        End If
    End Sub
#End Region

#Region "Control Events"

    Protected Sub btnAdvSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdvSave.ServerClick
        Dim amount As Decimal
        Try
            If txtAmount.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please Enter Amount.');")
                txtAmount.Focus()
                Exit Sub
            End If
            ' Amounts that round to zero at two places are rejected. Decimal Math.Round uses
            ' banker's rounding, so 0.004 and 0.005 both become 0.00 and fail, while 0.006 becomes
            ' 0.01 and passes.
            If Not Decimal.TryParse(txtAmount.Value, amount) OrElse Math.Round(amount, 2) = 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','Please Enter Amount.');")
                txtAmount.Focus()
                Exit Sub
            End If
            ' Apostrophes are removed before the blank check, so a description made only of quotes
            ' and spaces counts as empty.
            If txtDescription.Value.Replace("'", "").Trim() = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Please Enter Description.');")
                txtDescription.Focus()
                Exit Sub
            End If

            If hidEdit.Value = "S" Then
                If SavePettyCash() Then
                    ClearData()
                    ' After a successful save, the form is reset for the next entry. The date is
                    ' the raw work-date string, not the reformatted one, and the number is the
                    ' next one from GetPhPettyCashNo.
                    lblDate.InnerText = _phPettyCashBll.GetWorkDate(Session("PHCode"), Session("HoCode"))
                    lblPettyNo.InnerText = _phPettyCashBll.GetPhPettyCashNo(Session("PHCode"))
                    RunScript(" $('#divConfirmation').text('Saved successfully. Do you want to print?'); ShowPrintDialog();")
                Else
                    RunScript("ShowError('Info','Data cannot be saved.')")
                End If
            ElseIf hidEdit.Value = "E" Then
                If UpdatePettyCash() Then
                    ClearData()
                    lblDate.InnerText = _phPettyCashBll.GetWorkDate(Session("PHCode"), Session("HoCode"))
                    lblPettyNo.InnerText = _phPettyCashBll.GetPhPettyCashNo(Session("PHCode"))
                    RunScript("ShowError('Info','Data Updated Successfully')")
                Else
                    RunScript("ShowError('Info','Data cannot be saved')")
                End If
            ElseIf hidEdit.Value = "D" Then
                If DeletePettyCash() Then
                    ' Reloading after a cancel lets LoadPhPettyDetails show the entry in its
                    ' cancelled, read-only state if Pcc_Cancel now reads "C".
                    LoadPhPettyDetails(hidSlno.Value)
                    RunScript("ShowError('Info','Data deleted successfully')")
                Else
                    RunScript("ShowError('Info','Data cannot be deleted')")
                End If
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex)
        End Try
    End Sub

#Region "Save and Update PettyCash"
    ''' <summary>
    ''' Builds a new entry from the form and sends it to SavePettyCashPharmacy in mode "S" with an
    ''' empty audit log. Any exception is logged and turned into False, which the caller reports as
    ''' "Data cannot be saved".
    ''' </summary>
    Function SavePettyCash() As Boolean
        Dim pettyCashDateTime As DateTime
        Dim applog As New ApplogDto
        Dim finYr As String
        Dim settingsBll As New SettingsBLL()
        Dim pettyCashDto As New PhPettyCashDto
        finYr = settingsBll.GetFinancialYear(Date.Now.Date)
        Try
            If _genFun.ConvertToDate(lblDate.InnerText, pettyCashDateTime, "dd/MM/yyyy") Then
                pettyCashDto.Pcd_Date = pettyCashDateTime
            Else
                RunScript("ShowError('Warning','Invalid Date Format');")
                Return False
            End If
            pettyCashDto.Pc_No = lblPettyNo.InnerText.Trim()
            ' The serial is generated from the entry date's year and the HoCode session value. It
            ' is stored in hidSlno, which the update and delete paths read.
            pettyCashDto.Pcc_Slno = _phPettyCashBll.GeneratePhPettySlno(pettyCashDateTime.Year.ToString(), Session("HoCode"))
            hidSlno.Value = pettyCashDto.Pcc_Slno
            pettyCashDto.Pcc_Type = ddlMode.SelectedValue
            ' The amount is passed as the raw text that btnAdvSave_ServerClick already checked.
            ' The update path normalises it first.
            pettyCashDto.Pcn_Amount = txtAmount.Value
            pettyCashDto.Pcc_Desc = txtDescription.InnerText
            pettyCashDto.Pcc_Cancel = "Null"


            pettyCashDto.Us_Code = Session("UserCode").ToString()
            pettyCashDto.Cn_Code = Session("PHCounter").ToString()
            pettyCashDto.Ou_Code = Session("PHCode")
            pettyCashDto.Pcc_Mhcode = Session("HoCode").ToString()
            Return _phPettyCashBll.SavePettyCashPharmacy(pettyCashDto, applog, hidEdit.Value)
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Sends only the changed fields, keyed by hidSlno, together with an audit record of action "M"
    ''' that pairs the before-image in hidBval with the new mode and amount.
    ''' </summary>
    Private Function UpdatePettyCash() As Boolean
        Dim pettyCashDateTime As DateTime
        Dim pettyCashDto As New PhPettyCashDto
        Dim applog As New ApplogDto
        Try
            pettyCashDto.Pcc_Type = ddlMode.SelectedValue
            ' Round-tripping through Double normalises the text, so "150.00" is sent as "150". The
            ' parse uses the current culture.
            pettyCashDto.Pcn_Amount = Convert.ToString(Convert.ToDouble(txtAmount.Value))
            pettyCashDto.Pcc_Desc = txtDescription.Value
            pettyCashDto.Cn_Code = Session("PHCounter")
            pettyCashDto.Ou_Code = Session("PHCode")
            pettyCashDto.Pcc_Slno = hidSlno.Value

            applog.APC_MODULE = "PB"
            applog.APC_DOCNO = lblPettyNo.InnerText
            If Not _genFun.ConvertToDate(lblDate.InnerText, pettyCashDateTime, "dd/MM/yyyy") Then
                RunScript("ShowError('Warning','Invalid Date Format');")
                txtreason.Focus()
                Return False
            End If
            ' The document date is the parsed entry date joined to the current time of day as
            ' text, for example the entry date followed by "03:15:42 PM".
            applog.APD_DOCDATE = pettyCashDateTime & " " & TimeOfDay.ToString("hh:mm:ss tt")
            applog.APC_TYPE = "PETTY CASH"
            applog.APC_BEFORE = hidBval.Value
            applog.APC_ACTION = "M"
            applog.APC_AFTER = ddlMode.SelectedItem.Text.ToUpper() & " " & FormatNumber(txtAmount.Value, Convert.ToInt32(_decimalCount))
            applog.PT_NO = lblPettyNo.InnerText.Trim()
            applog.US_CODE = Session("UserCode").ToString()
            applog.CREATED_US_CODE = Session("UserCode").ToString()
            applog.apc_mhcode = Session("HoCode").ToString()
            applog.APC_REASON = hidReason.Value
            hidEdit.Value = "E"

            Return _phPettyCashBll.SavePettyCashPharmacy(pettyCashDto, applog, hidEdit.Value)

        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Cancels an entry rather than removing it. Only the cancel flag "C" and the serial go into
    ''' the DTO, and the audit record uses action "C" with mode "D".
    ''' </summary>
    Private Function DeletePettyCash() As Boolean
        Dim pettyCashDateTime As DateTime
        Dim pettyCashDto As New PhPettyCashDto
        Dim applog As New ApplogDto
        Try
            pettyCashDto.Pcc_Cancel = "C"
            pettyCashDto.Pcc_Slno = hidSlno.Value

            applog.APC_MODULE = "PB"
            applog.APC_DOCNO = lblPettyNo.InnerText

            If Not _genFun.ConvertToDate(lblDate.InnerText, pettyCashDateTime, "dd/MM/yyyy") Then
                RunScript("ShowError('Warning','Invalid Date Format');")
                Return False
            End If
            applog.APD_DOCDATE = pettyCashDateTime & " " & TimeOfDay.ToString("hh:mm:ss tt")
            applog.APC_TYPE = "PETTY CASH"
            applog.APC_BEFORE = hidBval.Value
            applog.APC_ACTION = "C"
            applog.APC_AFTER = ddlMode.SelectedItem.Text.ToUpper() & " " & FormatNumber(txtAmount.Value, Convert.ToInt32(_decimalCount))
            applog.PT_NO = lblPettyNo.InnerText.Trim()
            applog.US_CODE = Session("UserCode").ToString()
            applog.CREATED_US_CODE = Session("UserCode").ToString()
            applog.apc_mhcode = Session("HoCode").ToString()
            applog.APC_REASON = hidReason.Value
            hidEdit.Value = "D"
            Return _phPettyCashBll.SavePettyCashPharmacy(pettyCashDto, applog, hidEdit.Value)
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resets only the mode, amount and description. The caller sets the date and number
    ''' afterwards.
    ''' </summary>
    Private Sub ClearData()
        ddlMode.SelectedValue = 0
        txtAmount.Value = ""
        txtDescription.InnerText = ""
    End Sub

#End Region

#End Region

    Private Sub RunScript(ByVal Script As String)
        ' The key combines the current second with Rnd, which returns a fresh value on each call.
        ' Registering a second block under the same type and key is ignored, so without the random
        ' part a later script in the same request could be dropped.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType, DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

End Class
