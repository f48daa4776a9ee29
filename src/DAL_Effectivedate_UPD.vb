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


''' <summary>
''' Deriving from MarshalByRefObject lets the instance be used across application domains through a
''' proxy instead of being copied.
''' </summary>
Public Class DAL_Effectivedate_UPD
    Inherits System.MarshalByRefObject
#Region "Variable Declaration"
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
    Private cnSQL As SqlConnection = New SqlConnection
    Private Coln() As Collection
    Private DS As DataSet = New DataSet
    Private _ScrXmlSchema As String
    Private strerrmsg As String, strmsgparam1 As String, strmsgparam2 As String, strerrmsg1 As String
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


    ''' <summary>
    ''' Loads the connection string and database type from configuration, then replaces objdb with a
    ''' new DataAccess set to that type. Nothing is assigned to the return value, so callers always
    ''' get Nothing.
    ''' </summary>
    Public Function FnInitComp() As Object
        ' The configured type text has to convert to a UdtDataAccessType value, otherwise the cast
        ' throws and is rethrown below.
        Try


            '-- Picks up the instance of the tpm information from the
            '-- Tpm Configuration Object bound to this assembly
            P_CnStr = objBConfg.GetCnStr
            '-- Gets the Dataprovider type ( SQL or OLEDB) from the Configuration file
            P_strType = objBConfg.GetDBType
            '-- Instantiates the Dataaccess Object
            objdb = New DataAccess
            '-- sets the DBtype used for comunication with the Dataaccess Object 
            objdb.propDBType = CType(P_strType, DataAccess.UdtDataAccessType)
        Catch ex As Exception
            ' Rethrows with the original stack trace.
            Throw

        Finally
        End Try
    End Function
#Region "Public Property"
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
