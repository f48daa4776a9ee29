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

Public Class DAL_InsMst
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

   Dim objBConfg As New CBS_Config
   Dim objXMLMsg As New clsXMLMessage
   Dim objTheDll As New StrManip
   Dim objTxn As New DAComCon
   Dim objclas As New StrManip
   Dim objbr As New ClsBRValidation

   Public Function FuncFetchHlvl(ByVal strunqid As String) As String
       Try
           Dim dssetdt As DataSet = objTxn.FuncSPRtnDS(strunqid, "LON_sDocType_HLvl")

           Return dssetdt.Tables(0).Rows(0)("doccode")
       Catch ex As Exception
           Throw
       End Try
   End Function
   Public Function FnGetHist(ByVal strunqid As String, ByVal strPKID As String) As String()
       intResult = -1
       p_Result = 0
       DSObj = New DataSet

       Try
           With objTxn
               colParam = New Collection
               colParam.Add(strPKID)
               DSObj = .FuncSPRtnDS(strunqid, "LON_sInspecMst_H_SEL", colParam)

               DSObj.DataSetName = "DETAIL"
               DSObj.Tables(0).TableName = "LON_tInsHead"

           End With

           If DSObj.Tables.Count > 0 Then
               If DSObj.Tables(0).Rows.Count > 0 Then
                   p_Result = -1
               Else
                   StrLclRet(0) = "1"
               End If
           Else
               StrLclRet(0) = "1"
           End If

           If p_Result <> -1 Then
               StrLclRet(0) = "1"
           Else
               StrLclRet(0) = "-1"
               StrLclRet(1) = objTheDll.FnDSToXML(DSObj)
           End If
           Return StrLclRet
       Catch ex As Exception
           Throw
       Finally
           DSObj = Nothing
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
