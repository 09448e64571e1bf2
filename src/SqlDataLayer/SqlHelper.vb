Namespace Cylaza.Mediware.CAS.SqlDataLayer
    ' Database access: one open connection to the "HospitalDB" connection string, queries with
    ' named parameters given as pairs (name, value, name, value ...), and an optional transaction.
    Public Class SqlHelper
        Implements IDisposable

        ''' <summary>
        ''' Opened in the constructor and kept until Dispose; every command of an instance runs on
        ''' it.
        ''' </summary>
        Private ReadOnly _conn As NpgsqlConnection
        ''' <summary>
        ''' Nothing outside a transaction, in which case each command commits on its own.
        ''' </summary>
        Private _tran As NpgsqlTransaction

        Public Sub New()
            _conn = New NpgsqlConnection(ConfigurationManager.ConnectionStrings("HospitalDB").ConnectionString)
            ' Opens at once, so a connection failure throws here, before any query runs.
            _conn.Open()
        End Sub

        Public Shared Function Query(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
            ' Each call gets a fresh connection with no transaction, closed before the result is
            ' returned.
            Using db As New SqlHelper
                Return db.GetDataTable(sql, args)
            End Using
        End Function

        Public Shared Function Scalar(ByVal sql As String, ByVal ParamArray args() As Object) As Object
            Using db As New SqlHelper
                Return db.ExecuteScalar(sql, args)
            End Using
        End Function

        Public Sub BeginTransaction()
            _tran = _conn.BeginTransaction()
        End Sub

        Public Sub Commit()
            _tran.Commit()
            ' Clearing _tran keeps Dispose from rolling back work that is already committed.
            _tran = Nothing
        End Sub

        Public Function GetDataTable(ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
            Dim dt As New DataTable
            Using da As New NpgsqlDataAdapter(Command(sql, args))
                da.Fill(dt)
            End Using
            Return dt
        End Function

        Public Function ExecuteNonQuery(ByVal sql As String, ByVal ParamArray args() As Object) As Integer
            Return Command(sql, args).ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar(ByVal sql As String, ByVal ParamArray args() As Object) As Object
            Return Command(sql, args).ExecuteScalar()
        End Function

        Private Function Command(ByVal sql As String, ByVal args() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, _conn, _tran)
            ' Walks name/value pairs; with an odd count the last element is ignored, so five args
            ' bind args(0) through args(3). A Nothing value is bound as DBNull and becomes SQL
            ' NULL.
            For i As Integer = 0 To args.Length - 2 Step 2
                cmd.Parameters.AddWithValue(CStr(args(i)), If(args(i + 1), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Undoes anything not committed, which is how early returns and exceptions inside a
            ' Using cancel a whole save or delete.
            If _tran IsNot Nothing Then _tran.Rollback()
            _conn.Dispose()
        End Sub
    End Class
End Namespace
