Namespace Global.WELNONO.BRValidation
    ''' <summary>
    ''' Has no members of its own, only those inherited from Object.
    ''' </summary>
    Public Class ClsBRValidation
    End Class
End Namespace
