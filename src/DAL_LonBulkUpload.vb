' Loads loan bulk-upload rows from the worksheet named Sheet1 in an Excel file into the
' Lon_tBulkUpld table. FnInsertPDCData first parses the request XML for user, menu and timestamp
' values and builds a transaction connection from them. It then opens the workbook over OLE DB,
' filters the rows and tags each one with the file name, cycle and value date. The rows are
' streamed to SQL Server with SqlBulkCopy, and the outcome is reported in slot 0 of a string array
' held in a class field, which every call on the instance reuses.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports WELNONO.WELNONOGEN
Public Class DAL_LonBulkUpload
    Inherits MarshalByRefObject
#Region "Declarations"
    Private P_CnStr As String                         ' Variable for holding Connection String
    Private P_strType As String
    Private p_Result As Integer
    Private dataread As SqlDataReader                ' Database object
    Private intResult As Integer
    Dim StrRet(2) As String
    Dim StrLclRet(2) As String
    Dim intRet As Integer
    Private DSObj As DataSet
    Private colParam As Collection
    Private colparamName As Collection
    Private cnSQL As New SqlConnection
    Private Coln() As Collection
    Dim DS As New DataSet
    Private _ScrXmlSchema As String
    Private _ScrXmlCaption As String
#End Region

    Private objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config                                 ' Configuration Class object
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage                                                      ' XML Message class object
    Private objTheDll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess                                    ' DataAccess class object    
    Private objDATxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objbr As New WELNONO.BRValidation.ClsBRValidation
    Private objBnkSysGen As New WELNONO.WELNONOGEN.clsWELNONOGEN
    Dim strerrmsg As String = "<ERRMSG></ERRMSG>"
    Private ObjDb1 As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Dim strConn As String
    Dim datast As DataSet
    Dim objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    ''' <summary>
    ''' Caches the configured connection string and database type, and rebuilds objdb with that
    ''' type. FnInsertPDCData reads neither field and fetches its connection strings itself.
    ''' </summary>
    Public Function FnInitComp()
        Try
            P_CnStr = objBConfg.GetCnStr
            P_strType = objBConfg.GetDBType
            objdb = New TTDataAccess.FRW.TTDataAccess.DataAccess
            objdb.propDBType = P_strType
        Catch ex As Exception
            Throw
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Returns StrLclRet. Slot 0 is "-1" after WriteToServer completes, and "0" when filepath is
    ''' empty or the copy throws. Slots 1 and 2 are not assigned here, so they keep whatever an
    ''' earlier use of this instance left in them.
    ''' </summary>
    Public Function FnInsertPDCData(ByVal strXml As String, ByVal filepath As String, ByVal flag As String, ByVal CycleId As String, ByVal valuedt As String, ByVal filename As String) As String()
        Dim Strquery As String


        Dim CnOleDB As New OleDbConnection
        Try
            If filepath <> "" Then

                ' Parsing fills Coln, which the lookups below search for the event entries. The
                ' XML is then regenerated from Coln and DS.
                objXMLMsg.FuncGetXMLString(strXml, Coln, DS, strerrmsg, "")  'Convert XML to Ds
                strXml = objXMLMsg.FuncSetXMLString(Coln, DS, strerrmsg)     'Convert ds To XML
                Dim evusrid As String
                Dim evmnuid As String
                Dim evdatetime As String
                With objBnkSysGen
                    evusrid = .FnRtnEntColValue(Coln, "evUsrId")
                    evmnuid = .FnRtnEntColValue(Coln, "evMnuId")
                    evdatetime = .FnRtnEntColValue(Coln, "evDateTime")
                End With
                Dim Context As String
                ' The three values are joined without separators into the connection context key.
                ' For example, U1, M2 and T3 give U1M2T3.
                Context = evusrid & evmnuid & evdatetime
                strConn = objBConfg.GetCnStr
                objDATxn.FuncCreateConnection(Context, strConn)
                ' Flag "1" opens the workbook with the Jet provider and Excel 8.0 properties. Any
                ' other value, including empty, uses the ACE provider with Excel 12.0 and HDR=Yes,
                ' so the first sheet row supplies the column names.
                If flag = "1" Then
                    CnOleDB = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & filepath & ";Extended Properties=""Excel 8.0;IMEX=2""")
                Else
                    CnOleDB = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & filepath & ";Extended Properties=""Excel 12.0;HDR=Yes;IMEX=2""")
                End If

                CnOleDB.Open()

                ' Single quotes in filename, CycleId and valuedt are doubled so each value sits
                ' inside a SQL string literal, added as a constant column on every row. A row is
                ' skipped only when Amount, Consumercode, Branch and CustomerName are all null, so
                ' a row with just Branch filled is still loaded.
                Strquery = "SELECT *,'" & Replace(filename, "'", "''") & "' As FileName ,'" & Replace(CycleId, "'", "''") & "' as CycleId," & "'" & Replace(valuedt, "'", "''") & "' as ValueDt   FROM [Sheet1$]  where [Amount] Is Not Null OR  [Consumercode] Is Not Null OR [Branch] Is Not Null OR [CustomerName] Is Not Null "

                Dim Cmd As New OleDbCommand(Strquery, CnOleDB)
                Using sdReader As OleDbDataReader = Cmd.ExecuteReader
                    Dim Connectionstring As String = ObjDb1.FuncGetConnString
                    ' SqlBulkCopy opens its own connection from this string. Once mappings exist,
                    ' only mapped columns are copied; a mapped source name missing from the sheet
                    ' makes WriteToServer throw. CycleId lands in Purpose.
                    Using bulkinsert As New SqlBulkCopy(Connectionstring)
                        bulkinsert.ColumnMappings.Add("Consumercode", "Consumercode")
                        bulkinsert.ColumnMappings.Add("Branch", "Branch")
                        bulkinsert.ColumnMappings.Add("CustomerName", "Name")
                        bulkinsert.ColumnMappings.Add("Amount", "Amt")
                        bulkinsert.ColumnMappings.Add("FileName", "FileName")
                        bulkinsert.ColumnMappings.Add("CycleId", "Purpose")
                        bulkinsert.ColumnMappings.Add("ValueDt", "ValueDt")
                        bulkinsert.DestinationTableName = "Lon_tBulkUpld"

                        p_Result = 0
                        Try

                            ' Rows stream from the OLE DB reader straight to the server without
                            ' being buffered in memory. p_Result is set to -1 only after
                            ' WriteToServer returns, and stays 0 when it throws.
                            bulkinsert.WriteToServer(sdReader)
                            sdReader.Close()
                            p_Result = -1

                        Catch ex As Exception
                            ' The error is displayed and not rethrown, leaving p_Result at 0, so
                            ' the method reports "0".
                            MsgBox(ex.ToString)

                        End Try
                    End Using
                End Using
                CnOleDB.Close()
                If p_Result >= 1 Or p_Result = -1 Then
                    StrLclRet(0) = "-1"
                Else
                    StrLclRet(0) = "0"

                    intResult = 0
                End If

                Return StrLclRet
            Else
                StrLclRet(0) = "0"
                Return StrLclRet
            End If

        Catch
            Throw
        Finally
            CnOleDB.Close()
        End Try
    End Function

#Region "ScrXmlSchema"
    Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal Value As String)
            _ScrXmlSchema = Value
        End Set
    End Property
#End Region

#Region "ScrXmlCaption"
    Property ScrXmlCaption() As String
        Get
            Return _ScrXmlCaption
        End Get
        Set(ByVal Value As String)
            _ScrXmlCaption = Value
        End Set
    End Property
#End Region

End Class
