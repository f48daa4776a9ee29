' Bulk-loads rows from an Excel worksheet into the Lon_tSQFA table. FnInsertData reads user, menu
' and time entries from the request XML to form a key for a transaction connection. It then opens
' the workbook through OLE DB with a Jet or ACE provider chosen by flag, selects the sheet's rows
' with file name, cycle id, value date and a zero status added, and streams them through
' SqlBulkCopy. The answer comes back in the StrLclRet field: "-1" in slot 0 after a completed
' copy, otherwise "0", including when no file path is given.
Imports System.Data.SqlClient

Imports TTDataAccess.FRW.TTDataAccess.DataAccess
Imports TTDataAccess.FRW.TTDataAccess.DACustomAttributes
Imports TTDataAccess.FRW.TTDataAccess.DAAttributeException
Imports TTDataAccess.FRW.TTDataAccess.DAComCon

Imports System.Data.SqlTypes
Imports WELNONO.BRValidation
Imports WELNONO.WELNONOGEN.clsWELNONOGEN
Imports System.data.OleDb
Imports System.Data.Common

Public Class DAL_LON_SQFA
    Inherits MarshalByRefObject


    Dim P_CnStr As String
    Dim P_strType As String
    Dim p_Result As Integer
    Dim dataread As SqlDataReader
    Dim intResult As Integer
    Dim StrRet() As String = New String(2) {}
    Dim StrLclRet() As String = New String(2) {}
    Dim intRet As Integer
    Dim DSObj As DataSet
    Dim colParam, colparamName As Collection
    Dim cnSQL As New SqlConnection
    Private Coln() As Collection
    Dim DS As New DataSet

    Private _ScrXmlSchema As String
    Private _ScrXmlCaption As String
    ''' <summary>
    ''' Starts as an empty ERRMSG element and is handed to both XML message calls in FnInsertData.
    ''' </summary>
    Dim strerrmsg As String = "<ERRMSG></ERRMSG>"

    Dim objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config
    Dim objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage

    Dim objTheDll As New WELNONOFRW.FRW.TTDeveloper.StrManip

    Dim objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess

    Dim objDATxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Dim objbr As New WELNONO.BRValidation.ClsBRValidation
    Dim objBnkSysGen As New WELNONO.WELNONOGEN.clsWELNONOGEN
    ''' <summary>
    ''' A DAComCon instance separate from objDATxn. The bulk copy takes its connection string from
    ''' this one.
    ''' </summary>
    Dim ObjDb1 As New TTDataAccess.FRW.TTDataAccess.DAComCon()
    Dim strConn As String
    Dim datast As DataSet
    Dim objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    ''' <summary>
    ''' Returns Nothing. FnInsertData reads configuration on its own and does not depend on this
    ''' having run.
    ''' </summary>
    Public Function FnInitComp()
        Try
            P_CnStr = objBConfg.GetCnStr
            P_strType = objBConfg.GetDBType
            objdb = New TTDataAccess.FRW.TTDataAccess.DataAccess
            objdb.propDBType = CType(P_strType, TTDataAccess.FRW.TTDataAccess.DataAccess.UdtDataAccessType)
        Catch ex As Exception
            Throw
        Finally
        End Try
    End Function
    Public Function FnInsertData(ByVal strXml As String, ByVal filepath As String, ByVal flag As String, ByVal CycleId As String, ByVal valuedt As String, ByVal filename As String) As String()
        ' Created before the Try so the Finally always has a connection to close, even when
        ' filepath is empty or a step fails before the workbook connection is opened.
        Dim cn As New System.Data.OleDb.OleDbConnection
        Try
            If Not filepath = "" Then
                ' The Coln array passed here is the one FnRtnEntColValue reads just below for the
                ' evUsrId, evMnuId and evDateTime entries.
                objXMLMsg.FuncGetXMLString(strXml, Coln, DS, strerrmsg, "")
                strXml = objXMLMsg.FuncSetXMLString(Coln, DS, strerrmsg)
                Dim usrId, Menuid, strdate As String
                With objBnkSysGen
                    usrId = .FnRtnEntColValue(Coln, "evUsrId")
                    Menuid = .FnRtnEntColValue(Coln, "evMnuId")
                    strdate = .FnRtnEntColValue(Coln, "evDateTime")
                End With
                ' The three values are joined with no separator, so user "U1", menu "M7" and time
                ' "T9" give the key "U1M7T9".
                Dim transid As String = usrId & Menuid & strdate
                strConn = objBConfg.GetCnStr
                ' Passes that key and the configured connection string to FuncCreateConnection.
                ' The bulk copy below does not use this connection.
                objDATxn.FuncCreateConnection(transid, strConn)
                Dim cnBuilder As New System.Data.OleDb.OleDbConnectionStringBuilder()
                ' flag "1" picks Jet with Excel 8.0 properties. Any other value, including empty
                ' or Nothing, picks ACE with Excel 12.0 and HDR=Yes, so the first sheet row
                ' supplies the column names.
                If flag = "1" Then
                    cnBuilder.Provider = "Microsoft.Jet.OLEDB.4.0"
                    cnBuilder.DataSource = filepath
                    cnBuilder("Extended Properties") = "Excel 8.0;IMEX=2"
                Else
                    cnBuilder.Provider = "Microsoft.ACE.OLEDB.12.0"
                    cnBuilder.DataSource = filepath
                    cnBuilder("Extended Properties") = "Excel 12.0;HDR=Yes;IMEX=2"

                End If
                cn = New System.Data.OleDb.OleDbConnection(cnBuilder.ConnectionString)
                cn.Open()
                ' Quotes are doubled so each value stays one SQL literal, for example a'b.xls
                ' becomes 'a''b.xls'. The sheet must be named Sheet1 and have Amount and Branch
                ' columns, rows where both are empty are skipped, and every row gets Status '0'.
                Dim Sqlstr As String = "SELECT *,'" & Replace(filename, "'", "''") & "' As FileName ,'" & Replace(CycleId, "'", "''") & "' as CycleId,'" & Replace(valuedt, "'", "''") & "' as ValueDt ,'0' as Status   FROM [Sheet1$]  where [Amount] Is Not Null OR   [Branch] Is Not Null "
                Dim cmd As New OleDbCommand(Sqlstr, cn)

                Using dr As Common.DbDataReader = cmd.ExecuteReader()
                    Dim Connectionstring As String = ObjDb1.FuncGetConnString()
                    Using bulkCopy As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(Connectionstring)
                        ' Once mappings exist, only mapped columns are copied, so any other sheet
                        ' columns picked up by * are left out.
                        bulkCopy.ColumnMappings.Add("Branch", "Branch")
                        bulkCopy.ColumnMappings.Add("Amount", "Amt")

                        bulkCopy.ColumnMappings.Add("FileName", "FileName")
                        ' The CycleId value goes into the table's Purpose column.
                        bulkCopy.ColumnMappings.Add("CycleId", "Purpose")
                        bulkCopy.ColumnMappings.Add("Status", "Status")
                        bulkCopy.ColumnMappings.Add("ValueDt", "ValueDt")
                        bulkCopy.DestinationTableName = "Lon_tSQFA"
                        p_Result = 0
                        Try
                            ' p_Result becomes -1 only after WriteToServer returns. If it
                            ' throws, the message is shown and not rethrown, so p_Result stays
                            ' 0 and the call answers "0".
                            bulkCopy.WriteToServer(dr)
                            dr.Close()
                            p_Result = -1
                        Catch ex As Exception
                            MsgBox(ex.ToString())
                        End Try
                    End Using
                End Using
                cn.Close()

                ' p_Result is only ever set to 0 or -1 above, so "-1" here means WriteToServer
                ' returned. Slots 1 and 2 are never written in this method.
                If (p_Result >= 1 Or p_Result = -1) Then
                    StrLclRet(0) = "-1"
                Else
                    StrLclRet(0) = "0"
                    intResult = 0
                End If
            Else
                ' With no file path, nothing is read or copied, and slot 0 reports "0".
                StrLclRet(0) = "0"
            End If
            ' Returns the StrLclRet field itself, so a later call on the same instance overwrites
            ' the array an earlier caller still holds.
            Return StrLclRet
        Catch ex As Exception
            Throw
        Finally
            ' Runs on every exit. Closing an OLE DB connection that is already closed, or was
            ' never opened, is harmless.
            cn.Close()
        End Try

    End Function

    ''' <summary>
    ''' Plain stored values, returned exactly as set.
    ''' </summary>
    Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal value As String)
            _ScrXmlSchema = value
        End Set
    End Property
    Property ScrXmlCaption() As String

        Get
            Return _ScrXmlCaption
        End Get
        Set(ByVal Value As String)
            _ScrXmlCaption = Value
        End Set
    End Property

End Class
