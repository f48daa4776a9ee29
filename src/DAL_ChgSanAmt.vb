#Region "Imports"
Option Strict On


Imports System.XML
Imports TTDataAccess.FRW.TTDataAccess
Imports WELNONOFRW.FRW.TTXMLMessage
Imports WELNONOFRW.FRW.CBS_Config
Imports System.Data.SqlClient
Imports WELNONO.BRValidation
#End Region

''' <summary>
''' Each instance builds its own configuration, XML message, string helper, data access and
''' validation objects when it is created.
''' </summary>
Public Class DAL_ChgSanAmt


#Region "Variables Declaration"
    Private p_Result As Integer
    ''' <summary>
    ''' Three slots, indexes 0 to 2.
    ''' </summary>
    Private StrRet(2) As String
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


End Class
