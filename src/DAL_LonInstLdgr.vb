Imports System.Data.OleDb
Imports System.Data.SqlClient

''' <summary>
''' Holds the state for the loan installment ledger. Deriving from MarshalByRefObject lets callers
''' in another AppDomain use the instance by reference.
''' </summary>
Public Class DAL_LONInstLdgr
    Inherits MarshalByRefObject

#Region "Object Declarations"

    Private P_CnStr As String                         ' Variable for holding Connection String
    Private P_strApp As String                      ' Variable for holding Application name
    Private P_strPath As String                       ' Variable for holding Path for log
    Private P_strType As String                       ' Variable for holding DB Type
    Private P_blnLog As Boolean                       ' Variable for holding logging permission state
    '--- OBJECTS FROM THIS PROJECT
    Private objTDll As New WELNONOFRW.FRW.TTDeveloper.StrManip         ' StrManip class object
    Private objBnkSys As New WELNONO.DAL_WELNONO.clsWELNONO     ' clsWELNONO class object
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon  ' DAComponent class object
    Private objErr As WELNONOFRW.FRW.TTErrorHandler.ErrorHandler
    Private objSeq As WELNONOFRW.FRW.TTSeqCreator.clsDAL_SeqCreator

    ' Connection objects
    Private CnobjSQL As New SqlConnection      ' Connection object for Sql Server 
    Private CnobjOLE As New OleDbConnection   ' Connection object for Ole 

    Private DSObj As DataSet
    Private DRSQL As SqlDataReader                ' Data reader for Sql Server
    Private DROLE As OleDbDataReader              ' Data reader for Ole 

    Private colResult() As Collection
    Private colParam As Collection
    Private colParamName As Collection

    Private lngRows As Long, lngCols As Long, lngloop As Long
    Private intRecCnt As Integer
    Private intResult As Integer

    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage                       ' XML Message class object

    Private p_Result As Integer

    Private StrRet(2) As String
    Private StrLclRet(2) As String

    Private StrErrMsg As String
    Private XMLSchema As String
    Private strMsgName As String
#End Region

#Region "ScrXmlSchema"

    ''' <summary>
    ''' Stored in XMLSchema rather than a field named after the property.
    ''' </summary>
    Property ScrXmlSchema() As String
        Get
            Return XMLSchema
        End Get
        Set(ByVal Value As String)
            XMLSchema = Value
        End Set
    End Property

#End Region

#Region "Private Function FnAssignToDS"
    ''' <summary>
    ''' Writes one string value into row RowID of the first table. The column is added only when
    ''' RowID is 0, so each item must be written for row 0 before any later row. Setting "Amt" for
    ''' rows 0, 1 and 2 gives one column with three values. Starting at row 1 fails because the
    ''' column does not exist yet. Rows must already exist, since this only sets values.
    ''' </summary>
    Private Function FnAssignToDS(ByRef DSet As DataSet, ByVal ItmName As String, ByVal ItmVal As String, ByVal RowID As Integer)
        Try
            If RowID = 0 Then
                DSet.Tables(0).Columns.Add(ItmName, System.Type.GetType("System.String"))
            End If
            DSet.Tables(0).Rows(RowID).Item(ItmName) = ItmVal.ToString
        Catch
            Throw
        End Try
    End Function

#End Region
End Class
