Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Guid
Imports System.Xml
Imports WELNONOFRW
Imports WELNONO.WELNONOCommon

Public Class DAL_RiskAssessment
    Dim ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO     'Local Var Dec for cls
    Dim cnSQL As New SqlConnection
    Dim cnOLE As New OleDbConnection
    Dim objErr As New FRW.TTErrorHandler.ErrorHandler
    Dim objDB As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Dim objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Dim objxml As New FRW.TTXMLMessage.clsXMLMessage
    Dim drSqlRead As SqlDataReader
    Dim droleRead As OleDbDataReader
    Dim ObjTTdll As New FRW.TTDeveloper.StrManip
    Dim objtdll As New FRW.TTDeveloper.StrManip

    Dim objWELNONOGEN As New WELNONOGEN.clsWELNONOGEN
    Dim objBr As New BRValidation.ClsBRValidation
    Dim objunauth As New FRW.TTUnAuthorized.TTUnAuthorized

    Dim objXMLMsg As New FRW.TTXMLMessage.clsXMLMessage

    Dim P_strType As String
    Dim P_cnStr As String
    Dim StrRetValue As String
    Dim StrLclRet(2) As String
    Dim StrRet(2) As String
    Dim strunauth(2) As String

    Dim IsHistory As String

    Private _ScrXmlSchema As String
    Private _ScrXmlCaption As String

    Dim strerrmsg As String

    Dim UniqueId As String
    Dim strlang As String
    Dim mode As String
    Dim strscreen As String
    Dim strOprn As String
    Dim strCrtdBy As String
    Dim strCrtdDt As String
    Dim strTblName As String
    Dim strxmlstring As String
    Dim strMnuId As String

    Dim Result As Integer
    Dim intResult As Integer
    Dim lngRows As Long
    Dim lngCols As Long
    Dim lngLoop As Long
    Dim p_Result As Integer
    Dim dss, dsby, objdss As DataSet
    Dim ds As New DataSet
    Dim DSobj As DataSet
    Dim dsup As New DataSet
    Dim colResult() As Collection
    Dim colDisplay As New Collection
    Dim colnEntVar() As Collection

    ''' <summary>
    ''' Reads the connection string and database type from clsWELNONO and builds a new DataAccess
    ''' set to that type. The type text must convert with CInt, so a non-numeric value throws here,
    ''' and every failure is rethrown.
    ''' </summary>
    Public Function FuncInitComp()
        Try

            P_cnStr = ObjWELNONO.GetCnStr
            P_strType = ObjWELNONO.GetDBType
            objDB = New TTDataAccess.FRW.TTDataAccess.DataAccess
            objDB.propDBType = CInt(P_strType)
        Catch
            Throw

        Finally

        End Try

    End Function

    ''' <summary>
    ''' Adds ItmName as a string column to the first table and sets it on the first row. The DataSet
    ''' needs at least one table holding one row, a name already present as a column throws, and a
    ''' Nothing ItmVal fails on ToString.
    ''' </summary>
    Private Function FnAssignToDS(ByRef DSet As DataSet, ByVal ItmName As String, ByVal ItmVal As String)

        Try
            DSet.Tables(0).Columns.Add(ItmName, Type.GetType("System.String"))
            DSet.Tables(0).Rows(0).Item(ItmName) = ItmVal.ToString
        Catch ex As Exception
            Throw
        End Try

    End Function

#Region "XML"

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

    ''' <summary>
    ''' Only the first element named TagName, in document order, is changed. Value is parsed as
    ''' markup, so it must be a well-formed fragment, and a bare "&lt;" or "&amp;" fails. If the tag
    ''' is absent, xEle is Nothing and the assignment throws. The whole document is returned
    ''' re-serialised.
    ''' </summary>
    Public Function SetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim doc As New Xml.XmlDocument
        Dim xEle As Xml.XmlElement
        doc.LoadXml(XMLStr)
        xEle = doc.GetElementsByTagName(TagName).Item(0)
        xEle.InnerXml = value
        SetTagValue = doc.InnerXml
    End Function

    ''' <summary>
    ''' Returns the inner markup of the first match, not its plain text. Both an absent tag and an
    ''' empty one give "", so the two cannot be told apart, and malformed input throws from LoadXml.
    ''' </summary>
    Public Function GetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Dim doc As New Xml.XmlDocument
        Dim xList As Xml.XmlNodeList
        doc.LoadXml(Str)
        xList = doc.GetElementsByTagName(TagName)
        If xList.Count > 0 Then
            GetTagValue = xList(0).InnerXml
        Else
            GetTagValue = ""
        End If
    End Function

#End Region ' - XML

End Class
