' Keeps per-instance data-access state together with two screen strings, the XML schema and its
' caption, which callers set and read through the two properties. Helpers for configuration, XML
' messages, string handling, data access and stored-procedure calls are created with each
' instance. The SQL and OLE DB connections start unopened and have no connection string.
#Region "Imports"
Imports System.XML
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports WELNONOFRW.FRW.CBS_Config
Imports WELNONOFRW.FRW.TTXMLMessage
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONO.BRValidation
#End Region

Public Class DAL_CollatDet

#Region " Private variables declaration"
    Private P_CnStr As String
    Private P_strType As String


    Private p_Result As Integer
    Private intResult As Integer
    Private StrRet(2) As String
    Private StrLclRet(2) As String
    Private DSObj As DataSet
    Private colParam As Collection
    Private colparamname As Collection
    Private Coln() As Collection
    Private ds As New DataSet
    Private dtreader As SqlDataReader
    Private cnsql As New SqlConnection
    Private cnole As New OleDbConnection
    ''' <summary>
    ''' Starts as an empty ERRMSG element rather than Nothing, so code that reads it before any
    ''' error is recorded still gets well-formed XML.
    ''' </summary>
    Private strerrmsg As String = "<ERRMSG></ERRMSG>"
    ' Required for CBS Configuration

    Private objBConfg As WELNONOFRW.FRW.CBS_Config.CBS_Config = _
        New WELNONOFRW.FRW.CBS_Config.CBS_Config

    ' Required for XML Schema /XML Message passing
    Private objXMLMsg As WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage = _
        New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    ' Required for tradition Collection function
    Private objTheDll As WELNONOFRW.FRW.TTDeveloper.StrManip = _
        New WELNONOFRW.FRW.TTDeveloper.StrManip
    ' Dataaccess for back ground array work
    Private objdb As DataAccess = New DataAccess
    ' Dataaccess for back ground array work
    Private objTxn As DAComCon = New DAComCon
    ''' <summary>
    ''' objtll and objclas are further StrManip instances, separate objects from objTheDll.
    ''' </summary>
    Private objtll As WELNONOFRW.FRW.TTDeveloper.StrManip = _
        New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objclas As WELNONOFRW.FRW.TTDeveloper.StrManip = _
        New WELNONOFRW.FRW.TTDeveloper.StrManip
    ' Object of the BR Class
    Private objBr As ClsBRValidation = New ClsBRValidation
    Private _ScrXmlSchema As String, _ScrXmlCaption As String
    Private colnEntVar() As Collection
#End Region
#Region " Properties "
    ''' <summary>
    ''' Passes the value through to _ScrXmlSchema with no checks, and it stays Nothing until set.
    ''' </summary>
    Public Property ScrXmlSchema() As String
        Get
            Return (_ScrXmlSchema)
        End Get
        Set(ByVal value As String)
            _ScrXmlSchema = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same pattern for the caption, which is Nothing until set.
    ''' </summary>
    Public Property ScrXmlCaption() As String
        Get
            Return (_ScrXmlCaption)
        End Get
        Set(ByVal value As String)
            _ScrXmlCaption = value
        End Set
    End Property
#End Region
End Class
