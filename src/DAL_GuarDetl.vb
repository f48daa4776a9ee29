' Holds per-instance data-access state and the screen XML schema string exposed by ScrXmlSchema.
' Because the class inherits MarshalByRefObject, code in another application domain reaches an
' instance by reference through a proxy, and its fields stay in the domain where it was created.
' Configuration, general, XML message, string, data-access and stored-procedure helpers are built
' with each instance.
#Region "Imports"
Option Strict On

Imports System.XML
Imports System.Data.SqlClient
Imports System.Data.OleDb

Imports WELNONOFRW.FRW.CBS_Config
Imports WELNONOFRW.FRW.TTXMLMessage
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONO.BRValidation
#End Region

Public Class DAL_GuarDetl
    Inherits System.MarshalByRefObject

#Region " Private Declarations "

    ''' <summary>
    ''' Several fields share one Private line here, but each is still a separate String field that
    ''' is Nothing until assigned.
    ''' </summary>
    Private P_CnStr As String, P_strType As String
    Private strOPRTN As String, _ScrXmlSchema As String
    Private strerrmsg As String
    Private StrRet(2) As String
    Private StrLclRet(2) As String
    Private p_Result As Integer, intResult As Integer, intRet As Integer
    Private dataread As SqlDataReader
    Private DSObj As DataSet, DS As DataSet = New DataSet
    Private colParam As Collection
    Private colparamName As Collection
    Private Coln() As Collection
    ''' <summary>
    ''' Created at construction like the other helpers, so building this class also builds a
    ''' clsWELNONOGEN.
    ''' </summary>
    Private objBSGen As WELNONO.WELNONOGEN.clsWELNONOGEN = _
                            New WELNONO.WELNONOGEN.clsWELNONOGEN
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
    ' Object of the BR Class
    Private objbr As ClsBRValidation = New ClsBRValidation

#End Region

#Region " Public property "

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
