' Holds per-instance data-access state and the screen XML schema string exposed by ScrXmlSchema,
' with configuration, XML message, string, stored-procedure and rule-check helpers created for
' each instance. Option Strict On makes implicit narrowing conversions and late binding compile
' errors throughout the file. Values taken from datasets or helpers therefore need explicit casts
' such as CStr or CType.
Option Strict On

#Region "Imports"

Imports System.Data.SqlClient
Imports System.Data
Imports System.XML
Imports WELNONOFRW.FRW.CBS_Config
Imports WELNONOFRW.FRW.TTXMLMessage
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONO.BRValidation
#End Region

Public Class Dal_ChrgsEntity

#Region "Variables declaration"
    Private P_CnStr As String
    Private P_strType As String
    Private p_Result As Integer
    Private dataread As SqlDataReader
    Private intResult As Integer
    Private StrRet(2) As String
    Private StrLclRet(2) As String
    Private intRet As Integer
    Private DSObj As DataSet
    Private colParam As Collection
    Private colparamName As Collection
    ''' <summary>
    ''' The SQL connection is created with no connection string and stays closed until code sets one
    ''' and opens it.
    ''' </summary>
    Private cnSQL As SqlConnection = New SqlConnection
    Private Coln() As Collection
    Private DS As DataSet = New DataSet

    Private _ScrXmlSchema As String
    Private strerrmsg As String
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
    Private objTxn As DAComCon = New DAComCon
    ' Object of the BR Class
    Private objbr As ClsBRValidation = New ClsBRValidation
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns exactly the value last set, or Nothing before any set.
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
