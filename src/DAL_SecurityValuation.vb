' Loads the history rows for one key and hands them back as XML in a string array. FnGetHist first
' calls FnInitComp, which reads the connection string and database type from configuration. It
' then opens its own connection, runs the history procedure and names the dataset and table so the
' XML carries those names. When nothing comes back, it records code 1002 in a message table held
' in the class-level ds, which lasts as long as the instance. The returned array is the StrLclRet
' field itself, so a later call on the same instance rewrites what an earlier caller holds.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports WELNONOFRW
Imports WELNONO.WELNONOCommon


Public Class DAL_SecurityValuation  

    Dim P_CnStr As String
    Dim P_strType As String
    Dim p_Result As Integer
    Dim intResult As Integer
    Dim StrRet(2) As String
    Dim StrLclRet(2) As String
    Dim DSObj As DataSet
    Dim colParam As Collection
    Dim Coln() As Collection
    Dim ds As New DataSet
    Dim dtreader As SqlDataReader
    Dim cnsql As New SqlConnection
    Dim cnole As New OleDbConnection

    Dim strerrmsg As String
    Private _ScrXmlSchema As String
    Dim colnEntVar() As Collection

    Dim strConn As String
    Dim objDATxn As New TTDataAccess.FRW.TTDataAccess.DAComCon

    Dim objBConfg As New FRW.CBS_Config.CBS_Config
    Dim objXMLMsg As New FRW.TTXMLMessage.clsXMLMessage
    Dim objTheDll As New FRW.TTDeveloper.StrManip
    Dim objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Dim objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Dim objtll As New FRW.TTDeveloper.StrManip
    Dim objclas As New FRW.TTDeveloper.StrManip

    ''' <summary>
    ''' CInt on the configured type throws for non-numeric text, and a fresh DataAccess replaces the
    ''' one made with the instance.
    ''' </summary>
    Public Function FnInitComp()
        Try
            P_CnStr = objBConfg.GetCnStr
            P_strType = objBConfg.GetDBType
            objdb = New TTDataAccess.FRW.TTDataAccess.DataAccess
            objdb.propDBType = CInt(P_strType)
        Catch
            Throw
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Loads valuation history for strpkid on its own connection. Element 0 is "-1" and element 1
    ''' holds the XML when rows are found. Otherwise element 0 is "0" and element 1 is empty.
    ''' </summary>
    Public Function FnGetHist(ByVal strpkid As String) As String()

        intResult = -1
        DSObj = New DataSet
        Dim cnHist As New SqlConnection

        Try

            FnInitComp()
            colParam = New Collection

            colParam.Add(strpkid)
            ' If the connection does not open, DSObj stays the empty DataSet created above,
            ' Tables.Count is 0 and the no-rows branch runs.
            If objdb.FuncOpenConnection(P_CnStr, cnHist) Then

                DSObj = objdb.FuncSPRtnDS(cnHist, "LON_sSecDetl_H_GetHst", colParam)
                DSObj.DataSetName = "DETAIL"
                DSObj.Tables(0).TableName = "LON_tSecDetl"
            End If

            p_Result = 0

            ' p_Result becomes -1 only when there is at least one row; for example, 3 rows give -1
            ' and the XML branch, while no table or 0 rows leave it at 0.
            If DSObj.Tables.Count > 0 Then
                If (DSObj.Tables(0).Rows.Count > 0) Then
                    p_Result = -1
                End If
            End If

            If Not (p_Result = -1) Then

                intResult = 0
                ' The table is built once per instance with one row and the column, and later
                ' calls overwrite row 0.
                If ds.Tables("MsgTable") Is Nothing Then
                    ds.Tables.Add("MsgTable").Rows.Add()
                    ds.Tables("MsgTable").Columns.Add("BR_Exceptions", Type.GetType("System.String"))
                End If
                ds.Tables("MsgTable").Rows(0)("BR_Exceptions") = "1002"
                StrLclRet(0) = "0"
                StrLclRet(1) = ""

            Else
                StrLclRet(0) = "-1"
                StrLclRet(1) = objTheDll.FnDSToXML(DSObj)
            End If
            Return StrLclRet

        Catch
            Throw

        Finally
            ' Cleared in Finally so the field does not keep the dataset, and the connection is
            ' closed, even when the call throws.
            DSObj = Nothing
            cnHist.Close()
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
