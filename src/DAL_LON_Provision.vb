' Reads the configured connection string and database type, builds a DataAccess object carrying
' that type in FnInitComp, and keeps a schema string that callers set and read through
' ScrXmlSchema.
Imports System.Data.SqlClient

Imports TTDataAccess.FRW.TTDataAccess.DataAccess
Imports TTDataAccess.FRW.TTDataAccess.DACustomAttributes
Imports TTDataAccess.FRW.TTDataAccess.DAAttributeException
Imports TTDataAccess.FRW.TTDataAccess.DAComCon

''' <summary>
''' MarshalByRefObject makes calls from another application domain go through a proxy to this same
''' instance.
''' </summary>
Public Class DAL_LON_Provision
    Inherits MarshalByRefObject

    Private P_CnStr As String
    Private P_strType As String
    Private p_Result As Integer
    Private dataread As SqlDataReader
    Private intResult As Integer

    Private StrRet(2) As String
    Private StrLclRet(2) As String
    ''' <summary>
    ''' Like StrRet and StrLclRet, this holds three strings, indexes 0 to 2.
    ''' </summary>
    Private stgofcons(2) As String
    Private intRet As Integer

    Private DSObj As DataSet
    Private colParam, colparamName As Collection

    Private cnSQL As New SqlConnection

    Private Coln() As Collection

    Private DS As New DataSet

    Private _ScrXmlSchema As String

    Private strerrmsg As String

    Private strmsgparam1 As String
    Private strmsgparam2 As String
    Private strerrmsg1 As String


    Private objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private objTheDll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objbr As New WELNONO.BRValidation.ClsBRValidation

    ''' <summary>
    ''' Has no return type or Return, so its result is Nothing. objdb has no database type set until
    ''' this runs.
    ''' </summary>
    Public Function FnInitComp()
        Try

            P_CnStr = objBConfg.GetCnStr
            P_strType = objBConfg.GetDBType

            ' A new DataAccess replaces the one created by the field initializer, and only this
            ' one is configured below.
            objdb = New TTDataAccess.FRW.TTDataAccess.DataAccess
            ' The String is converted to the enum through its underlying integer, so non-numeric
            ' configuration text throws InvalidCastException. The bare Throw rethrows it with its
            ' stack trace intact.
            objdb.propDBType =
           CType(P_strType, TTDataAccess.FRW.TTDataAccess.DataAccess.UdtDataAccessType)
        Catch ex As Exception
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Keeps whatever is assigned, including Nothing or an empty string.
    ''' </summary>
    Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal value As String)
            _ScrXmlSchema = value
        End Set
    End Property

End Class
