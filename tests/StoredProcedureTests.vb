' Jobs 2 to 11: the DAL's stored-procedure calls on the connection the business layer opened.
Imports WELNONO.DAL_LOANS
Imports Xunit

<Collection("db")>
Public Class StoredProcedureTests
    Private ReadOnly Db As LoansDb

    Public Sub New(ByVal db As LoansDb)
        Me.Db = db
        ' Every table that these tests insert into is emptied before each test.
        db.Exec("TRUNCATE LON_tDocumentType, LON_tDocumentType_H, LON_tInsHead_H, SAM_tSplRateMst, SAM_tSplRateMst_H, " &
                "LON_tSecDetl_H, LON_tLonDocDetl, DEP_tDepJointHldrDetl, GEN_tBranch, RptW_tReport")
    End Sub

    <Fact>
    Public Sub HighestDocumentTypeCode()
        ' On an empty table, the call throws InvalidCastException instead of returning a value.
        Assert.Throws(Of InvalidCastException)(Function() New DAL_DocType().FuncFetchHlvl(Db.Id))
        Db.Exec("INSERT INTO LON_tDocumentType VALUES (3, 'Deed'), (12, 'Bond')")
        ' The highest code is returned, 12 rather than 3, as a string.
        Assert.Equal("12", New DAL_DocType().FuncFetchHlvl(Db.Id))
        ' DAL_InsMst's FuncFetchHlvl also answers "12" from these same rows.
        Assert.Equal("12", New DAL_InsMst().FuncFetchHlvl(Db.Id))
    End Sub

    <Fact>
    Public Sub DocumentTypeHistory()
        Db.Exec("INSERT INTO LON_tDocumentType_H VALUES (7, 'Deed', 'U1'), (7, 'Title deed', 'U2')")
        Dim dal As New DAL_DocType
        Dim ret As String() = dal.FnGetHist(Db.Id, "7")
        Assert.Equal("-1", ret(0))
        ' ret(1) is XML that converts back to a DataSet named DETAIL, with both history rows in
        ' insertion order.
        Dim ds As DataSet = New WELNONOFRW.FRW.TTDeveloper.StrManip().fnXMLToDS(ret(1), "")
        Assert.Equal("DETAIL", ds.DataSetName)
        Assert.Equal({"Deed", "Title deed"}, ds.Tables("LON_tDocumentType").AsEnumerable().Select(Function(r) CStr(r("docname"))))
        Assert.Equal("1", dal.FnGetHist(Db.Id, "8")(0))
    End Sub

    <Fact>
    Public Sub InspectionMasterHistory()
        Db.Exec("INSERT INTO LON_tInsHead_H VALUES (4, 'Site visit', 'U1')")
        Dim dal As New DAL_InsMst
        Dim ret As String() = dal.FnGetHist(Db.Id, "4")
        Assert.Equal("-1", ret(0))
        ' The history rows come back under the main table's name, without the _H suffix.
        Assert.Contains("<LON_tInsHead>", ret(1))
        Assert.Contains("Site visit", ret(1))
        Assert.Equal("1", dal.FnGetHist(Db.Id, "5")(0))
    End Sub

    <Fact>
    Public Sub HighestSpecialRateId()
        Assert.Throws(Of InvalidCastException)(Function() New DAL_SplRateEnt().FuncFetchHlvl(Db.Id))
        Db.Exec("INSERT INTO SAM_tSplRateMst VALUES (2, 1.5), (9, 2.25)")
        Assert.Equal("9", New DAL_SplRateEnt().FuncFetchHlvl(Db.Id))
    End Sub

    <Fact>
    Public Sub SpecialRateHistory()
        Db.Exec("INSERT INTO SAM_tSplRateMst_H VALUES (9, 2.25, 'U1')")
        Dim dal As New DAL_SplRateEnt
        Dim ret As String() = dal.FnGetHist(Db.Id, "9")
        Assert.Equal("-1", ret(0))
        Assert.Contains("<SAM_tSplRateMst>", ret(1))
        ' The rate 2.25 is returned formatted as 2.2500.
        Assert.Contains("2.2500", ret(1))
        Assert.Equal("1", dal.FnGetHist(Db.Id, "10")(0))
    End Sub

    <Fact>
    Public Sub SecurityValuationHistoryOnItsOwnConnection()
        Db.Exec("INSERT INTO LON_tSecDetl_H VALUES (5, 250000, 'U1')")
        Dim dal As New DAL_SecurityValuation
        ' This FnGetHist takes no connection id and opens its own connection. When no rows match,
        ' it answers {"0", "", Nothing} rather than DAL_DocType's "1".
        Dim ret As String() = dal.FnGetHist("5")
        Assert.Equal("-1", ret(0))
        Assert.Contains("<LON_tSecDetl>", ret(1))
        Assert.Contains("250000.00", ret(1))
        ' The second no-rows call finds the MsgTable that the first one made.
        Assert.Equal({"0", "", Nothing}, dal.FnGetHist("6"))
        Assert.Equal({"0", "", Nothing}, dal.FnGetHist("6"))
        ' Each call's connection goes back to the pool, so repeated calls open no new ones.
        Dim connected As Func(Of Integer) = Function() Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().GetActiveTcpConnections().
            Count(Function(c) c.RemoteEndPoint.Port = 14330 AndAlso c.State = Net.NetworkInformation.TcpState.Established)
        Dim before As Integer = connected()
        For i As Integer = 1 To 5
            dal.FnGetHist("5")
        Next
        ' One extra connection is tolerated in case another connection to that port opens during
        ' the loop.
        Assert.InRange(connected() - before, 0, 1)
    End Sub

    <Fact>
    Public Sub AccountDocumentsByBranchProductAccount()
        ' The three values bind by position to branch, product and account.
        Db.Exec("INSERT INTO LON_tLonDocDetl VALUES ($1, $2, $3, 7, 'Deed')", "B1", "P1", "A1")
        Dim ret As String() = New DAL_LonDocDetl().FnViewAOD(Db.Id, "B1", "P1", "A1")
        Assert.Equal("-1", ret(0))
        Assert.Contains("Deed", ret(1))
        ' With branch and product swapped, nothing matches, and the second and third elements are
        ' Nothing.
        Dim swapped As String() = New DAL_LonDocDetl().FnViewAOD(Db.Id, "P1", "B1", "A1")
        Assert.Equal({"0", Nothing, Nothing}, swapped)
    End Sub

    <Fact>
    Public Sub AuthorisationRecordsOfAnAccount()
        Db.Exec("INSERT INTO DEP_tDepJointHldrDetl VALUES ('B1', 'P1', 'A1', 'First'), ('B1', 'P1', 'A1', 'Second'), ('B1', 'P1', 'A2', 'Other')")
        ' The Collection holds branch, product and account in that order, so the A2 holder is
        ' excluded.
        Dim ds As DataSet = New DAL_Letterofcreditentry().FuncSelAuthrecords(Db.Id, New Collection From {"B1", "P1", "A1"})
        Assert.Equal("DETAIL", ds.DataSetName)
        Assert.Equal({"First", "Second"}, ds.Tables("DEP_tDepJointHldrDetl").AsEnumerable().Select(Function(r) CStr(r("holdername"))))
    End Sub

    <Fact>
    Public Sub BranchName()
        Db.Exec("INSERT INTO GEN_tBranch VALUES ($1, $2)", "001", "Main Branch")
        Dim ret As String() = New DAL_Letterofcreditentry().Fn_sSelBrName(Db.Id, "001")
        Assert.Equal("-1", ret(0))
        Assert.Contains("Main Branch", ret(1))
        ' An unknown branch code gives status "0".
        Assert.Equal("0", New DAL_Letterofcreditentry().Fn_sSelBrName(Db.Id, "002")(0))
    End Sub

    <Fact>
    Public Sub ReportList()
        ' An empty report table gives {"0", "", Nothing}.
        Assert.Equal({"0", "", Nothing}, New WELNONO.DAL_Reports.DAL_ViewReport().FnGetAllData(Db.Id))
        Db.Exec("INSERT INTO RptW_tReport VALUES (1, 'Overdue loans')")
        Dim ret As String() = New WELNONO.DAL_Reports.DAL_ViewReport().FnGetAllData(Db.Id)
        Assert.Equal("-1", ret(0))
        Assert.Contains("Overdue loans", ret(1))
    End Sub

    <Fact>
    Public Sub ReportListClosesTheConnectionWhenTheCallFails()
        ' A separate id lets the failing call close its own connection without touching Db.Id.
        Dim id As String = Guid.NewGuid().ToString()
        Dim con As New TTDataAccess.FRW.TTDataAccess.DAComCon
        con.FuncCreateConnection(id, New WELNONOFRW.FRW.CBS_Config.CBS_Config().GetCnStr())
        ' After the rename, the DAL's stored procedure call fails with an SqlException.
        Db.Exec("ALTER FUNCTION RptW_sReportAllDetails() RENAME TO RptW_sReportAllDetails_Gone")
        Try
            Assert.Throws(Of SqlClient.SqlException)(Function() New WELNONO.DAL_Reports.DAL_ViewReport().FnGetAllData(id))
        Finally
            ' The name is restored in Finally so that later tests still find the function.
            Db.Exec("ALTER FUNCTION RptW_sReportAllDetails_Gone() RENAME TO RptW_sReportAllDetails")
        End Try
        ' KeyNotFoundException shows that the failed call removed the connection registered under
        ' id.
        Assert.Throws(Of KeyNotFoundException)(Function() con.FuncSPRtnDS(id, "RptW_sReportAllDetails"))
    End Sub
End Class
