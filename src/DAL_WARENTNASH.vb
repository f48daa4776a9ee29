' Keeps data-access state for one instance, with FnInitComp loading the connection string and
' database type from configuration, and a ScrXmlSchema property for a schema string. Inheriting
' MarshalByRefObject lets callers in another application domain use the object through a proxy
' rather than a copy.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports WELNONOFRW
Imports WELNONO.WELNONOCommon
Imports System.Data


Public Class DAL_WARENTNASH
    Inherits MarshalByRefObject

    Dim P_CnStr As String
    Dim P_strType As String
    Dim p_Result As Integer
    Dim dataread As SqlDataReader
    Dim intResult As Integer
    Dim StrRet(2) As String
    Dim StrLclRet(2) As String
    Dim intRet As Integer
    Dim DSObj As DataSet
    Dim colParam As Collection
    Dim colparamName As Collection
    Dim cnSQL As New SqlConnection
    Dim Coln() As Collection
    Dim DS As New DataSet
    Private _ScrXmlSchema As String
    ''' <summary>
    ''' These message strings start as Nothing.
    ''' </summary>
    Dim strerrmsg, strmsgparam1, strmsgparam2, strerrmsg1 As String

    Dim objBConfg As New FRW.CBS_Config.CBS_Config
    Dim objXMLMsg As New FRW.TTXMLMessage.clsXMLMessage
    Dim objTheDll As New FRW.TTDeveloper.StrManip
    Dim objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Dim objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon

    Dim objbr As New BRValidation.ClsBRValidation

    ''' <summary>
    ''' Replaces the DataAccess built with the instance by a new one typed from CInt of the
    ''' configured value; non-numeric text throws and is rethrown.
    ''' </summary>
    Public Function FnInitComp()
        Try
            P_CnStr = objBConfg.GetCnStr
            P_strType = objBConfg.GetDBType
            objdb = New TTDataAccess.FRW.TTDataAccess.DataAccess
            objdb.propDBType = CInt(P_strType)
        Catch
            Throw

        Finally

        End Try
    End Function


    Public Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal Value As String)
            _ScrXmlSchema = Value
        End Set
    End Property
End Class
