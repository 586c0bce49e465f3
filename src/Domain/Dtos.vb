Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Carries no values; GetHospitalSettings returns it empty.
    ''' </summary>
    Public Class HospitalSettingsDto
    End Class

    Public Class HospitalDto
        ''' <summary>
        ''' Filled from the hospital table's hospitaldecimal column by HospitalBLL.Retrieve.
        ''' </summary>
        Public Property HospitalDecimal As Integer
    End Class

    ''' <summary>
    ''' One petty cash entry as SavePettyCashPharmacy writes it. Pc_No and Pcn_Amount stay text
    ''' until the insert converts them, so they must hold a whole number and a decimal.
    ''' </summary>
    Public Class PhPettyCashDto
        Public Property Pcd_Date As DateTime
        Public Property Pc_No As String
        Public Property Pcc_Slno As String
        Public Property Pcc_Type As String
        Public Property Pcn_Amount As String
        Public Property Pcc_Desc As String
        ''' <summary>
        ''' The cancel flag; mode D stores whatever this holds.
        ''' </summary>
        Public Property Pcc_Cancel As String
        Public Property Us_Code As String
        Public Property Cn_Code As String
        Public Property Ou_Code As String
        ''' <summary>
        ''' Stored as pcc_mhcode; the tests expect the session's head-office code HO01 there.
        ''' </summary>
        Public Property Pcc_Mhcode As String
    End Class

    Public Class ApplogDto
        Public Property APC_MODULE As String
        Public Property APC_DOCNO As String
        Public Property APD_DOCDATE As String
        Public Property APC_TYPE As String
        Public Property APC_BEFORE As String
        Public Property APC_ACTION As String
        Public Property APC_AFTER As String
        Public Property PT_NO As String
        Public Property US_CODE As String
        Public Property CREATED_US_CODE As String
        Public Property apc_mhcode As String
        Public Property APC_REASON As String
    End Class
End Namespace
