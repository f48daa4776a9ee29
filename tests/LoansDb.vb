' The connection the business layer opens (DAComCon under a unique id, CBS_Config's connection
' string), and one to PostgreSQL behind the SQL Server stand-in for laying each test's rows.
' Both need scripts/start.
Imports Npgsql
Imports TTDataAccess.FRW.TTDataAccess
Imports Xunit

''' <summary>
''' xUnit creates a single instance for the "db" collection, passes it to each test class
''' constructor, and disposes it after the collection's last test.
''' </summary>
Public Class LoansDb
    Implements IDisposable
    ''' <summary>
    ''' The DAComCon connection is registered under this id, and tests pass it to the DAL methods
    ''' that take a connection id.
    ''' </summary>
    Public ReadOnly Id As String = Guid.NewGuid().ToString()
    ''' <summary>
    ''' This connection is used only by Exec and Rows.
    ''' </summary>
    Public ReadOnly Pg As New NpgsqlConnection("Host=127.0.0.1;Port=54330;Username=postgres;Database=loans")

    Public Sub New()
        Pg.Open()
        Call New DAComCon().FuncCreateConnection(Id, New WELNONOFRW.FRW.CBS_Config.CBS_Config().GetCnStr())
    End Sub

    Public Sub Exec(ByVal sql As String, ParamArray ByVal values As Object())
        Using cmd As New NpgsqlCommand(sql, Pg)
            For Each value As Object In values
                ' The parameters are unnamed, so the values bind by position to $1, $2 and so on.
                cmd.Parameters.Add(New NpgsqlParameter With {.Value = value})
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Rows(ByVal sql As String) As List(Of String)
        Dim result As New List(Of String)
        Using cmd As New NpgsqlCommand(sql, Pg), r As NpgsqlDataReader = cmd.ExecuteReader()
            Do While r.Read()
                ' Each row becomes its columns joined with "|". A NULL becomes an empty string,
                ' and the invariant culture keeps the decimal point, as in 1500.50.
                result.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r.GetValue(i), Globalization.CultureInfo.InvariantCulture))))
            Loop
        End Using
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The business-layer connection is closed under the same Id before the PostgreSQL
        ' connection is disposed.
        Call New DAComCon().FuncCloseConnection(Id)
        Pg.Dispose()
    End Sub
End Class

<CollectionDefinition("db")>
Public Class DbCollection
    Implements ICollectionFixture(Of LoansDb)
End Class
