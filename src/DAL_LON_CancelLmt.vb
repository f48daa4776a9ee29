' Reads the connection string and database type from configuration in FnInitComp, then builds the
' DataAccess object with that type, while ScrXmlSchema keeps a string set by the caller.
Imports System.Data.SqlClient

Imports TTDataAccess.FRW.TTDataAccess.DataAccess
Imports TTDataAccess.FRW.TTDataAccess.DACustomAttributes
Imports TTDataAccess.FRW.TTDataAccess.DAAttributeException
Imports TTDataAccess.FRW.TTDataAccess.DAComCon


''' <summary>
''' MarshalByRefObject lets code in another application domain reach an instance through a proxy
''' rather than a copy.
''' </summary>
Public Class DAL_LON_CancelLmt
    Inherits MarshalByRefObject

    Dim P_CnStr As String
    Dim P_strType As String
    Dim p_Result As Integer
    Dim dataread As SqlDataReader
    Dim intResult As Integer
    ''' <summary>
    ''' New String(2) {} gives three slots, indexes 0 to 2, each Nothing until assigned.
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
    ''' Has no As clause and no Return, so callers get Nothing back. It must run before objdb is
    ''' used, because only the object it creates has propDBType set.
    ''' </summary>
    Public Function FnInitComp()
        Try
            P_CnStr = objBConfg.GetCnStr
            P_strType = objBConfg.GetDBType

            objdb = New TTDataAccess.FRW.TTDataAccess.DataAccess
            ' CType from a String to an enum converts through the enum's numeric type, so the
            ' configured type must be numeric text. Any other text throws InvalidCastException,
            ' which the Catch passes on unchanged.
            objdb.propDBType =
           CType(P_strType, TTDataAccess.FRW.TTDataAccess.DataAccess.UdtDataAccessType)

        Catch ex As Exception
            Throw
        Finally
        End Try
    End Function


    Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal value As String)
            _ScrXmlSchema = value
        End Set
    End Property

End Class
