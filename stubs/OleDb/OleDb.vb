' Stand-in for System.Data.OleDb and its Excel providers: Microsoft.Jet.OLEDB.4.0 (Excel 8.0, .xls)
' and Microsoft.ACE.OLEDB.12.0 (Excel 12.0) read the workbook through ExcelDataReader, first row
' as headers, and answer the one query shape the DAL sends.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports ExcelDataReader

Namespace System.Data.OleDb
    Public Class OleDbConnectionStringBuilder
        Inherits DbConnectionStringBuilder

        Public Property Provider As String
            Get
                Return If(ContainsKey("Provider"), CStr(Me("Provider")), "")
            End Get
            Set(ByVal value As String)
                Me("Provider") = value
            End Set
        End Property

        Public Property DataSource As String
            Get
                Return If(ContainsKey("Data Source"), CStr(Me("Data Source")), "")
            End Get
            Set(ByVal value As String)
                Me("Data Source") = value
            End Set
        End Property
    End Class

    Public Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String
        Friend Sheets As DataSet

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        ''' <summary>Reads every sheet of the workbook that Data Source names.</summary>
        Public Sub Open()
            ' Calling Open on a connection that is already open reads the workbook again in this
            ' stub, whereas OleDbConnection throws InvalidOperationException.
            Dim csb As New OleDbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim ext As String = If(csb.ContainsKey("Extended Properties"), CStr(csb("Extended Properties")), "")
            Dim binary As Boolean
            If csb.Provider.Equals("Microsoft.Jet.OLEDB.4.0", StringComparison.OrdinalIgnoreCase) AndAlso ext.Contains("Excel 8.0") Then
                binary = True
            ElseIf Not (csb.Provider.Equals("Microsoft.ACE.OLEDB.12.0", StringComparison.OrdinalIgnoreCase) AndAlso ext.Contains("Excel 12.0")) Then
                Throw New InvalidOperationException("The '" & csb.Provider & "' provider is not registered for '" & ext & "'.")
            End If
            Text.Encoding.RegisterProvider(Text.CodePagesEncodingProvider.Instance)
            Sheets = New DataSet
            Using stream As IO.Stream = IO.File.OpenRead(csb.DataSource),
                  reader As IExcelDataReader = If(binary, ExcelReaderFactory.CreateBinaryReader(stream), ExcelReaderFactory.CreateReader(stream))
                Do
                    Dim table As DataTable = Sheets.Tables.Add(reader.Name)
                    ' The first row always becomes the header row here, and HDR and IMEX in
                    ' Extended Properties are ignored, whereas the real providers take HDR=NO to
                    ' mean the first row is data.
                    If reader.Read() Then
                        For i As Integer = 0 To reader.FieldCount - 1
                            Dim header As Object = reader.GetValue(i)
                            ' Every column is typed Object, and each cell keeps the .NET value
                            ' that ExcelDataReader gives it, whereas Jet and ACE choose one type
                            ' per column from the first rows and return NULL for cells that don't
                            ' fit that type.
                            table.Columns.Add(If(header Is Nothing, "F" & (i + 1), header.ToString()), GetType(Object))
                        Next
                        Do While reader.Read()
                            Dim values(table.Columns.Count - 1) As Object
                            For i As Integer = 0 To values.Length - 1
                                values(i) = If(reader.GetValue(i), DBNull.Value)
                            Next
                            table.Rows.Add(values)
                        Loop
                    End If
                Loop While reader.NextResult()
            End Using
        End Sub

        Public Sub Close()
            Sheets = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly Sql As String
        Private ReadOnly Connection As OleDbConnection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            Sql = cmdText
            Me.Connection = connection
        End Sub

        ''' <summary>
        ''' SELECT *, 'literal' As Name, ... FROM [Sheet$] [WHERE [Col] Is Not Null OR ...]: every column of
        ''' the sheet plus the constant columns, keeping the rows where one of the named columns has a value.
        ''' As in Jet, [Col]&lt;&gt;Null is Null and so never true.
        ''' </summary>
        Public Function ExecuteReader() As OleDbDataReader
            If Connection Is Nothing OrElse Connection.Sheets Is Nothing Then Throw New InvalidOperationException("ExecuteReader requires an open connection.")
            Dim m As Match = Regex.Match(Sql, "^\s*SELECT\s+(.*?)\s+FROM\s+\[([^\]]+)\$\]\s*(?:WHERE\s+(.*?))?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not m.Success Then Throw New NotSupportedException("Query not supported: " & Sql)
            Dim sheet As DataTable = Connection.Sheets.Tables(m.Groups(2).Value)
            If sheet Is Nothing Then Throw New InvalidOperationException("'" & m.Groups(2).Value & "$' is not a valid name.")
            Dim result As DataTable = sheet.Clone()
            Const Literal As String = "'((?:[^']|'')*)'\s+As\s+(\w+)"
            If Not Regex.IsMatch(m.Groups(1).Value, "^\*(\s*,\s*" & Literal & ")*$", RegexOptions.IgnoreCase) Then Throw New NotSupportedException("Select list not supported: " & m.Groups(1).Value)
            Dim constants As New List(Of Object)
            For Each c As Match In Regex.Matches(m.Groups(1).Value, Literal, RegexOptions.IgnoreCase)
                result.Columns.Add(c.Groups(2).Value, GetType(Object))
                constants.Add(c.Groups(1).Value.Replace("''", "'"))
            Next
            Dim named As New List(Of String)
            If m.Groups(3).Success Then
                For Each cond As String In Regex.Split(m.Groups(3).Value, "\s+OR\s+", RegexOptions.IgnoreCase)
                    Dim n As Match = Regex.Match(cond, "^\s*\[([^\]]+)\]\s*(<>\s*Null|Is\s+Not\s+Null)\s*$", RegexOptions.IgnoreCase)
                    If Not n.Success Then Throw New NotSupportedException("Condition not supported: " & cond)
                    If Not sheet.Columns.Contains(n.Groups(1).Value) Then Throw New InvalidOperationException("No value given for one or more required parameters.")
                    If Not n.Groups(2).Value.StartsWith("<") Then named.Add(n.Groups(1).Value)
                Next
            End If
            For Each row As DataRow In sheet.Rows
                If Not m.Groups(3).Success OrElse named.Exists(Function(col) Not IsDBNull(row(col))) Then
                    result.Rows.Add(row.ItemArray.Concat(constants).ToArray())
                End If
            Next
            Return New OleDbDataReader(result.CreateDataReader())
        End Function
    End Class

    ''' <summary>The command's rows, read through the DataTableReader that it wraps.</summary>
    Public Class OleDbDataReader
        Inherits DbDataReader
        Private ReadOnly Rows As DataTableReader

        Friend Sub New(ByVal rows As DataTableReader)
            Me.Rows = rows
        End Sub

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return Rows(ordinal)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return Rows(name)
            End Get
        End Property
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return Rows.Depth
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return Rows.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return Rows.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return Rows.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return Rows.RecordsAffected
            End Get
        End Property
        Public Overrides Sub Close()
            Rows.Close()
        End Sub
        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Rows.GetBoolean(ordinal)
        End Function
        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Rows.GetByte(ordinal)
        End Function
        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return Rows.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Rows.GetChar(ordinal)
        End Function
        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return Rows.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return Rows.GetDataTypeName(ordinal)
        End Function
        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return Rows.GetDateTime(ordinal)
        End Function
        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Rows.GetDecimal(ordinal)
        End Function
        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Rows.GetDouble(ordinal)
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return Rows.GetEnumerator()
        End Function
        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return Rows.GetFieldType(ordinal)
        End Function
        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Rows.GetFloat(ordinal)
        End Function
        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return Rows.GetGuid(ordinal)
        End Function
        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Rows.GetInt16(ordinal)
        End Function
        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Rows.GetInt32(ordinal)
        End Function
        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Rows.GetInt64(ordinal)
        End Function
        Public Overrides Function GetName(ordinal As Integer) As String
            Return Rows.GetName(ordinal)
        End Function
        Public Overrides Function GetOrdinal(name As String) As Integer
            Return Rows.GetOrdinal(name)
        End Function
        Public Overrides Function GetSchemaTable() As DataTable
            Return Rows.GetSchemaTable()
        End Function
        Public Overrides Function GetString(ordinal As Integer) As String
            Return Rows.GetString(ordinal)
        End Function
        Public Overrides Function GetValue(ordinal As Integer) As Object
            Return Rows.GetValue(ordinal)
        End Function
        Public Overrides Function GetValues(values() As Object) As Integer
            Return Rows.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return Rows.IsDBNull(ordinal)
        End Function
        Public Overrides Function NextResult() As Boolean
            Return Rows.NextResult()
        End Function
        Public Overrides Function Read() As Boolean
            Return Rows.Read()
        End Function
    End Class
End Namespace
