' Stand-in for the framework's TTDataAccess: runs stored procedures through System.Data.SqlClient.
Imports System.Data.SqlClient

Namespace TTDataAccess.FRW.TTDataAccess
    ''' <summary>Connections opened by the business layer, kept under its unique id for every instance.</summary>
    Public Class DAComCon
        Private Shared ReadOnly Connections As New Concurrent.ConcurrentDictionary(Of String, SqlConnection)

        Public Function FuncCreateConnection(ByVal strKey As String, ByVal strConn As String) As Boolean
            Dim cn As New SqlConnection(strConn)
            cn.Open()
            Connections(strKey) = cn
            Return True
        End Function

        Public Function FuncSPRtnDS(ByVal strKey As String, ByVal strProc As String, Optional ByVal colParam As Collection = Nothing) As DataSet
            Return RunProc(Connections(strKey), strProc, colParam)
        End Function

        Public Function FuncCloseConnection(ByVal strKey As String) As Boolean
            Dim cn As SqlConnection = Nothing
            If Connections.TryRemove(strKey, cn) Then cn.Close()
            Return True
        End Function

        Public Function FuncGetConnString() As String
            Return New WELNONOFRW.FRW.CBS_Config.CBS_Config().GetCnStr()
        End Function

        ''' <summary>Runs the procedure with the collection's values as its parameters, in order.</summary>
        Friend Shared Function RunProc(ByVal cn As SqlConnection, ByVal strProc As String, ByVal colParam As Collection) As DataSet
            Using cmd As New SqlCommand(strProc, cn)
                cmd.CommandType = CommandType.StoredProcedure
                If colParam IsNot Nothing Then
                    For Each value As Object In colParam
                        cmd.Parameters.Add(New SqlParameter With {.Value = If(value, DBNull.Value)})
                    Next
                End If
                Dim ds As New DataSet
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(ds)
                End Using
                Return ds
            End Using
        End Function
    End Class

    Public Class DataAccess
        Public Enum UdtDataAccessType
            SQLServer = 1
            Oracle = 2
            MSAccess = 3
        End Enum

        Public Property propDBType As UdtDataAccessType

        Public Function FuncOpenConnection(ByVal strConn As String, ByVal cn As SqlConnection) As Boolean
            cn.ConnectionString = strConn
            cn.Open()
            Return cn.State = ConnectionState.Open
        End Function

        Public Function FuncSPRtnDS(ByVal cn As SqlConnection, ByVal strProc As String, ByVal colParam As Collection) As DataSet
            Return DAComCon.RunProc(cn, strProc, colParam)
        End Function
    End Class
End Namespace
