Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Common
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONOFRW.FRW.TTSeqCreator
Imports WELNONOFRW.FRW.TTErrorHandler

Imports WELNONOFRW.FRW.TTUnAuthorized
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONO.BRValidation
Imports WELNONO.WELNONOGEN
Imports WELNONO.DAL_WELNONO
Imports WELNONOFRW.FRW.TTDeveloper


Public Class DAL_Letterofcreditentry
   Dim strConn As String
   Dim objErr As New ErrorHandler
   Dim ObjWELNONO As New clsWELNONO
   Dim objtll As New StrManip
   Dim objseq As New DAComCon_SeqCreator
   Dim objtxn As New DAComCon
   Dim objxml As New clsXMLMessage
   Dim objWELNONOGEN As New clsWELNONOGEN
   Dim objuna As New TTUnAuthorized
   Dim objbr As New ClsBRValidation
   Dim DSObj, objds As DataSet
   Dim dsgrid As New DataSet
   Dim p_Result As Integer
   Dim colResult() As Collection
   Dim colParam, colparamname As Collection
   Dim colnEntVar() As Collection
   Dim lngRows, lngCols, lngloop As Long


   Dim _ScrXmlSchema As String

   Public Property ScrXmlSchema() As String
       Get
           Return _ScrXmlSchema
       End Get
       Set(ByVal Value As String)
           _ScrXmlSchema = Value
       End Set
   End Property
   Dim intResult As Integer

   Dim P_blnLog As Boolean
   Dim StrRet(2), StrLclRet(2) As String
   Dim ds, dsup As New DataSet
   Dim result As Integer
   Dim uniqueid As String
   Dim strerrmsg As String
   Dim strscreen As String
   Dim strCrtdBy As String
   Dim strCrtdDt As String
   Dim strTblName As String
   Dim strxmlstring, Strgrid, strpatchid, strpatchname As String
   Dim strbasedon, strpatchtype, strsubid, StrConv As String
   Dim strguardid As String
   Dim strMenuID As String
   Dim strDatetime As String
   Dim strMnuID As String
   Dim strLang As String
   Dim StrChkApp(2) As String
   Dim strmode As String

   Dim dss As DataSet
   Dim dsby As DataSet
   Dim dsom As New DataSet
   Dim objdss As DataSet

   Public Function FuncSelAuthrecords(ByVal uniqueid As String, ByVal colparam As Collection) As DataSet
       Try
           DSObj = New DataSet
           DSObj = objtxn.FuncSPRtnDS(uniqueid, "DEP_sselAuthRecords", colparam)
           DSObj.DataSetName = "DETAIL"
           DSObj.Tables(0).TableName = "DEP_tDepJointHldrDetl"
           Return DSObj
       Catch ex As Exception
           Throw
       End Try
   End Function
   Public Function Fn_sSelBrName(ByVal struniqueid As String, ByVal strBrID As String) As String()
       Try
           DSObj = New DataSet
           colParam = New Collection()
           colParam.Add(strBrID)
           DSObj = objtxn.FuncSPRtnDS(struniqueid, "sSelBrName", colParam)
           If DSObj.Tables.Count = 0 Then
           Else
               If DSObj.Tables(0).Rows.Count <> 0 Then
                   StrRet(0) = "-1"
                   StrRet(1) = objtll.FnDSToXML(DSObj)
                   Return StrRet
               Else
                   StrRet(0) = "0"
                   Return StrRet
               End If
           End If
       Catch ex As Exception
           Throw
       End Try
   End Function
End Class
