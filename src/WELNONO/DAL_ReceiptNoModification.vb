' Builds a process message for the caller and offers small helpers for datasets and XML text.
' FnViewSelPrdIDDet appends message P019, with text read from resources in the given language, to
' the caller's error XML, and returns it in a three-slot array marked "0"; it reads no data.
' FnAssignToDS adds one string column to the first table and fills row 0. SetTagValue rewrites one
' element inside an XML string.
Imports WELNONO.DAL_LOANS
Imports System.Xml
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Guid
Imports WELNONOFRW
Imports WELNONO.WELNONOCommon

Namespace Global.WELNONO
Public Class DAL_ReceiptNoModification

    Private _ScrXmlCaption As String
    Private _ScrXmlSchema As String



    Public Property ScrXmlCaption() As String
        Get
            Return _ScrXmlCaption
        End Get
        Set(ByVal Value As String)
            _ScrXmlCaption = Value
        End Set
    End Property

    Public Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal Value As String)
            _ScrXmlSchema = Value
        End Set
    End Property

    Public Function FnViewSelPrdIDDet(ByVal StrErrMsg As String, ByVal StrLang As String) As String()
        Dim objTheStrM As New FRW.TTDeveloper.StrManip
        Dim objXMLMsg As FRW.TTXMLMessage.clsXMLMessage
        Dim ArrRet(2) As String
        objXMLMsg = New FRW.TTXMLMessage.clsXMLMessage
        Try
            ' StrErrMsg is ByVal, so the caller's string is unchanged, and only ArrRet(1) carries
            ' the appended message.
            StrErrMsg = objXMLMsg.FuncAppendMessage(StrErrMsg, "P019", "PROCESS", objTheStrM.FNReadResource("P019", StrLang, "MSG"), "")
            ArrRet(0) = "0"
            ArrRet(1) = StrErrMsg

            Return ArrRet

        Catch ex As Exception
            Throw
        End Try
    End Function

    Private Function FnAssignToDS(ByRef DSet As DataSet, ByVal ItmName As String, ByVal ItmVal As String)

        Try
            ' Needs at least one table with one row. A column name already present throws
            ' DuplicateNameException, and a Nothing ItmVal throws on ToString.
            DSet.Tables(0).Columns.Add(ItmName, Type.GetType("System.String"))
            DSet.Tables(0).Rows(0).Item(ItmName) = ItmVal.ToString
        Catch ex As Exception
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Sets only the first matching element, and value must be well-formed markup. An absent tag
    ''' leaves xEle as Nothing and throws.
    ''' </summary>
    Public Function SetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim doc As New Xml.XmlDocument
        Dim xEle As Xml.XmlElement
        doc.LoadXml(XMLStr)
        xEle = doc.GetElementsByTagName(TagName).Item(0)
        xEle.InnerXml = value
        SetTagValue = doc.InnerXml
    End Function

End Class

End Namespace
