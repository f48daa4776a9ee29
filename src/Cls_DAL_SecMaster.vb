' Holds per-instance state for a data-access class: connection settings, result arrays, datasets,
' SQL and OLE DB connections, and framework helper objects, each helper created along with the
' instance. Callers read and write the screen schema string through ScrXmlSchema, which stores and
' returns the value unchanged.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports WELNONOFRW
Imports WELNONO.WELNONOCommon


Public Class Cls_DAL_SecMaster

    Dim P_CnStr As String
    Dim P_strType As String

    Dim p_Result As Integer
    Dim intResult As Integer
    ''' <summary>
    ''' Declared with an upper bound of 2, so each of these arrays has three slots, 0 to 2.
    ''' </summary>
    Dim StrRet(2) As String
    Dim StrLclRet(2) As String
    Dim DSObj As DataSet
    Dim colParam As Collection
    Dim colparamname As Collection
    Dim Coln() As Collection
    Dim ds As New DataSet
    Dim dtreader As SqlDataReader
    Dim cnsql As New SqlConnection
    Dim cnole As New OleDbConnection
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than Nothing.
    ''' </summary>
    Dim strerrmsg As String = "<ERRMSG></ERRMSG>"
    Private _ScrXmlSchema As String
    Dim colnEntVar() As Collection

    Dim objBConfg As New FRW.CBS_Config.CBS_Config
    Dim objXMLMsg As New FRW.TTXMLMessage.clsXMLMessage
    Dim objTheDll As New FRW.TTDeveloper.StrManip
    Dim objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Dim objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Dim objtll As New FRW.TTDeveloper.StrManip
    Dim objclas As New FRW.TTDeveloper.StrManip

    Dim objBr As New BRValidation.ClsBRValidation



#Region "Xml Related Function"

    Public Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal Value As String)
            _ScrXmlSchema = Value
        End Set
    End Property

#End Region ' - XML

End Class
