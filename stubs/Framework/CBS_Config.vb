' Stand-in for the framework's CBS_Config: reads the connection settings from CBS_Config.xml
' beside the program (shipped with the DAL in src/).
Namespace WELNONOFRW.FRW.CBS_Config
    Public Class CBS_Config
        Private Function Setting(ByVal name As String) As String
            Dim doc As New Xml.XmlDocument
            doc.Load(IO.Path.Combine(AppContext.BaseDirectory, "CBS_Config.xml"))
            Return doc.DocumentElement(name).InnerText
        End Function

        Public Function GetCnStr() As String
            Return Setting("CnStr")
        End Function

        Public Function GetDBType() As String
            Return Setting("DBType")
        End Function
    End Class
End Namespace
