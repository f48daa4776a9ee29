' Reads the connection string and database type from configuration, uses the type to set up a new
' DataAccess object in FnInitComp, and keeps a schema string set through ScrXmlSchema.
Imports System.Data.SqlClient

Imports TTDataAccess.FRW.TTDataAccess.DataAccess
Imports TTDataAccess.FRW.TTDataAccess.DACustomAttributes
Imports TTDataAccess.FRW.TTDataAccess.DAAttributeException
Imports TTDataAccess.FRW.TTDataAccess.DAComCon

''' <summary>
''' Inheriting MarshalByRefObject lets code in another application domain call this instance through
''' a proxy rather than a copy.
''' </summary>
Public Class DAL_LoanSuit
    Inherits MarshalByRefObject

    Dim P_CnStr As String
    Dim P_strType As String
    Dim p_Result As Integer
    Dim dataread As SqlDataReader
    Dim intResult As Integer
    ''' <summary>
    ''' New String(2) {} allocates three slots, indexes 0 to 2.
    ''' </summary>
    Dim StrRet() As String = New String(2) {}
    Dim StrLclRet() As String = New String(2) {}
    Dim intRet As Integer
    Dim DSObj As DataSet
    Dim colParam, colparamName As Collection
    Dim cnSQL As New SqlConnection

    Private Coln() As Collection
    Dim DS As New DataSet

    Private _ScrXmlSchema As String

    Dim strerrmsg As String
    Dim strmsgparam1, strmsgparam2, strerrmsg1 As String
    Dim objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config
    Dim objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage

    Dim objTheDll As New WELNONOFRW.FRW.TTDeveloper.StrManip

    Dim objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess

    Dim objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon

    Dim objbr As New WELNONO.BRValidation.ClsBRValidation


    ''' <summary>
    ''' No As clause and no Return, so the result is Nothing. Only after this call does objdb carry
    ''' a database type.
    ''' </summary>
    Public Function FnInitComp()
        Try
            P_CnStr = objBConfg.GetCnStr
            P_strType = objBConfg.GetDBType

            ' The DataAccess from the field initializer is replaced here and never configured.
            objdb = New TTDataAccess.FRW.TTDataAccess.DataAccess
            ' A String cast to the enum is converted as a number, so non-numeric configuration
            ' text throws InvalidCastException. The Catch passes it to the caller unchanged.
            objdb.propDBType =
           CType(P_strType, TTDataAccess.FRW.TTDataAccess.DataAccess.UdtDataAccessType)

        Catch ex As Exception
            Throw
        Finally
        End Try
    End Function


    ''' <summary>
    ''' Kept exactly as assigned, Nothing and empty included.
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
