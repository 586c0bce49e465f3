''' <summary>Each job of the petty cash page, driven over HTTP as a browser does, checked in the database.</summary>
Public Class PettyCashPageTests
    Private Const EntryOf As String = "FROM ph_pettycash WHERE pcc_slno = @p0"
    ''' <summary>
    ''' Log rows are matched on the entry's petty cash number cast to text, not on its serial.
    ''' </summary>
    Private Const LogOf As String = "SELECT apc_action, apc_before, apc_after, apc_reason FROM applog WHERE apc_docno = (SELECT pc_no::text " & EntryOf & ")"

    ''' <summary>The first row the SQL gives, Nothing when none.</summary>
    Private Shared Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As Object()
        ' Connects through the PETTYCASH_DB variable instead of Db, but binds values as @p0, @p1
        ' in the same way.
        Using connection As New NpgsqlConnection(Environment.GetEnvironmentVariable("PETTYCASH_DB"))
            connection.Open()
            Dim command As New NpgsqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            Using reader = command.ExecuteReader()
                ' Only the first row is read. A caller that indexes the result with (0) fails when
                ' no row came back.
                If Not reader.Read() Then Return Nothing
                ' VB arrays take an upper bound, hence FieldCount - 1 for one slot per column.
                Dim row(reader.FieldCount - 1) As Object
                reader.GetValues(row)
                Return row
            End Using
        End Using
    End Function

    ''' <summary>Saves a receipt of 25.50 through the page and opens it by its serial number, which it returns.</summary>
    Private Shared Function SaveAndLoad(ByVal page As PageSession, ByVal description As String) As String
        page.Open()
        ' Mode 1 is the receipt type that later shows as RECEIPT 25.50 in the log's before value.
        page.Save("ddlMode", "1", "txtAmount", "25.5", "txtDescription", description)
        ' Callers make the description unique with a GUID, so this finds only the row just saved.
        Dim slno As String = Query("SELECT pcc_slno FROM ph_pettycash WHERE pcc_desc = @p0", description)(0)
        ' Opening with Pcc_Slno in the query string loads the saved entry into the form.
        page.Open("?Pcc_Slno=" & slno)
        Return slno
    End Function

    <Fact>
    Public Sub Open_ShowsWorkDateAndNextNumber()
        Dim page As New PageSession
        page.Open()
        ' PH01 is the outlet code the sign-in module puts in the session from appSettings.
        Assert.Equal(CStr(Query("SELECT to_char(work_date, 'DD/MM/YYYY') FROM ph_outlet WHERE ou_code = 'PH01'")(0)), page.Value("lblDate"))
        ' The expected number is taken over all outlets' entries. It equals the page's number only
        ' while every entry in the table belongs to PH01.
        Assert.Equal(Query("SELECT COALESCE(MAX(pc_no), 0) + 1 FROM ph_pettycash")(0).ToString(), page.Value("lblPettyNo"))
        ' S marks a fresh form, which the page saves as a new entry, as SavePettyCashPharmacy's
        ' mode S does.
        Assert.Equal("S", page.Value("hidEdit"))
    End Sub

    <Fact>
    Public Sub Save_StoresEntryWithSessionCodes_ClearsFormAndAsksToPrint()
        Dim page As New PageSession
        page.Open()
        ' The label text is converted implicitly to Integer, so it must be a whole number.
        Dim number As Integer = page.Value("lblPettyNo")
        Dim description As String = "Taxi " & Guid.NewGuid().ToString()
        page.Save("ddlMode", "1", "txtAmount", "25.5", "txtDescription", description)
        ' The expected row holds type 1, the amount as decimal 25.5, the work date shown, the
        ' number shown before saving, and the session's user, counter, outlet and head-office
        ' codes.
        Assert.Equal(New Object() {"1", 25.5D, page.Value("lblDate"), number, "U01", "C01", "PH01", "HO01"},
            Query("SELECT pcc_type, pcn_amount, to_char(pcd_date, 'DD/MM/YYYY'), pc_no, us_code, cn_code, ou_code, pcc_mhcode FROM ph_pettycash WHERE pcc_desc = @p0", description))
        ' After a save the amount and description are blank and the label has moved on by one.
        Assert.Equal({"", "", (number + 1).ToString()}, {page.Value("txtAmount"), page.Value("txtDescription"), page.Value("lblPettyNo")})
        Assert.Contains("ShowPrintDialog();", page.Html)
    End Sub

    ''' <summary>
    ''' A blank amount and 0.001 are both expected to count as no amount. A space, two single quotes
    ''' and a space are expected to count as no description.
    ''' </summary>
    <Theory>
    <InlineData("", "Fee", "Please Enter Amount.")>
    <InlineData("0.001", "Fee", "Please Enter Amount.")>
    <InlineData("10", " '' ", "Please Enter Description.")>
    Public Sub Save_WithoutAmountOrDescription_WarnsAndSavesNothing(ByVal amount As String, ByVal description As String, ByVal warning As String)
        Dim page As New PageSession
        page.Open()
        ' The row count before the save is compared after it, so any row written fails the case.
        Dim entries = Query("SELECT COUNT(*) FROM ph_pettycash")(0)
        page.Save("txtAmount", amount, "txtDescription", description)
        Assert.Contains("ShowError('Warning','" & warning & "');", page.Html)
        Assert.Equal(entries, Query("SELECT COUNT(*) FROM ph_pettycash")(0))
    End Sub

    <Fact>
    Public Sub Load_ShowsEntryAsTypedForEditing_AndMarksAClosedDay()
        Dim page As New PageSession
        Dim description As String = "Doctor's fee " & Guid.NewGuid().ToString()
        Dim slno As String = SaveAndLoad(page, description)
        ' The loaded entry is expected in mode 1 with two decimals, in edit mode E, with no day
        ' close, and with the before value that an edit later logs.
        Assert.Equal({"1", "25.50", description, "E", "", "RECEIPT 25.50 U01"},
            {page.Value("ddlMode"), page.Value("txtAmount"), page.Value("txtDescription"), page.Value("hidEdit"), page.Value("hidDayClose"), page.Value("hidBval")})
        ' This close counts for the entry only if the entry's date is not after today, since
        ' GetPhDayClose compares dc_date to pcd_date.
        Query("INSERT INTO ph_dayclose VALUES ('PH01', 'C01', CURRENT_DATE)")
        Try
            page.Open("?Pcc_Slno=" & slno)
            Assert.Equal("CL", page.Value("hidDayClose"))
        Finally
            Query("DELETE FROM ph_dayclose")
        End Try
    End Sub

    <Fact>
    Public Sub Update_WithReason_ChangesEntryAndLogsIt()
        Dim page As New PageSession
        Dim slno As String = SaveAndLoad(page, "Update " & Guid.NewGuid().ToString())
        ' Switching to mode 0 with a new amount, description and reason makes this an edit of the
        ' loaded entry.
        page.Save("ddlMode", "0", "txtAmount", "30.25", "txtDescription", "Courier's fee", "hidReason", "Cashier's mistake")
        Assert.Contains("ShowError('Info','Data Updated Successfully')", page.Html)
        Assert.Equal(New Object() {"0", 30.25D, "Courier's fee"}, Query("SELECT pcc_type, pcn_amount, pcc_desc " & EntryOf, slno))
        ' The expected log has action M, the before value from loading, an after value of PAYMENT
        ' 30.25 without a user code, and the reason.
        Assert.Equal(New Object() {"M", "RECEIPT 25.50 U01", "PAYMENT 30.25", "Cashier's mistake"}, Query(LogOf, slno))
    End Sub

    <Fact>
    Public Sub Cancel_WithReason_MarksEntryCancelledAndLogsIt()
        Dim page As New PageSession
        Dim slno As String = SaveAndLoad(page, "Cancel " & Guid.NewGuid().ToString())
        ' Setting hidEdit to D turns the posted save into a cancel of the loaded entry.
        page.Save("hidEdit", "D", "hidReason", "Entered twice")
        Assert.Contains("ShowError('Info','Data deleted successfully')", page.Html)
        ' A cancelled entry stays on the form with its amount and is labelled Cancelled.
        Assert.Equal({"Cancelled", "25.50"}, {page.Value("lblCancel"), page.Value("txtAmount")})
        Assert.Equal("C", CStr(Query("SELECT pcc_cancel " & EntryOf, slno)(0)))
        ' A cancel logs action C, and its after value repeats the receipt without a user code.
        Assert.Equal(New Object() {"C", "RECEIPT 25.50 U01", "RECEIPT 25.50", "Entered twice"}, Query(LogOf, slno))
    End Sub
End Class
