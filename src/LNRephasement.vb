' Holds helper objects and a one-row DataSet (table LON_tAcctSchDetl) for schedule-detail data,
' plus a lookup of a revision id from the sequence generator. FnInitDataset builds the dataset and
' its columns, and FnAssignDataSet writes its string arguments into the single row. FnInitDataset
' must run before FnAssignDataSet, because the field initializer creates dsflds with no tables and
' the table lookup would then fail. Each method rethrows any exception unchanged to its caller.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONOFRW.FRW.TTDeveloper
Imports WELNONOFRW.FRW.CBS_Config
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.TTSeqCreator
Public Class LnRephasement
    Private P_CnStr, P_strType As String, p_Result, intResult As Integer
    Private StrRet(2), StrLclRet(2) As String
    Private DSObj As DataSet
    Private colParam, colparamname As Microsoft.VisualBasic.Collection
    Private Coln() As Collection
    Private ds As New DataSet
    Private dtreader As SqlDataReader
    Private cnsql As New SqlConnection
    Private cnole As New OleDbConnection
    ''' <summary>
    ''' Starts as an empty ERRMSG element.
    ''' </summary>
    Private strerrmsg As String = "<ERRMSG></ERRMSG>"
    Private _ScrXmlSchema As String
    Private colnEntVar As Microsoft.VisualBasic.Collection()

    ''InfraDevelopment Instances


    Dim objBConfg As CBS_Config = New CBS_Config
    Dim objXMLMsg As New clsXMLMessage
    Dim objTheDll As New StrManip
    Dim objdb As New DataAccess
    Dim objTxn As New DAComCon
    Dim objtll As New StrManip
    Dim objclas As New StrManip
    Dim objSeqGen As New DAComCon_SeqCreator
    ''' <summary>
    ''' Starts with no tables, so only FnInitDataset gives it the LON_tAcctSchDetl table that the
    ''' other methods read.
    ''' </summary>
    Dim dsflds As New DataSet
    Private Function FnInitDataset()
        Try
            ' Replaces any earlier dataset, so values written by a previous FnAssignDataSet call
            ' are discarded.
            dsflds = New DataSet
            dsflds.DataSetName = "DETAIL"
            dsflds.Tables.Add("LON_tAcctSchDetl")
            ' The row is added before any columns exist, and each column added below then appears
            ' in that row as DBNull.
            Dim drDetl As DataRow = dsflds.Tables("LON_tAcctSchDetl").NewRow
            dsflds.Tables("LON_tAcctSchDetl").Rows.Add(drDetl)
            With dsflds.Tables("LON_tAcctSchDetl").Columns
                .Add("BrID", Type.GetType("System.String"))
                .Add("PrdID", Type.GetType("System.String"))
                .Add("AcctID", Type.GetType("System.String"))
                .Add("RevID", Type.GetType("System.String"))
                .Add("RevDate", Type.GetType("System.String"))
                .Add("EffDate", Type.GetType("System.String"))
                ' The numeric columns are Double, so the string arguments FnAssignDataSet stores
                ' here are converted by the DataRow when assigned.
                .Add("RevLnAmt", Type.GetType("System.Double"))
                .Add("RevDays", Type.GetType("System.Double"))
                .Add("RevMonths", Type.GetType("System.Double"))
                .Add("RevYears", Type.GetType("System.Double"))
                .Add("PrinDue", Type.GetType("System.Double"))
                .Add("IntDue", Type.GetType("System.Double"))
                .Add("EMIAmt", Type.GetType("System.Double"))
                .Add("Purpose", Type.GetType("System.String"))

            End With
        Catch
            Throw
        End Try
    End Function
    Private Function FnAssignDataSet(ByVal BranchID As String, _
                               ByVal ProductID As String, _
                               ByVal AccountID As String, _
                               ByVal RevID As String, _
                               ByVal LnAmt As String, _
                               ByVal Tennuredays As String, _
                               ByVal TennureMon As String, _
                               ByVal TennureYear As String, _
                               ByVal RevDt As String, _
                               ByVal EffectDt As String, _
                               ByVal Principle As String, _
                               ByVal Interest As String, _
                               ByVal EMIAmount As String)
        Try

            Dim drDetl As DataRow
            ' Recreates the row only if the table is empty, because all writes below go to row 0
            ' and never add a second row.
            If dsflds.Tables("LON_tAcctSchDetl").Rows.Count <= 0 Then
                drDetl = dsflds.Tables("LON_tAcctSchDetl").NewRow
                dsflds.Tables("LON_tAcctSchDetl").Rows.Add(drDetl)
            End If
            With dsflds.Tables("LON_tAcctSchDetl").Rows(0)
                .Item("BrID") = BranchID
                .Item("PrdID") = ProductID
                .Item("AcctID") = AccountID
                .Item("RevID") = RevID
                .Item("RevDate") = RevDt
                .Item("EffDate") = EffectDt
                ' The DataRow converts a string such as "150000" to 150000.0. Text that is not
                ' numeric raises an exception, which the Catch rethrows.
                .Item("RevLnAmt") = LnAmt
                .Item("RevDays") = Tennuredays
                .Item("RevMonths") = TennureMon
                .Item("RevYears") = TennureYear
                .Item("PrinDue") = Principle
                .Item("IntDue") = Interest
                .Item("EMIAmt") = EMIAmount
                ' Purpose is always set to "Opening", whatever the caller passes.
                .Item("Purpose") = "Opening"
            End With

        Catch ex As Exception
            Throw
        End Try
    End Function
    Private Function FnSetRevID(ByVal strunqid As String, ByVal strPurpose As String) As String
       
        Try
            Dim dsSeq, dsSetSeq As DataSet
            Dim strVal As String

            With objSeqGen
                ' GetNextValue returns XML, and fnXMLToDS turns it into a DataSet whose first
                ' table holds a "Value" column.
                dsSeq = objTheDll.fnXMLToDS(.GetNextValue(strunqid, strPurpose, ""), "")
                ' When the result has no table or no rows, nothing is assigned, so the function
                ' returns Nothing.
                If dsSeq.Tables.Count > 0 Then
                    If dsSeq.Tables(0).Rows.Count > 0 Then
                        strVal = dsSeq.Tables(0).Rows(0).Item("Value")

                        ' The value just read is passed back through SetNextValue, and the "Value"
                        ' from that reply, not the first lookup, becomes the result.
                        dsSetSeq = objTheDll.fnXMLToDS(.SetNextValue(strunqid, strVal, strPurpose, "", ""), "")

                        FnSetRevID = dsSetSeq.Tables(0).Rows(0).Item("Value")
                        Exit Try
                    End If
                End If
            End With
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class
