' Data-access class offering FnInitComp and an XML schema property. FnInitComp takes the
' connection string and database type from configuration and swaps the construction-time
' DataAccess for a new instance tagged with that type. Callers should run FnInitComp before
' relying on objdb's database type. As a MarshalByRefObject, the instance can be used across
' application domain boundaries through a proxy rather than as a copy.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb

Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.CBS_Config
Imports WELNONOFRW.FRW.TTDeveloper
Imports TTDataAccess.FRW.TTDataAccess

Imports WELNONO.BRValidation

Public Class DAL_LoanChqPrint
    Inherits MarshalByRefObject
   Dim P_CnStr As String
   Dim P_strType As String
   Dim p_Result As Integer
   Dim dataread As SqlDataReader
   Dim intResult As Integer
   Dim StrRet(2), StrLclRet(2) As String
   Dim intRet As Integer
   Dim DSObj As DataSet
   Dim colParam, colparamName As Collection
   Dim cnSQL As New SqlConnection
   Dim Coln() As Collection
   Dim DS As New DataSet
   Dim _ScrXmlSchema As String
   Dim strerrmsg As String
   Dim strmsgparam1, strmsgparam2, strerrmsg1 As String

   Dim objBConfg As New CBS_Config
   Dim objXMLMsg As New clsXMLMessage
   Dim objTheDll As New StrManip
   Dim objdb As New DataAccess
   Dim objTxn As New DAComCon
   Dim objbr As New ClsBRValidation

   ''' <summary>
   ''' Returns Nothing because no value is assigned. Bare Throw passes any configuration or
   ''' construction error up unchanged, keeping its stack trace.
   ''' </summary>
   Public Function FnInitComp()
       Try
           'Get the connection Details
           P_CnStr = objBConfg.GetCnStr
           P_strType = objBConfg.GetDBType
           'Initiate the Dataaccess class with the connectiondetails
           objdb = New DataAccess
           ' Only the database type reaches the new DataAccess; the connection string stays in
           ' P_CnStr.
           objdb.propDBType = P_strType

       Catch ex As Exception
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
