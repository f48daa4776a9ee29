' Does the business layer's part: opens the connection under a unique id with CBS_Config's
' connection string, calls each job of the loans DAL once on the command line's values, prints
' what each returns and closes the connection.
' Usage: Example DOCTYPE INSPECTION SPLRATE SECURITY BRANCH PRODUCT ACCOUNT WORKBOOK LANGUAGE
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONO.DAL_LOANS

Module Program
    Sub Main(ByVal args As String())
        ' Exactly nine arguments are required, one for each slot of the usage line; any other
        ' count prints the usage and exits with code 2 before any connection is opened.
        If args.Length <> 9 Then
            Console.WriteLine("Usage: Example DOCTYPE INSPECTION SPLRATE SECURITY BRANCH PRODUCT ACCOUNT WORKBOOK LANGUAGE")
            Environment.Exit(2)
        End If
        ' A fresh GUID keys the connection, and the same id goes to every DAL job below that takes
        ' one, so they all refer to the connection opened on the next line.
        Dim id As String = Guid.NewGuid().ToString()
        Dim con As New DAComCon
        con.FuncCreateConnection(id, New WELNONOFRW.FRW.CBS_Config.CBS_Config().GetCnStr())
        ' The Finally block still calls FuncCloseConnection with the same id when a job throws, so
        ' the exception surfaces only after the close has been attempted.
        Try
            Dim settings As New WELNONO.DAL_WELNONO.clsWELNONO
            Call New DAL_InPrincipal().FuncInitComp()
            Show("1 connection settings", settings.GetCnStr(), settings.GetDBType())
            Show("2 highest document type", New DAL_DocType().FuncFetchHlvl(id), New DAL_InsMst().FuncFetchHlvl(id))
            Show("3 document-type history", New DAL_DocType().FnGetHist(id, args(0)))
            Show("4 inspection-master history", New DAL_InsMst().FnGetHist(id, args(1)))
            Show("5 highest special rate", New DAL_SplRateEnt().FuncFetchHlvl(id))
            Show("6 special-rate history", New DAL_SplRateEnt().FnGetHist(id, args(2)))
            Show("7 security-valuation history", New DAL_SecurityValuation().FnGetHist(args(3)))
            Show("8 account documents", New DAL_LonDocDetl().FnViewAOD(id, args(4), args(5), args(6)))
            ' Branch, product and account go into the collection in that order: the same three
            ' values that job 8 receives as separate arguments.
            Dim account As New Collection From {args(4), args(5), args(6)}
            Show("9 authorisation records", New DAL_Letterofcreditentry().FuncSelAuthrecords(id, account).GetXml())
            Show("10 branch name", New DAL_Letterofcreditentry().Fn_sSelBrName(id, args(4)))
            Show("11 reports", New WELNONO.DAL_Reports.DAL_ViewReport().FnGetAllData(id))
            ' The event carries a fixed user id and menu id and the current local time as fourteen
            ' digits in yyyyMMddHHmmss form.
            Dim request As String = "<DETAIL><EVENT><evUsrId>EXAMPLE</evUsrId><evMnuId>LON</evMnuId><evDateTime>" &
                                    Date.Now.ToString("yyyyMMddHHmmss") & "</evDateTime></EVENT></DETAIL>"
            ' The flag is "1" when the workbook path ends in .xls in any letter case, so Book.XLS
            ' gives "1", and "2" for anything else, so Book.xlsx gives "2".
            Dim flag As String = If(args(7).EndsWith(".xls", StringComparison.OrdinalIgnoreCase), "1", "2")
            Dim fileName As String = IO.Path.GetFileName(args(7))
            Show("12 post-dated cheque upload", New DAL_LonBulkUpload().FnInsertPDCData(request, args(7), flag, "CYCLE1", Date.Today.ToString("yyyy-MM-dd"), fileName))
            Show("13 SQFA upload", New DAL_LON_SQFA().FnInsertData(request, args(7), flag, "CYCLE1", Date.Today.ToString("yyyy-MM-dd"), fileName))
            Show("14 product message P019", New WELNONO.DAL_ReceiptNoModification().FnViewSelPrdIDDet("<ERRMSG></ERRMSG>", args(8)))
            Dim xmlHelper As New DAL_LONJlMktRt
            ' SetTagValue's result feeds GetTagValue, so this job prints what tag A holds once it
            ' has been set to "2" in the sample XML.
            Show("15 XML tags", xmlHelper.GetTagValue(xmlHelper.SetTagValue("<R><A>1</A></R>", "A", "2"), "A"))
        Finally
            con.FuncCloseConnection(id)
        End Try
    End Sub

    Private Sub Show(ByVal job As String, ParamArray ByVal values As String())
        Console.WriteLine(job & ": " & String.Join(" | ", values))
    End Sub
End Module
