' Gathers configuration, data-access, error, XML and string helpers for one screen, along with a
' dataset helper and two XML string helpers. FuncInitComp reads the connection string and database
' type into fields and rebuilds objDB, so objDB only carries that type after FuncInitComp has run.
' FnAssignToDS adds one named string value to the first row of a dataset. SetTagValue and
' GetTagValue write and read the inner markup of the first element with a given tag name.
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.CBS_Config
Imports WELNONOFRW.FRW.TTErrorHandler
Imports System.Xml
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONO.BRValidation

Public Class DAL_InPrincipal
    Private ObjConfig As New CBS_Config
    Private ObjWELNONO As New clsWELNONO
    Private cnSQL As New SqlConnection
    Private cnOLE As New OleDbConnection
    Private objErr As New ErrorHandler
    Private objDB As New DataAccess
    Private objTxn As New DAComCon
    ''' <summary>
    ''' objxml and objXMLMsg, like ObjTTdll and objtdll, are separate instances of the same helper
    ''' type.
    ''' </summary>
    Private objxml As New clsXMLMessage
    Private drSqlRead As SqlDataReader
    Private droleRead As OleDbDataReader
    Private ObjTTdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objtdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objWELNONOGEN As New WELNONO.WELNONOGEN.clsWELNONOGEN
    Private objBr As New ClsBRValidation
    Private objunauth As New WELNONOFRW.FRW.TTUnAuthorized.TTUnAuthorized
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private StrRetValue As String
    Private StrLclRet(2) As String
    Private StrRet(2) As String
    Private strunauth(2) As String
    Private P_strType As String
    Private P_cnStr As String
    Private _ScrXmlSchema As String
    Private _ScrXmlCaption As String
    Private strerrmsg As String
    Private IsHistory As String
    Private UniqueId As String
    Private strlang As String
    Private mode As String
    Private strscreen As String
    Private strOprn As String
    Private strCrtdBy As String
    Private strCrtdDt As String
    Private strTblName As String
    Private strxmlstring As String
    Private strMnuId As String
    Private Result As Integer
    Private intResult As Integer
    Private lngRows As Long
    Private lngCols As Long
    Private lngLoop As Long
    Private p_Result As Integer
    ''' <summary>
    ''' In VB.NET all three names on this line are DataSet, and each is Nothing until assigned.
    ''' </summary>
    Private dss, dsby, objdss As DataSet
    Private ds As New DataSet
    Private DSobj As DataSet
    Private dsup As New DataSet
    Private colResult() As Collection
    Private colDisplay As New Collection
    Private colnEntVar() As Collection
    ''' <summary>
    ''' Connection string and database type come from clsWELNONO here, not from ObjConfig. The
    ''' type text has to convert to a UdtDataAccessType value or the cast throws. Callers always
    ''' get Nothing back.
    ''' </summary>
    Public Function FuncInitComp() As Object
        Try
            ' Getting the configuration information from config file
            P_cnStr = ObjWELNONO.GetCnStr
            ' Getting the typeof databse(i.e SQL/OLEDB typr database) from config file
            P_strType = ObjWELNONO.GetDBType
            ' Calling the necessory constructor objects
            objDB = New DataAccess
            ' Setting the Database variable
            objDB.propDBType = CType(P_strType, DataAccess.UdtDataAccessType)
        Catch ex As Exception
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Requires DSet to have a first table with at least one row. Adding a column name that already
    ''' exists throws, and so does a Nothing ItmVal at ToString. For example, ItmName "Rate" with
    ''' ItmVal "7.5" adds a Rate column whose row 0 holds "7.5" and whose other rows hold DBNull.
    ''' Nothing is returned.
    ''' </summary>
    Private Function FnAssignToDS(ByRef DSet As DataSet, ByVal ItmName As String, ByVal ItmVal As String)
        Try

            DSet.Tables(0).Columns.Add(ItmName, Type.GetType("System.String"))
            DSet.Tables(0).Rows(0)(ItmName) = ItmVal.ToString

        Catch ex As Exception
            Throw
        End Try
    End Function


#Region " Properties "

    Public Property ScrXmlCaption() As String
        Get
            Return (_ScrXmlCaption)
        End Get
        Set(ByVal value As String)
            _ScrXmlCaption = value
        End Set
    End Property

    Public Property ScrXmlSchema() As String
        Get
            Return (_ScrXmlSchema)
        End Get
        Set(ByVal value As String)
            _ScrXmlSchema = value
        End Set
    End Property

#End Region

#Region " public function "

    Public Function SetTagValue(ByVal XMLStr As String, ByVal TagName As String, ByVal value As String) As String

        Dim objDoc As New XmlDocument
        ' Turning off the resolver stops external DTDs and entities from being fetched while the
        ' string loads.
        objDoc.XmlResolver = Nothing
        objDoc.LoadXml(XMLStr)
        ' GetElementsByTagName searches the whole document, so only the first matching element is
        ' changed. If none matches, xEle is Nothing and the next line throws.
        Dim xEle As XmlElement = CType(objDoc.GetElementsByTagName(TagName).Item(0), XmlElement)
        ' InnerXml parses value as markup, so "<B/>" becomes a child element and text with a bare
        ' & throws. For example, "<R><A>1</A></R>" with tag "A" and value "2" returns
        ' "<R><A>2</A></R>".
        xEle.InnerXml = value
        SetTagValue = objDoc.InnerXml
    End Function

    Public Function GetTagValue(ByVal Str As String, ByVal TagName As String) As String

        Dim objDoc As New XmlDocument
        Dim nodList As XmlNodeList
        objDoc.XmlResolver = Nothing
        objDoc.LoadXml(Str)
        nodList = objDoc.GetElementsByTagName(TagName)
        If nodList.Count > 0 Then
            ' InnerXml keeps markup and escapes, so <A>x&amp;y</A> yields x&amp;y, not x&y.
            ' Malformed input throws at LoadXml before reaching this check.
            GetTagValue = nodList(0).InnerXml
        Else
            GetTagValue = ""
        End If
    End Function

#End Region
End Class
