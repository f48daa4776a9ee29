' Jobs 1, 14 and 15 and the construction of every DAL class: no database needed.
Imports WELNONO.DAL_LOANS
Imports Xunit

Public Class OfflineTests
    <Fact>
    Public Sub EveryDalClassCanBeConstructed()
        ' Every exported class that is not abstract must have a public parameterless constructor,
        ' since Activator.CreateInstance throws otherwise.
        For Each t As Type In GetType(DAL_DocType).Assembly.GetExportedTypes()
            If t.IsClass AndAlso Not t.IsAbstract Then Assert.NotNull(Activator.CreateInstance(t))
        Next
    End Sub

    <Fact>
    Public Sub InitCompLoadsTheSqlServerSettings()
        ' Each converts the type setting its own way: CInt, CType to the enum, plain assignment.
        Call New DAL_SecurityValuation().FnInitComp()
        Call New DAL_LON_SQFA().FnInitComp()
        Call New DAL_LonBulkUpload().FnInitComp()
        Call New DAL_InPrincipal().FuncInitComp()
        Call New DAL_RiskAssessment().FuncInitComp()
        Call New DAL_LONJlMktRt().FuncInitComp()
        ' The settings are read back through a separate clsWELNONO. Port 14330 is the one that
        ' StoredProcedureTests counts connections on.
        Dim settings As New WELNONO.DAL_WELNONO.clsWELNONO
        Assert.Equal("1", settings.GetDBType())
        Assert.Contains("14330", settings.GetCnStr())
    End Sub

    <Fact>
    Public Sub ProductMessageP019IsAppendedInTheCallersLanguage()
        ' One call gets an empty ERRMSG and the other gets one that already holds a message, so
        ' P019 must end up as the last child in both cases.
        For Each ret As String() In {New WELNONO.DAL_ReceiptNoModification().FnViewSelPrdIDDet("<ERRMSG></ERRMSG>", "en-US"),
                                     New WELNONO.DAL_ReceiptNoModification_BRS().FnViewSelPrdIDDet("<ERRMSG><MESSAGE><CODE>X</CODE></MESSAGE></ERRMSG>", "en-US")}
            Assert.Equal("0", ret(0))
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(ret(1))
            Dim last As Xml.XmlNode = doc.DocumentElement.LastChild
            Assert.Equal("P019", last("CODE").InnerText)
            Assert.Equal("PROCESS", last("TYPE").InnerText)
            ' Only a non-empty TEXT is checked, not its wording.
            Assert.NotEqual("", last("TEXT").InnerText)
        Next
    End Sub

    <Fact>
    Public Sub ProductMessageInAnUnknownLanguageIsAnError()
        ' An unknown culture name throws instead of returning a status code.
        Assert.Throws(Of ArgumentException)(Function() New WELNONO.DAL_ReceiptNoModification().FnViewSelPrdIDDet("<ERRMSG></ERRMSG>", "xx-XX"))
    End Sub

    <Fact>
    Public Sub TagValuesAreWrittenAndReadBack()
        ' The nested A inside B checks that only the first A in document order is read or written.
        Dim xml As String = "<R><A>1</A><B><A>9</A></B></R>"
        For Each helper As Object In {New DAL_LONJlMktRt, New DAL_InPrincipal, New DAL_RiskAssessment}
            ' Because helper is typed Object, these calls are late-bound, which lets the three
            ' unrelated classes share one loop.
            Dim changed As String = helper.SetTagValue(xml, "A", "<C>2</C>")
            Assert.Equal("<R><A><C>2</C></A><B><A>9</A></B></R>", changed)
            ' The value was written as markup and comes back as the same inner XML.
            Assert.Equal("<C>2</C>", CStr(helper.GetTagValue(changed, "A")))
            ' Reading a missing tag gives an empty string, but writing to a missing tag throws
            ' NullReferenceException.
            Assert.Equal("", CStr(helper.GetTagValue(changed, "Missing")))
            Assert.Throws(Of NullReferenceException)(Function() helper.SetTagValue(xml, "Missing", "x"))
        Next
        For Each helper As Object In {New WELNONO.DAL_ReceiptNoModification, New WELNONO.DAL_ReceiptNoModification_BRS}
            ' The receipt classes replace the text of the first A in the same way.
            Assert.Equal("<R><A>2</A><B><A>9</A></B></R>", CStr(helper.SetTagValue(xml, "A", "2")))
        Next
    End Sub
End Class
