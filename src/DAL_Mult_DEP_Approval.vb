' Holds configuration, XML, validation and data-access helpers for this approval class, along with
' a settable schema string. FnInitComp reads the connection string and database type from
' CBS_Config and replaces objdb with a new DataAccess carrying that type. From then on, objdb's
' type reflects the configuration.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports WELNONO.WELNONOGEN
Public Class DAL_Mult_DEP_Approval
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
#End Region

    Private objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config                                 ' Configuration Class object
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage                                                      ' XML Message class object
    Private objTheDll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess                                    ' DataAccess class object    
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objbr As New WELNONO.BRValidation.ClsBRValidation
    ''' <summary>
    ''' strerrmsg and the three message fields start as Nothing, unlike the bulk-upload class, which
    ''' seeds an empty ERRMSG element.
    ''' </summary>
    Dim strerrmsg As String
    Dim strmsgparam1 As String, strmsgparam2 As String, strerrmsg1 As String
    ''' <summary>
    ''' Any configuration error is rethrown as is; fields assigned before the failure keep their new
    ''' values.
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

#Region "ScrXmlSchema"
    Dim _ScrXmlSchema As String

    Property ScrXmlSchema() As String
        Get
            Return _ScrXmlSchema
        End Get
        Set(ByVal Value As String)
            _ScrXmlSchema = Value
        End Set
    End Property
#End Region

End Class
