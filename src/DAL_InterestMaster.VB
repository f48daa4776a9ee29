Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTErrorHandler
Imports WELNONOFRW.FRW.CBS_Config
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTSeqCreator
Imports WELNONO.WELNONOGEN
Imports WELNONO.BRValidation
Imports System.XML

Public Class DAL_InterestMaster
   Dim P_CnStr As String
   Dim P_strType As String
   Dim p_Result As Integer
   Dim intResult As Integer
   Dim StrRet(2), StrLclRet(2) As String
   Dim DSObj As DataSet
   Dim colParam As Collection
   Dim Coln() As Collection
   Dim ds As New DataSet
   Dim dtreader As SqlDataReader
   Dim cnsql As New SqlConnection
   Dim cnole As New OleDbConnection
   Dim strerrmsg As String = "<ERRMSG></ERRMSG>"
   Dim _ScrXmlSchema As String
   Dim colnEntVar() As Collection

   Dim objBConfg As New CBS_Config
   Dim objXMLMsg As New clsXMLMessage
   Dim objTheDll As New StrManip
   Dim objdb As New DataAccess
   Dim objTxn As New DAComCon
   Dim objtll As New StrManip
   Dim objclas As New StrManip
   Dim colparamname As Collection

   Dim objBr As New ClsBRValidation


   Public Property ScrXmlSchema() As String
       Get
           Return _ScrXmlSchema
       End Get
       Set(ByVal Value As String)
           _ScrXmlSchema = Value
       End Set
   End Property

   Dim _ScrXmlCaption As String
   Public Property ScrXmlCaption() As String
       Get
           Return _ScrXmlCaption
       End Get
       Set(ByVal Value As String)
           _ScrXmlCaption = Value
       End Set
   End Property
End Class
