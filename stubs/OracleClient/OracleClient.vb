' Stand-in for System.Data.OracleClient, Oracle's ADO.NET provider, which cannot be had here.
' Each class hands its work on to Npgsql and the local PostgreSQL; the SQL is passed as written.
Imports Npgsql

Namespace System.Data.OracleClient

    Public Class OracleConnection
        Implements IDisposable
        Friend ReadOnly mcnn As New NpgsqlConnection

        Public Property ConnectionString As String
            Get
                Return mcnn.ConnectionString
            End Get
            Set(value As String)
                mcnn.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnn.State
            End Get
        End Property

        Public Sub Open()
            mcnn.Open()
        End Sub

        Public Sub Close()
            mcnn.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            mcnn.Dispose()
        End Sub
    End Class

    Public Class OracleCommand
        Implements IDisposable
        Friend ReadOnly mcmd As NpgsqlCommand

        Public Sub New(strSQL As String, cnn As OracleConnection)
            mcmd = New NpgsqlCommand(strSQL, cnn.mcnn)
        End Sub

        ''' <summary>
        ''' In this stub Parameters gives Npgsql's parameter collection, unlike
        ''' System.Data.OracleClient, whose OracleCommand.Parameters is an
        ''' OracleParameterCollection.
        ''' </summary>
        Public ReadOnly Property Parameters As NpgsqlParameterCollection
            Get
                Return mcmd.Parameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return mcmd.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return mcmd.ExecuteScalar()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mcmd.Dispose()
        End Sub
    End Class

    Public Class OracleDataAdapter
        Private ReadOnly mcmd As OracleCommand

        Public Sub New(cmd As OracleCommand)
            mcmd = cmd
        End Sub

        Public Function Fill(dtb As DataTable) As Integer
            Using adp As New NpgsqlDataAdapter(mcmd.mcmd)
                Return adp.Fill(dtb)
            End Using
        End Function
    End Class

End Namespace
