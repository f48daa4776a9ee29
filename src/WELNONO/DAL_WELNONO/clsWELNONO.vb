Namespace Global.WELNONO.DAL_WELNONO
    ''' <summary>The loans module's connection settings: the same as CBS_Config.</summary>
    Public Class clsWELNONO
        Inherits WELNONOFRW.FRW.CBS_Config.CBS_Config
    End Class
End Namespace
