' Reads document type history through stored procedures called with a unique id. FuncFetchHlvl
' runs LON_sDocType_HLvl and returns the doccode of the first row. FnGetHist runs
' LON_sDocType_H_SEL for one key and returns a status array: "-1" with the rows as XML in slot 1,
' or "1" when nothing came back. Both methods rethrow any error unchanged. FnGetHist writes the
' fields p_Result, DSObj and StrLclRet, so calls on one instance must not overlap.
#Region "Imports"
Option Strict On

Imports System.Data.SqlClient
Imports System.Data
Imports System.XML
Imports WELNONOFRW.FRW.CBS_Config
Imports WELNONOFRW.FRW.TTXMLMessage
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONO.BRValidation

#End Region

Public Class DAL_DocType

#Region " Variables declaration "
    Private P_CnStr As String
    Private P_strType As String
    Private p_Result As Integer
    Private dataread As SqlDataReader
    Private intResult As Integer
    Private StrRet(2) As String
    Private StrLclRet(2) As String
    Private intRet As Integer
    Private DSObj As DataSet
    Private colParam As Collection
    Private colparamName As Collection
    Private cnSQL As SqlConnection = New SqlConnection
    Private Coln() As Collection
    Private DS As DataSet = New DataSet
    Private _ScrXmlSchema As String
    Private strerrmsg As String
    ' Required for CBS Configuration

    Private objBConfg As WELNONOFRW.FRW.CBS_Config.CBS_Config = _
        New WELNONOFRW.FRW.CBS_Config.CBS_Config

    ' Required for XML Schema /XML Message passing
    Private objXMLMsg As WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage = _
        New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private objTheDll As WELNONOFRW.FRW.TTDeveloper.StrManip = _
        New WELNONOFRW.FRW.TTDeveloper.StrManip
    ' Dataaccess for back ground array work
    Private objTxn As DAComCon = New DAComCon
    Private objclas As WELNONOFRW.FRW.TTDeveloper.StrManip = _
         New WELNONOFRW.FRW.TTDeveloper.StrManip
    ' Object of the BR Class
    Private objbr As ClsBRValidation = New ClsBRValidation

#End Region

#Region " Public variables declaration "
    Public Property ScrXmlSchema() As String
        Get
            Return (_ScrXmlSchema)
        End Get
        Set(ByVal value As String)
            _ScrXmlSchema = value
        End Set
    End Property
#End Region

#Region "Function to Fetch history detail"


    Public Function FuncFetchHlvl(ByVal strunqid As String) As String
        Try
            Dim DownLoad As DataSet = objTxn.FuncSPRtnDS(strunqid, "LON_sDocType_HLvl")
            ' An empty result throws on Rows(0), and a DBNull doccode makes CStr throw; in both
            ' cases the exception reaches the caller.
            FuncFetchHlvl = CStr(DownLoad.Tables(0).Rows(0).Item("doccode"))
        Catch ex As Exception
            Throw
        End Try

    End Function

#End Region

#Region "Function to fetch history"

    Public Function FnGetHist(ByVal strunqid As String, ByVal strPKID As String) As String()
        'MAINTENANCE -- THERE IS NO USE OF CONTROLID
        intResult = -1
        ' p_Result is a field, so it is reset here; otherwise a -1 left by an earlier call would
        ' report rows for an empty result.
        p_Result = 0
        DSObj = New DataSet
        Try

            With objTxn
                colParam = New Collection
                colParam.Add(strPKID)
                DSObj = .FuncSPRtnDS(strunqid, "LON_sDocType_H_SEL", colParam)
                DSObj.DataSetName = "DETAIL"
                ' If the result has no tables, this line throws before the count check below, and
                ' the catch rethrows it.
                DSObj.Tables(0).TableName = "LON_tDocumentType"
            End With
            If DSObj.Tables.Count > 0 Then
                If DSObj.Tables(0).Rows.Count > 0 Then
                    p_Result = -1
                Else
                    StrLclRet(0) = "1"
                End If
            Else
                '-- Fill the Return String
                StrLclRet(0) = "1"
            End If
            ' For example, a key with two history rows gives slot 0 "-1" and slot 1 the XML of
            ' DETAIL/LON_tDocumentType. No rows gives slot 0 "1", while slot 1 keeps whatever an
            ' earlier call left there.
            If p_Result <> -1 Then
                ' Calling SP returning no rows
                StrLclRet(0) = "1"
            Else
                ' Filling String with resultset
                StrLclRet(0) = "-1"
                StrLclRet(1) = objTheDll.FnDSToXML(DSObj)
            End If

            ' The field array itself is returned, so every caller shares one array that the next
            ' call overwrites.
            Return StrLclRet
        Catch ex As Exception
            Throw
            '-- Clean Up
        Finally
            ' This runs after the return value is taken; the XML is already a string in StrLclRet,
            ' so clearing DSObj does not affect it.
            DSObj = Nothing
        End Try
    End Function

#End Region

#Region "Unauthorized Part"


#End Region

End Class
