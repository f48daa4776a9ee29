Namespace Global.WELNONO.WELNONOGEN
    Public Class clsWELNONOGEN
        ''' <summary>
        ''' The value of field strName among the collections that clsXMLMessage.FuncGetXMLString
        ''' filled, or "" when no collection holds it.
        ''' </summary>
        Public Function FnRtnEntColValue(ByVal Coln() As Collection, ByVal strName As String) As String
            For Each col As Collection In Coln
                If col.Contains(strName) Then Return CStr(col(strName))
            Next
            Return ""
        End Function
    End Class
End Namespace
