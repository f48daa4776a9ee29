' Stand-in for the framework's XML message, string, sequence, error and authorisation helpers.
Imports System.IO

Namespace WELNONOFRW.FRW.TTXMLMessage
    Public Class clsXMLMessage
        ''' <summary>Reads the request XML into ds, and gives Coln one collection per table: its first row's values by column name.</summary>
        Public Function FuncGetXMLString(ByVal strXml As String, ByRef Coln() As Collection, ByRef ds As DataSet, ByRef strErrMsg As String, ByVal strSchema As String) As Boolean
            ds = New TTDeveloper.StrManip().fnXMLToDS(strXml, strSchema)
            ReDim Coln(ds.Tables.Count - 1)
            For i As Integer = 0 To ds.Tables.Count - 1
                Coln(i) = New Collection
                If ds.Tables(i).Rows.Count > 0 Then
                    For Each col As DataColumn In ds.Tables(i).Columns
                        Coln(i).Add(ds.Tables(i).Rows(0)(col), col.ColumnName)
                    Next
                End If
            Next
            Return True
        End Function

        ''' <summary>The request that FuncGetXMLString read into ds, as XML again.</summary>
        Public Function FuncSetXMLString(ByVal Coln() As Collection, ByVal ds As DataSet, ByRef strErrMsg As String) As String
            Return ds.GetXml()
        End Function

        ''' <summary>Appends one MESSAGE element to the ERRMSG document and returns it.</summary>
        Public Function FuncAppendMessage(ByVal strErrMsg As String, ByVal strCode As String, ByVal strType As String, ByVal strText As String, ByVal strParam As String) As String
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(strErrMsg)
            Dim msg As Xml.XmlElement = doc.DocumentElement.AppendChild(doc.CreateElement("MESSAGE"))
            For Each part As String() In {({"CODE", strCode}), ({"TYPE", strType}), ({"TEXT", strText}), ({"PARAM", strParam})}
                msg.AppendChild(doc.CreateElement(part(0))).InnerText = part(1)
            Next
            Return doc.OuterXml
        End Function
    End Class
End Namespace

Namespace WELNONOFRW.FRW.TTDeveloper
    Public Class StrManip
        Public Function FnDSToXML(ByVal ds As DataSet) As String
            Return ds.GetXml()
        End Function

        Public Function fnXMLToDS(ByVal strXml As String, ByVal strSchema As String) As DataSet
            Dim ds As New DataSet
            If strSchema <> "" Then ds.ReadXmlSchema(New StringReader(strSchema))
            ds.ReadXml(New StringReader(strXml))
            Return ds
        End Function

        ''' <summary>The text of message strCode of kind strKind in language strLang, from Messages.xml beside the program.</summary>
        Public Function FNReadResource(ByVal strCode As String, ByVal strLang As String, ByVal strKind As String) As String
            Dim doc As New Xml.XmlDocument
            doc.Load(Path.Combine(AppContext.BaseDirectory, "Messages.xml"))
            For Each lang As Xml.XmlElement In doc.DocumentElement.GetElementsByTagName("Language")
                If lang.GetAttribute("Name") <> strLang Then Continue For
                For Each msg As Xml.XmlElement In lang.GetElementsByTagName(strKind)
                    If msg.GetAttribute("Code") = strCode Then Return msg.InnerText
                Next
            Next
            Throw New ArgumentException("No " & strKind & " " & strCode & " in language " & strLang)
        End Function
    End Class
End Namespace

Namespace WELNONOFRW.FRW.TTSeqCreator
    ''' <summary>Sequence numbers per purpose, kept in memory; each answer is DataSet XML with a Value column.</summary>
    Public Class DAComCon_SeqCreator
        Private Shared ReadOnly Values As New Concurrent.ConcurrentDictionary(Of String, Long)

        Public Function GetNextValue(ByVal strKey As String, ByVal strPurpose As String, ByVal strOther As String) As String
            Return ValueXml(Values.GetOrAdd(strPurpose, 0) + 1)
        End Function

        Public Function SetNextValue(ByVal strKey As String, ByVal strValue As String, ByVal strPurpose As String, ByVal strOther As String, ByVal strOther2 As String) As String
            Values(strPurpose) = CLng(strValue)
            Return ValueXml(Values(strPurpose))
        End Function

        Private Shared Function ValueXml(ByVal value As Long) As String
            Dim ds As New DataSet("SEQ")
            ds.Tables.Add("Seq").Columns.Add("Value")
            ds.Tables(0).Rows.Add(value.ToString())
            Return ds.GetXml()
        End Function
    End Class

    Public Class clsDAL_SeqCreator
    End Class
End Namespace

Namespace WELNONOFRW.FRW.TTErrorHandler
    Public Class ErrorHandler
    End Class
End Namespace

Namespace WELNONOFRW.FRW.TTUnAuthorized
    Public Class TTUnAuthorized
    End Class
End Namespace
