Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports WELNONO.DAL_WELNONO
Imports WELNONO.BRValidation

Imports WELNONOFRW.FRW.CBS_Config.CBS_Config
Imports WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
Imports TTDataAccess.FRW.TTDataAccess


Imports TTDataAccess.FRW.TTDataAccess.DataAccess
Imports TTDataAccess.FRW.TTDataAccess.DAComCon
Imports WELNONOFRW.FRW.TTDeveloper.StrManip

''' <summary>
''' Declares connection, dataset and helper fields for NACH account status. The class has no
''' methods, so P_CnStr and P_strType are never set here.
''' </summary>
Public Class DAL_NachAccStatus


#Region "Declarations"
    Private P_CnStr As String
    Private P_strType As String                ' Database type  (1 - MSSQL Server, 2 - Oracle, 3 - MS Access) 

    Private p_Result As Integer
    Private dataread As SqlDataReader
    Private intResult As Integer
    Private StrRet(2) As String
    Private StrLclRet(2) As String
    Private intRet As Integer
    Private DSObj As DataSet
    Private colParam As Collection
    Private colparamName As Collection

    '-- OBJECT DECLARATIONS FOR THIS PROJECT
    Private cnSQL As New SqlConnection                      ' Connection object for Sql Server 

    Private Coln() As Collection

    Private _ScrXmlSchema As String        ' Variable to be used as a property 

    Dim DS As New DataSet
    Private strerrmsg As String
#End Region

    Private objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config                                 ' Configuration Class object
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage                                                      ' XML Message class object
    Private objTheDll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objbr As New WELNONO.BRValidation.ClsBRValidation
End Class
