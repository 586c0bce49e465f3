Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    Public Class PhPettyCashBLL
        ''' <summary>The outlet's current work date as dd/MM/yyyy.</summary>
        Public Function GetWorkDate(ByVal phCode As String, ByVal hoCode As String) As String
            ' The outlet is matched by both its outlet and head-office codes, and the text comes
            ' back as, say, 05/04/2026. With no matching row, Scalar gives Nothing and so does
            ' this method.
            Return Scalar("SELECT to_char(work_date, 'DD/MM/YYYY') FROM ph_outlet WHERE ou_code = @p0 AND ho_code = @p1", phCode, hoCode)
        End Function

        ''' <summary>The outlet's next petty cash number: one past the highest it has saved.</summary>
        Public Function GetPhPettyCashNo(ByVal phCode As String) As String
            ' COALESCE makes an outlet with no entries start at 1. With a highest saved number of
            ' 41, the result is "42".
            Return Scalar("SELECT COALESCE(MAX(pc_no), 0) + 1 FROM ph_pettycash WHERE ou_code = @p0", phCode).ToString()
        End Function

        ''' <summary>A new serial number: head-office code, year and a running number.</summary>
        Public Function GeneratePhPettySlno(ByVal year As String, ByVal hoCode As String) As String
            ' nextval advances the sequence on every call, even when the serial is never saved.
            ' The running number is padded to six digits, so HO01, 2026 and 57 give
            ' HO012026000057.
            Return hoCode & year & CLng(Scalar("SELECT nextval('pcc_slno_seq')")).ToString("000000")
        End Function

        Public Function PettyCashDetailsPharmacy(ByVal slno As String) As DataTable
            Dim details As New DataTable
            ' The date comes back as dd/MM/yyyy text, the same as the work date. An unknown serial
            ' leaves the table with its columns but no rows.
            Using connection = Open(), reader = Command(connection, "SELECT pcc_type, pcn_amount, pcc_desc, to_char(pcd_date, 'DD/MM/YYYY') AS pcd_date, pc_no, pcc_slno, pcc_cancel, us_code FROM ph_pettycash WHERE pcc_slno = @p0", slno).ExecuteReader()
                details.Load(reader)
            End Using
            Return details
        End Function

        ''' <summary>How many day closes the counter of the outlet has recorded on or after the entry's date.</summary>
        Public Function GetPhDayClose(ByVal slno As String, ByVal counter As String, ByVal phCode As String) As Integer
            ' The join ties p to the serial alone, so each close of that counter and outlet is
            ' weighed against the entry's date. For an entry dated the 5th, closes on the 4th and
            ' 6th count 1. With no such entry the count is 0.
            Return CInt(Scalar("SELECT COUNT(*) FROM ph_dayclose d JOIN ph_pettycash p ON p.pcc_slno = @p0 WHERE d.cn_code = @p1 AND d.ou_code = @p2 AND d.dc_date >= p.pcd_date", slno, counter, phCode))
        End Function

        ''' <summary>Mode S inserts the entry, E updates it and D cancels it, the last two with their applog row; True when the entry was written.</summary>
        Public Function SavePettyCashPharmacy(ByVal dto As PhPettyCashDto, ByVal applog As ApplogDto, ByVal mode As String) As Boolean
            ' rows stays 0 for any mode other than S, E or D, so nothing is written and the result
            ' is False.
            Dim rows As Integer
            ' Both the entry and its log row are written on one connection inside one transaction.
            ' An exception skips Commit, and disposing the uncommitted transaction rolls both
            ' back.
            Using connection = Open(), transaction = connection.BeginTransaction()
                Select Case mode
                    Case "S"
                        ' Pc_No and Pcn_Amount are text converted by CInt and CDec, the latter
                        ' under the current culture. Text that is not a number throws before the
                        ' insert.
                        rows = Command(connection, "INSERT INTO ph_pettycash (pcc_slno, pc_no, pcd_date, pcc_type, pcn_amount, pcc_desc, pcc_cancel, us_code, cn_code, ou_code, pcc_mhcode) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10)",
                            dto.Pcc_Slno, CInt(dto.Pc_No), dto.Pcd_Date, dto.Pcc_Type, CDec(dto.Pcn_Amount), dto.Pcc_Desc, dto.Pcc_Cancel, dto.Us_Code, dto.Cn_Code, dto.Ou_Code, dto.Pcc_Mhcode).ExecuteNonQuery()
                    Case "E"
                        ' Editing changes only type, amount and description. The number, date,
                        ' cancel flag and codes stay as they were inserted.
                        rows = Command(connection, "UPDATE ph_pettycash SET pcc_type = @p1, pcn_amount = @p2, pcc_desc = @p3 WHERE pcc_slno = @p0",
                            dto.Pcc_Slno, dto.Pcc_Type, CDec(dto.Pcn_Amount), dto.Pcc_Desc).ExecuteNonQuery()
                    Case "D"
                        ' The cancel flag is written exactly as the DTO carries it; the tests
                        ' expect C.
                        rows = Command(connection, "UPDATE ph_pettycash SET pcc_cancel = @p1 WHERE pcc_slno = @p0", dto.Pcc_Slno, dto.Pcc_Cancel).ExecuteNonQuery()
                End Select
                ' A log row is written only for E and D, and only when the entry existed. An
                ' unknown serial updates no row, logs nothing and returns False.
                If rows > 0 AndAlso mode <> "S" Then
                    Command(connection, "INSERT INTO applog (apc_module, apc_docno, apd_docdate, apc_type, apc_before, apc_action, apc_after, pt_no, us_code, created_us_code, apc_mhcode, apc_reason) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11)",
                        applog.APC_MODULE, applog.APC_DOCNO, applog.APD_DOCDATE, applog.APC_TYPE, applog.APC_BEFORE, applog.APC_ACTION, applog.APC_AFTER, applog.PT_NO, applog.US_CODE, applog.CREATED_US_CODE, applog.apc_mhcode, applog.APC_REASON).ExecuteNonQuery()
                End If
                ' Commit also runs when no row changed, committing nothing.
                transaction.Commit()
            End Using
            Return rows > 0
        End Function
    End Class
End Namespace
