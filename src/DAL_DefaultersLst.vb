' Carries per-instance data-access state for one screen, with the screen's XML schema string, read
' and written through ScrXmlSchema, as the only public member. Configuration, XML message, string,
' stored-procedure and rule-check helpers are constructed with each instance. Both connections
' begin unopened.
#Region "Imports"
Option Strict On
Imports System.Data.SqlClient
Imports System.Data
Imports System.Data.OleDb
Imports System.XML
Imports WELNONOFRW.FRW.CBS_Config
Imports WELNONOFRW.FRW.TTXMLMessage
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONO.BRValidation
#End Region
Public Class DAL_DefaultersLst


#Region "General Declaration"
    Private P_CnStr As String
    Private P_strType As String
    Private p_Result As Integer
    Private intResult As Integer
    Private StrRet(2) As String
    Private StrLclRet(2) As String
    Private DSObj As DataSet
    Private colParam As Collection
    ''' <summary>
    ''' Coln() and colnEntVar() are declared without a size, so they are Nothing until an array is
    ''' assigned or ReDim is used.
    ''' </summary>
    Private Coln() As Collection
    Private ds As New DataSet
    Private dtreader As SqlDataReader
    Private cnsql As New SqlConnection
    Private cnole As New OleDbConnection
    Private strerrmsg As String
    Private _ScrXmlSchema As String
    Private colnEntVar() As Collection
    Private colparamname As Collection
    ' Required for CBS Configuration

    Private objBConfg As WELNONOFRW.FRW.CBS_Config.CBS_Config = _
        New WELNONOFRW.FRW.CBS_Config.CBS_Config

    ' Required for XML Schema /XML Message passing
    Private objXMLMsg As WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage = _
        New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private objTheDll As WELNONOFRW.FRW.TTDeveloper.StrManip = _
        New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objTxn As DAComCon = New DAComCon
    Private objbr As ClsBRValidation = New ClsBRValidation
#End Region

#Region "Properties"
    ''' <summary>
    ''' Stores and returns the value unchanged, with no validation, and gives Nothing before the
    ''' first set.
    ''' </summary>
    Public Property ScrXmlSchema() As String
        Get
            Return (_ScrXmlSchema)
        End Get
        Set(ByVal value As String)
            _ScrXmlSchema = value
        End Set
    End Property
#End Region

End Class
