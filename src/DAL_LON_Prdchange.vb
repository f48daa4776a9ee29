' Loads the connection string and database type from configuration, applies the type to a freshly
' built DataAccess object in FnInitComp, and holds a schema string set through ScrXmlSchema.
Imports System.Data.SqlClient

Imports TTDataAccess.FRW.TTDataAccess.DataAccess
Imports TTDataAccess.FRW.TTDataAccess.DACustomAttributes
Imports TTDataAccess.FRW.TTDataAccess.DAAttributeException
Imports TTDataAccess.FRW.TTDataAccess.DAComCon



''' <summary>
''' Deriving from MarshalByRefObject lets another application domain call an instance through a
''' proxy instead of receiving a copy.
''' </summary>
Public Class DAL_LON_Prdchange
    Inherits MarshalByRefObject

    Private P_CnStr As String
    Private P_strType As String
    Private p_Result As Integer
    Private dataread As SqlDataReader
    Private intResult As Integer

    ''' <summary>
    ''' An upper bound of 2 gives three elements, indexes 0 to 2.
    ''' </summary>
    Private StrRet(2) As String
    Private StrLclRet(2) As String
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
    ''' <summary>
    ''' objtdll and objTheDll each get their own StrManip instance from their initializers.
    ''' </summary>
    Private objtdll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private objTheDll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objbr As New WELNONO.BRValidation.ClsBRValidation

    ''' <summary>
    ''' Produces Nothing, since it declares no return type and returns nothing. It has to run before
    ''' objdb is used, because only the object made here gets a database type.
    ''' </summary>
    Public Function FnInitComp()
        Try
            P_CnStr = objBConfg.GetCnStr
            P_strType = objBConfg.GetDBType

            ' Discards the DataAccess built by the field initializer.
            objdb = New TTDataAccess.FRW.TTDataAccess.DataAccess
            ' A String cast to this enum converts through its numeric type, so numeric text such
            ' as "1" converts and names fail with InvalidCastException. The Catch passes that
            ' exception on as is.
            objdb.propDBType =
           CType(P_strType, TTDataAccess.FRW.TTDataAccess.DataAccess.UdtDataAccessType)
        Catch ex As Exception
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' A plain stored value, with no validation on set.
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
