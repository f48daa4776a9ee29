' Jobs 12 and 13: Sheet1 of an uploaded workbook bulk-copied into Lon_tBulkUpld and Lon_tSQFA.
' data/pdc.xls and data/pdc.xlsx hold three cheque rows, a blank row, and a row with a value only
' in Remarks, a column that no mapping names.
Imports WELNONO.DAL_LOANS
Imports Xunit

''' <summary>
''' xUnit runs the classes of the "db" collection one at a time and hands each the same LoansDb, so
''' these tests never write to the tables while StoredProcedureTests is running.
''' </summary>
<Collection("db")>
Public Class BulkUploadTests
    Private Const Request As String = "<DETAIL><EVENT><evUsrId>U01</evUsrId><evMnuId>M10</evMnuId><evDateTime>0930</evDateTime></EVENT></DETAIL>"
    Private ReadOnly Db As LoansDb

    Public Sub New(ByVal db As LoansDb)
        Me.Db = db
        ' xUnit builds a new instance for every test, so each test starts with both target tables
        ' empty.
        db.Exec("TRUNCATE Lon_tBulkUpld, Lon_tSQFA")
    End Sub

    <Theory>
    <InlineData("pdc.xls", "1")>
    <InlineData("pdc.xlsx", "2")>
    Public Sub SheetRowsAreLoaded(ByVal workbook As String, ByVal flag As String)
        Dim path As String = IO.Path.Combine(AppContext.BaseDirectory, "data", workbook)
        ' The flag is "1" for the .xls workbook and "2" for the .xlsx one. Element 0 of the result
        ' is the status, and "-1" means the rows were written. The apostrophe in the file name
        ' must reach the FileName column unchanged.
        Assert.Equal("-1", New DAL_LonBulkUpload().FnInsertPDCData(Request, path, flag, "CYC1", "2026-12-16", "O'Neil.xls")(0))
        Assert.Equal({"C001|001|Asha Rao|1500.50|O'Neil.xls|CYC1|2026-12-16",
                      "C002|002|Ravi Kumar|2200.00|O'Neil.xls|CYC1|2026-12-16",
                      "C003|001|D'Souza|75.25|O'Neil.xls|CYC1|2026-12-16"},
                     Db.Rows("SELECT ""Consumercode"", ""Branch"", ""Name"", ""Amt"", ""FileName"", ""Purpose"", ""ValueDt""::text FROM Lon_tBulkUpld ORDER BY 1"))
        Assert.Equal("-1", New DAL_LON_SQFA().FnInsertData(Request, path, flag, "CYC1", "2026-12-16", "O'Neil.xls")(0))
        ' Lon_tSQFA gets Branch and Amt but no name or consumer code, and Status is 0 on every
        ' row. The rows are ordered by Branch and then by Amt, so 75.25 comes before 1500.50 under
        ' branch 001.
        Assert.Equal({"001|75.25|O'Neil.xls|CYC1|0|2026-12-16",
                      "001|1500.50|O'Neil.xls|CYC1|0|2026-12-16",
                      "002|2200.00|O'Neil.xls|CYC1|0|2026-12-16"},
                     Db.Rows("SELECT ""Branch"", ""Amt"", ""FileName"", ""Purpose"", ""Status"", ""ValueDt""::text FROM Lon_tSQFA ORDER BY 1, 2"))
    End Sub

    <Fact>
    Public Sub ARefusedBulkCopyAnswersZeroAndWritesNothingAfterAnUpload()
        Dim path As String = IO.Path.Combine(AppContext.BaseDirectory, "data", "pdc.xls")
        Dim pdc As New DAL_LonBulkUpload, sqfa As New DAL_LON_SQFA
        Assert.Equal("-1", pdc.FnInsertPDCData(Request, path, "1", "CYC1", "2026-12-16", "a.xls")(0))
        Assert.Equal("-1", sqfa.FnInsertData(Request, path, "1", "CYC1", "2026-12-16", "a.xls")(0))
        ' Emptying both tables here means the counts at the end measure only the refused calls.
        Db.Exec("TRUNCATE Lon_tBulkUpld, Lon_tSQFA")
        ' The same instances that succeeded above now get an unparseable value date. The status is
        ' "0", and the DAL passes its message to MsgBox instead of throwing.
        Assert.Equal("0", pdc.FnInsertPDCData(Request, path, "1", "CYC1", "not a date", "a.xls")(0))
        Assert.Equal("0", sqfa.FnInsertData(Request, path, "1", "CYC1", "not a date", "a.xls")(0))
        ' Both counts are 0, so a refused copy leaves no partial rows behind.
        Assert.Equal({"0|0"}, Db.Rows("SELECT (SELECT count(*) FROM Lon_tBulkUpld), (SELECT count(*) FROM Lon_tSQFA)"))
    End Sub

    <Fact>
    Public Sub AnEmptyPathAnswersZeroAndWritesNothing()
        ' An empty workbook path gives status "0" from both classes.
        Assert.Equal("0", New DAL_LonBulkUpload().FnInsertPDCData(Request, "", "1", "CYC1", "2026-12-16", "a.xls")(0))
        Assert.Equal("0", New DAL_LON_SQFA().FnInsertData(Request, "", "1", "CYC1", "2026-12-16", "a.xls")(0))
        Assert.Equal({"0|0"}, Db.Rows("SELECT (SELECT count(*) FROM Lon_tBulkUpld), (SELECT count(*) FROM Lon_tSQFA)"))
    End Sub
End Class
