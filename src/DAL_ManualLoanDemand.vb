' Keeps the configuration, XML, validation and data-access helper objects for manual loan demand
' handling, with a settable screen schema string. FnInitComp copies the connection string and
' database type from CBS_Config into fields and gives objdb a fresh DataAccess with that type.
' Before it runs, objdb is the field-initialised instance with no type set by this class.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports WELNONO.DAL_WELNONO
Imports WELNONO.BRValidation

Imports WELNONOFRW.FRW.CBS_Config.CBS_Config
Imports WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
Imports TTDataAccess.FRW.TTDataAccess


Imports TTDataAccess.FRW.TTDataAccess.DataAccess
Imports TTDataAccess.FRW.TTDataAccess.DAComCon
Imports WELNONOFRW.FRW.TTDeveloper.StrManip

Public Class DAL_ManualLoanDemand


#Region "Declarations"
    Private P_CnStr As String

    Private P_strType As String
    Private strerrmsg As String


    Private p_Result As Integer
    Private intResult As Integer
    Private StrRet(2) As String
    Private StrLclRet(2) As String
    Private _ScrXmlSchema As String
    Private colParam As Collection
    Private Coln() As Collection
    Private DSObj As DataSet
    Private ds As New DataSet
    Private dtreader As SqlDataReader
    Private cnsql As New SqlConnection
    Private cnole As New OleDbConnection
    Private colnEntVar() As Collection
    Private colparamname As Collection


#End Region
    'Object Declarations
    Private objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config                                 ' Configuration Class object
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage                            ' XML Message class object
    Private objTheDll As New WELNONOFRW.FRW.TTDeveloper.StrManip

    Private objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objbr As New WELNONO.BRValidation.ClsBRValidation

#Region "Function Init Component"
    Public Function FnInitComp()
        Try
            P_CnStr = objBConfg.GetCnStr
            P_strType = objBConfg.GetDBType
            ' The type is assigned after the new instance is created, so it never lands on the
            ' replaced object. If GetDBType throws, P_CnStr is already updated and the exception
            ' is rethrown unchanged.
            objdb = New TTDataAccess.FRW.TTDataAccess.DataAccess
            objdb.propDBType = P_strType
        Catch ex As Exception
            Throw
        Finally


        End Try
    End Function
#End Region


#Region "ScrXmlSchema"
    ''' <summary>
    ''' Plain holder; no code in this class reads the stored schema.
    ''' </summary>
    Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal Value As String)
            _ScrXmlSchema = Value
        End Set
    End Property
#End Region


End Class
