' Holds the per-instance state of a data-access class: connection, dataset, collection and result
' fields, plus helpers for configuration, XML messages, string handling, stored-procedure calls
' and rule checks. Each helper is created when an instance is constructed, so every instance gets
' its own, and nothing here is shared between instances.
#Region "Imports"
Option Strict On
Imports System.Data.SqlClient
Imports System.Data
Imports System.XML
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONO.BRValidation
#End Region

Public Class DAL_ChgAccStatus

#Region " Variables declaration "
    Private P_CnStr As String
    Private P_strType As String

    Private p_Result As Integer
    Private dataread As SqlDataReader
    Private intResult As Integer
    ''' <summary>
    ''' StrRet(2) and StrLclRet(2) each have three slots, indexes 0 to 2, and every slot is Nothing
    ''' until written.
    ''' </summary>
    Private StrRet(2) As String
    Private StrLclRet(2) As String
    Private intRet As Integer
    Private DSObj As DataSet
    Private colParam As Collection
    Private colparamName As Collection
    ''' <summary>
    ''' Created with no connection string, so one must be set before Open can succeed.
    ''' </summary>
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
    ' Required for tradition Collection function
    Private objTheDll As WELNONOFRW.FRW.TTDeveloper.StrManip = _
        New WELNONOFRW.FRW.TTDeveloper.StrManip
    ' Dataaccess for back ground array work
    Private objTxn As DAComCon = New DAComCon
    ' Object of the BR Class
    Private objbr As ClsBRValidation = New ClsBRValidation

#End Region


#Region "Function to Fetch history detail"

#End Region


#Region "Function to return all parameters to BR"

#End Region

End Class
