' Runs stored procedures through the DAComCon helper, passing the caller's unique id string with
' each call. FuncFetchHlvl returns one column from the first row of one procedure. FnGetHist
' returns history rows as XML in a shared three-slot string array, with "-1" and the XML when rows
' exist and "1" otherwise.
Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Guid
Imports WELNONOFRW
Imports WELNONO.WELNONOCommon

Public Class DAL_SplRateEnt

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
    Dim strerrmsg As String

    Dim objBConfg As New FRW.CBS_Config.CBS_Config
    Dim objXMLMsg As New FRW.TTXMLMessage.clsXMLMessage
    Dim objTheDll As New FRW.TTDeveloper.StrManip
    Dim objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Dim objbr As New BRValidation.ClsBRValidation

    Function FuncFetchHlvl(ByVal strunqid As String) As String
        Try
            ' With no rows, Rows(0) throws, and a DBNull splrateid fails the implicit conversion
            ' to String; both reach the caller through Throw.
            Dim dshlvl As DataSet = objTxn.FuncSPRtnDS(strunqid, "LON_sSplRateMst_HLvl")
            FuncFetchHlvl = dshlvl.Tables(0).Rows(0).Item("splrateid")
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Function FnGetHist(ByVal strunqid As String, ByVal pkid As String) As String()
        intResult = -1
        DSObj = New DataSet
        Try
            colParam = New Collection
            colparamName = New Collection
            colParam.Add(pkid)
            colparamName.Add("@p_PkID")
            DSObj = objTxn.FuncSPRtnDS(strunqid, "LON_sRateMst_H_SEL", colParam)
            DSObj.DataSetName = "DETAIL"
            DSObj.Tables(0).TableName = "SAM_tSplRateMst"
            ' Example: 2 rows set p_Result to -1 and take the XML path, while 0 rows set it to 0.
            If DSObj.Tables.Count > 0 Then
                If (DSObj.Tables(0).Rows.Count > 0) Then
                    p_Result = -1
                Else
                    p_Result = 0
                End If
            Else
                p_Result = 0
            End If
            If p_Result <> -1 Then
                ' Element 1 is not written here, so it keeps whatever an earlier call on this
                ' instance stored.
                StrLclRet(0) = "1"
            Else
                StrLclRet(0) = "-1"
                StrLclRet(1) = objTheDll.FnDSToXML(DSObj)
            End If
            Return StrLclRet
        Catch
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
