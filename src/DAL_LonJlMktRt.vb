' Provides initialisation and XML helpers for this data-access class. FuncInitComp loads
' connection settings through clsWELNONO and rebuilds objDB with the database type. FnAssignToDS
' widens the first table of a DataSet by one string column, set on its first row. SetTagValue and
' GetTagValue write or read the inner markup of the first element with a given name in an XML
' string. The two properties only store schema and caption text.
Imports System.Data.OleDb
Imports System.Data.SqlClient

#Region " Class/Module    : DAL_LonJlMktRt"
'/******************************************************************************************
' * Class/Module : DAL_LonJlMktRt
' *
' * Namespace    : WELNONO.DAL_Loans
' *
' *******************************************************************************************/

#End Region
Public Class DAL_LONJlMktRt

#Region "Data member Declarations"
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objErr As New WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Private drSqlRead As SqlDataReader
    Private cnSQL As New SqlConnection
    Private objxml As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage                                                      ' XML Message class object
    ' Connection object for Ole
    Private cnOLE As New OleDbConnection
    ' Data reader for Ole
    Private droleRead As OleDbDataReader
    Private objtdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private ObjTTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objDB As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Private ObjWELNONO As New WELNONO.DAL_WELNONO.clsWELNONO
    Private objBr As New WELNONO.BRValidation.ClsBRValidation
    Private objWELNONOGEN As New WELNONO.WELNONOGEN.clsWELNONOGEN
    Private objunauth As New WELNONOFRW.FRW.TTUnAuthorized.TTUnAuthorized
    Dim strunauth(2) As String
    Private P_strType As String
    ' Database type (1 - MSSQL Server, 2 - Oracle, 3 - MS Access) 
    Private P_cnStr As String  'Connection string for the database 
    Dim StrRet(2) As String
    Dim strerrmsg As String
    Dim StrLclRet(2) As String
    Dim UniqueId As String
    Dim strscreen As String
    Dim strOprn As String
    Dim strCrtdBy As String
    Dim strCrtdDt As String
    Dim strMnuId As String
    Dim intResult As Integer
    Dim strTblName As String
    Dim strxmlstring As String
    Dim Result As Integer
    Dim lngRows As Long, lngCols As Long, lngLoop As Long
    Dim strlang As String
    Dim dss As DataSet
    Dim dsby As DataSet
    Dim mode As String
    Dim objdss As DataSet
    Dim ds As New DataSet
    Dim colnEntVar() As Collection
    Dim colResult() As Collection
    Dim DSobj As DataSet
    Dim dsup As New DataSet
    Dim StrRetValue As String
    Dim colDisplay As New Collection
    Dim IsHistory As String

#End Region

    '/*
    '***************************************************************
    ' * Name         : FuncInitComp        
    ' ***************************************************************
    '*/
#Region "Function FuncInitComp"
    ''' <summary>
    ''' Reads the connection string and database type from clsWELNONO. objDB is replaced by a
    ''' new DataAccess so that the type set on the next line applies to a fresh instance. Any
    ''' exception is rethrown unchanged.
    ''' </summary>
    Public Function FuncInitComp()
        Try
            P_cnStr = ObjWELNONO.GetCnStr
            P_strType = ObjWELNONO.GetDBType
            objDB = New TTDataAccess.FRW.TTDataAccess.DataAccess
            objDB.propDBType = P_strType
        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function
#End Region

    '/*
    '***************************************************************
    ' * Name         : FnAssignToDS      
    ' ***************************************************************
    '*/
#Region "Private Function FnAssignToDS"
    ''' <summary>
    ''' Each call adds a new String column named ItmName and sets it on row 0 only; other rows get
    ''' DBNull. For example, a one-row table with ("BrID", "001") gains column BrID holding "001".
    ''' The table needs at least one row and no existing column of that name, otherwise the
    ''' DataTable throws. A Nothing ItmVal throws on ToString. Every exception is rethrown.
    ''' </summary>
    Private Function FnAssignToDS(ByRef DSet As DataSet, ByVal ItmName As String, ByVal ItmVal As String)
        Try
            DSet.Tables(0).Columns.Add(ItmName, System.Type.GetType("System.String"))
            DSet.Tables(0).Rows(0).Item(ItmName) = ItmVal.ToString
        Catch ex As Exception
            Throw
        End Try
    End Function
#End Region

    '/*'***************************************************************
    ' * Name         : ScrXmlCaption        
    ' ***************************************************************
    '*/
#Region "Property ScrXmlCaption"
    Dim _ScrXmlCaption As String
    Property ScrXmlCaption() As String
        Get
            Return _ScrXmlCaption
        End Get
        Set(ByVal Value As String)
            _ScrXmlCaption = Value
        End Set
    End Property
#End Region
    '/*
    '***************************************************************
    ' * Name         : ScrXmlSchema           
    ' ***************************************************************
    '*/
#Region "Property ScrXmlSchema"
    Dim _ScrXmlSchema As String
    Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal Value As String)
            _ScrXmlSchema = Value
        End Set
    End Property
#End Region

    '/*
    '***************************************************************
    ' * Name         : SetTagValue         
    ' ***************************************************************
    '*/
#Region "Public Function SetTagValue"
    ''' <summary>
    ''' Parses XMLStr, replaces the content of the first element named TagName in document order,
    ''' and returns the whole document. value is set as InnerXml, so it is parsed as markup and
    ''' malformed text throws XmlException. For example,
    ''' ("&lt;R&gt;&lt;A&gt;1&lt;/A&gt;&lt;A&gt;2&lt;/A&gt;&lt;/R&gt;", "A", "9") returns
    ''' "&lt;R&gt;&lt;A&gt;9&lt;/A&gt;&lt;A&gt;2&lt;/A&gt;&lt;/R&gt;". With no matching element,
    ''' xEle is Nothing and the assignment throws.
    ''' </summary>
    Public Function SetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String
        Dim xml As New Xml.XmlDocument
        xml.LoadXml(XMLStr)
        Dim xEle As Xml.XmlElement = CType(xml.GetElementsByTagName(TagName).Item(0), Xml.XmlElement)
        xEle.InnerXml = value
        ' The document's InnerXml is reserialised markup, so it includes any XML declaration and
        ' may differ in whitespace from the input text.
        Return xml.InnerXml
    End Function
#End Region

    '/*
    '***************************************************************
    ' * Name         : GetTagValue     
    ' ***************************************************************
    '*/
#Region "Public Function GetTagValue"
    ''' <summary>
    ''' Returns the inner markup of the first element named TagName, or "" when none exists; child
    ''' elements come back as markup, not plain text. For example,
    ''' ("&lt;R&gt;&lt;A&gt;x&lt;/A&gt;&lt;/R&gt;", "A") gives "x", while tag "B" gives "". Invalid
    ''' XML throws from LoadXml.
    ''' </summary>
    Public Function GetTagValue(ByVal Str As String, ByVal TagName As String) As String
        Dim xml As New Xml.XmlDocument
        xml.LoadXml(Str)
        Dim xList As Xml.XmlNodeList
        xList = xml.GetElementsByTagName(TagName)
        If xList.Count > 0 Then
            Return xList(0).InnerXml
        Else
            Return ""
        End If
    End Function
#End Region
End Class
