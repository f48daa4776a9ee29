' Holds screen state for the data-access layer. Two public string properties carry the screen's
' XML caption and XML schema, and each stores its value in a private field and returns it
' unchanged. Every field declared As New builds its helper object when the class is instantiated,
' so each instance owns its own set of helpers. Fields declared without New, such as objErr and
' objDB, stay Nothing until assigned.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports WELNONOFRW.FRW.CBS_Config
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.TTErrorHandler

Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTUnAuthorized
Imports WELNONO.BRValidation
Imports WELNONO.WELNONOGEN
Public Class DAL_LetterOfCredit
   Dim objUnAuth As New TTUnAuthorized
   Dim objBSyGen As New clsWELNONOGEN
   Dim ObjWELNONO As New CBS_Config
   Dim objXMLMsg As New clsXMLMessage
   Dim objTxn As New DAComCon
   Dim objErr As ErrorHandler
   Dim objDB As DataAccess
   Dim objTDll As New StrManip
   Dim objbr As New ClsBRValidation
   Dim ds As New DataSet
   Dim P_strApp, P_strpath As String
   Dim P_blnlog As Boolean
   Dim drSqlRead As SqlDataReader
   Dim drOleRead As OleDbDataReader
   Dim dap As SqlDataAdapter
   Dim DSobj As DataSet
   ''' <summary>
   ''' Each name in a shared As New declaration gets its own DataSet, so dsRetVal and dsGroupID are
   ''' separate objects.
   ''' </summary>
   Dim dsRetVal, dsGroupID As New DataSet
   Dim colParam, colParamName As Collection

   Dim ColnEntVar() As Collection
   Dim p_Result, intResult As Integer
   ''' <summary>
   ''' A bound of 2 gives each array three slots, indexes 0 to 2.
   ''' </summary>
   Dim strRet(2), strLclRet(2), strGroupID(2) As String

   Dim strScrID, strBrID, strMnuID, strUID, strLogDt, strUnqID As String
   Dim strtblName, XMLSchema As String

   Public Property ScrXmlCaption() As String
       Get
           Return _ScrXmlCaption
       End Get
       Set(ByVal Value As String)
           _ScrXmlCaption = Value
       End Set
   End Property
   Dim _ScrXmlCaption As String
   Dim strErrMsg, StrRetValue, strlang As String
   Dim StrtblNm, StrFldNm, StrMsgParam As String
   Dim strerrmsg1, strret1 As String
   Dim strPrdID, strAcctID, strOPRTN As String

   ''' <summary>
   ''' The schema text is kept in the XMLSchema field declared above, not in an underscore-prefixed
   ''' field like the caption's.
   ''' </summary>
   Public Property ScrXmlSchema() As String
       Get
           Return XMLSchema
       End Get
       Set(ByVal value As String)
           XMLSchema = value

       End Set
   End Property

End Class
