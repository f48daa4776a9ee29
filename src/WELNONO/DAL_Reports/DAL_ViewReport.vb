' Fetches every report detail row through the DAComCon helper and returns them as XML.
' FnGetAllData runs one procedure keyed by the caller's unique id. It answers "-1" with the XML
' when the first table has rows and "0" with an empty string otherwise, using the shared StrLclRet
' array.
Imports WELNONO.DAL_LOANS
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports WELNONOFRW


Namespace Global.WELNONO.DAL_Reports
''' <summary>
''' This is Business Logic class for calling functions of Data Access Layer
''' </summary>
Public Class DAL_ViewReport
    Inherits MarshalByRefObject


#Region "Variable declarations"
    'Private variables

    Private P_CnStr As String
    Private P_strType As String


    Dim StrRet(2) As String
    Dim StrLclRet(2) As String
    Dim DSObj As New DataSet
    Dim colParam, colParamName As Collection

    Dim strerrmsg As String = "<ERRMSG></ERRMSG>"

    Dim p_Result As Integer
    Dim intResult As Integer
    Dim objBConfg As New FRW.CBS_Config.CBS_Config
    Dim objXMLMsg As New FRW.TTXMLMessage.clsXMLMessage

    Dim objTheDll As New FRW.TTDeveloper.StrManip

    Dim objDB As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Dim objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon

#End Region


#Region "Get All The Reports"
    ''' <summary>
    ''' Function to Get All Report Details and Return them as XML
    ''' </summary>
    Public Function FnGetAllData(ByVal strUniqueId As String) As String()
        Try
            DSObj = objTxn.FuncSPRtnDS(strUniqueId, "RptW_sReportAllDetails")
            ' Example: a first table of 5 rows gives -1 and the XML, while no table or 0 rows give
            ' 0.
            If DSObj.Tables.Count > 0 Then
                If (DSObj.Tables(0).Rows.Count > 0) Then
                    p_Result = -1
                Else
                    p_Result = 0
                End If
            Else
                p_Result = 0
            End If
            If Not (p_Result = -1) Then
                StrLclRet(0) = "0"
                StrLclRet(1) = ""
            Else
                StrLclRet(0) = "-1"
                StrLclRet(1) = objTheDll.FnDSToXML(DSObj)
            End If
            Return StrLclRet
        Catch
            ' On failure, the connection tied to strUniqueId is closed before the error is
            ' rethrown; the success path does not close it here.
            objTxn.FuncCloseConnection(strUniqueId)
            Throw
        Finally
            ' Clearing the field lets the dataset go once the XML has been built.
            DSObj = Nothing
        End Try
    End Function
#End Region

End Class
End Namespace
