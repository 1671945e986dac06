' Stand-in for Oracle's ODP.NET: the few Oracle.DataAccess.Client members that H8424NE calls,
' each handed on to PostgreSQL through Npgsql. The project's Oracle SQL is passed on as it is,
' but for SEQUENCE.NEXTVAL, which PostgreSQL writes as nextval('SEQUENCE').
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection
        Friend ReadOnly mcnn As NpgsqlConnection

        Public Sub New(ByVal connectionString As String)
            mcnn = New NpgsqlConnection(connectionString)
        End Sub

        Public Sub Open()
            mcnn.Open()
        End Sub

        Public Sub Close()
            mcnn.Close()
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction(mcnn.BeginTransaction())
        End Function
    End Class

    Public Class OracleTransaction
        Private ReadOnly mtrn As NpgsqlTransaction

        Friend Sub New(ByVal trn As NpgsqlTransaction)
            mtrn = trn
        End Sub

        Public Sub Commit()
            mtrn.Commit()
        End Sub

        Public Sub Rollback()
            mtrn.Rollback()
        End Sub
    End Class

    Public Class OracleCommand
        Implements IDisposable
        Private ReadOnly mcmd As New NpgsqlCommand()
        Public ReadOnly Parameters As New OracleParameterCollection(mcmd)

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal conn As OracleConnection)
            mcmd.CommandText = Regex.Replace(cmdText, "(\w+)\.NEXTVAL", "nextval('$1')", RegexOptions.IgnoreCase)
            mcmd.Connection = conn.mcnn
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return mcmd.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return mcmd.ExecuteScalar()
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Return New OracleDataReader(mcmd.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            mcmd.Dispose()
        End Sub
    End Class

    Public Class OracleParameterCollection
        Private ReadOnly mcmd As NpgsqlCommand

        Friend Sub New(ByVal cmd As NpgsqlCommand)
            mcmd = cmd
        End Sub

        ' Oracle binds :NAME; Npgsql takes the same name without the colon.
        Public Sub Add(ByVal name As String, ByVal val As Object)
            ' Binds by name for every command, whereas ODP.NET binds by position unless BindByName
            ' is set. The callers add parameters in SQL order, so either way gives the same
            ' binding.
            mcmd.Parameters.AddWithValue(name.TrimStart(":"c), If(val, DBNull.Value))
        End Sub
    End Class

    Public Class OracleDataReader
        Implements IDisposable
        Private ReadOnly mrdr As NpgsqlDataReader

        Friend Sub New(ByVal rdr As NpgsqlDataReader)
            mrdr = rdr
        End Sub

        Public Function Read() As Boolean
            Return mrdr.Read()
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return mrdr(name)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            mrdr.Dispose()
        End Sub
    End Class
End Namespace
