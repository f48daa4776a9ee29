#Region " Class/Module    : DAL_LonDocDetl"
'/******************************************************************************************
' * Class/Module  : DAL_LonDocDetl
' *
' * Namespace     : WELNONO.DAL_Loans
' *******************************************************************************************/

#End Region

Public Class DAL_LonDocDetl
#Region "Data Member Declarations"
    Private DSObj As DataSet, dsOM As New DataSet
    Private strLang As String = "en-US"
    Private p_Result As Integer
    Private intResult As Integer

    Private colParam As Collection
    Private colParamName As Collection
    Private ColnEntVar() As Collection

    Private strTName As String
    Private StrErrMsg As String
    Private XMLSchema As String
    ''' <summary>
    ''' Class-level result arrays; FnViewAOD declares its own local StrRet and touches neither of
    ''' these.
    ''' </summary>
    Dim StrRet(2) As String
    Dim StrLclRet(2) As String
    Dim strxmlstring As String
    Dim strUnqID As String
    Dim strLogDtTime As String
    Dim strUsrID As String
    Dim strMnuID As String
    Dim strScrID As String
    Dim strLogDt As String
    Dim strOPRTN As String
    '================== CLASS OBJECT DECLARATION FOR THIS CLASS  ===================
    Private objBSyGen As New WELNONO.WELNONOGEN.clsWELNONOGEN
    Private objdb As New TTDataAccess.FRW.TTDataAccess.DataAccess
    Private objTxn As New TTDataAccess.FRW.TTDataAccess.DAComCon
    Private objTTDepr As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objTDll As New WELNONOFRW.FRW.TTDeveloper.StrManip
    Private objXMLMsg As New WELNONOFRW.FRW.TTXMLMessage.clsXMLMessage
    Private objBConfg As New WELNONOFRW.FRW.CBS_Config.CBS_Config
    Private objUnAuth As New WELNONOFRW.FRW.TTUnAuthorized.TTUnAuthorized    ' Object for Un-Authorization
    Private objbr As New WELNONO.BRValidation.ClsBRValidation
    Private objTheDll As New WELNONOFRW.FRW.TTDeveloper.StrManip
#End Region

    '/*
    '***************************************************************
    ' * Name         : FnViewAOD          
    ' * Description  : DAL
    ' ***************************************************************
    '*/
#Region "Public Function FnViewAOD"
    ''' <summary>
    ''' Calls HO_sViewAOD through objTxn, keyed by strUnqID, and returns a new three-slot array on
    ''' each call. Slot 0 is "-1" and slot 1 holds the whole DataSet as XML when the first table has
    ''' rows. Otherwise slot 0 is "0" and slot 1 stays Nothing.
    ''' </summary>
    Public Function FnViewAOD(ByVal strUnqID As String, ByVal StrBrID As String, _
                            ByVal StrPrdID As String, ByVal StrAcctID As String) As String()

        Dim StrRet(2) As String
        Try
            ' Names and values are added in matching order (branch, product, account), but only
            ' the value collection is passed to the procedure call.
            colParamName = New Collection
            colParamName.Add("@p_BrID")
            colParamName.Add("@p_PrdID")
            colParamName.Add("@p_AcctID")

            colParam = New Collection
            colParam.Add(StrBrID)
            colParam.Add(StrPrdID)
            colParam.Add(StrAcctID)

            DSObj = New DataSet
            DSObj = objTxn.FuncSPRtnDS(strUnqID, "HO_sViewAOD", colParam)

            ' A call that yields no result set leaves Tables empty, and this outer check keeps
            ' Tables(0) from being indexed in that case.
            If DSObj.Tables.Count > 0 Then
                If DSObj.Tables(0).Rows.Count > 0 Then

                    StrRet(0) = "-1"
                    StrRet(1) = objTDll.FnDSToXML(DSObj)

                Else
                    StrRet(0) = "0"
                End If
            Else
                StrRet(0) = "0"
            End If

            Return StrRet

        Catch ex As Exception
            ' The stored-procedure or XML conversion error reaches the caller unchanged.
            Throw
        End Try

    End Function
#End Region
End Class
