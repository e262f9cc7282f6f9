' Stand-in for a SQL Server text command on the in-memory store: holds the statement and its parameters
' (SqlParameter or any other) for RawSqlInterceptor, which answers it; by itself it runs as Effort's own text command.
Imports System.Data.Common

''' <summary>
''' A text command of <see cref="SqlServerEffortConnection"/>. EF's interceptors answer it
''' (<see cref="RawSqlInterceptor"/>); what they leave runs as Effort's own text command.
''' </summary>
Public Class RawSqlCommand
    Inherits DbCommand

    Private ReadOnly _parameters As New RawSqlParameterCollection()

    Public Overrides Property CommandText As String
    Public Overrides Property CommandTimeout As Integer
    Public Overrides Property CommandType As CommandType = CommandType.Text
    Public Overrides Property DesignTimeVisible As Boolean
    Public Overrides Property UpdatedRowSource As UpdateRowSource
    Protected Overrides Property DbConnection As DbConnection
    Protected Overrides Property DbTransaction As DbTransaction

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return _parameters
        End Get
    End Property

    ''' <summary>
    ''' Cancel does nothing in this stub, unlike SqlCommand, which tries to cancel a running
    ''' command.
    ''' </summary>
    Public Overrides Sub Cancel()
    End Sub

    Public Overrides Sub Prepare()
    End Sub

    ''' <summary>Runs as Effort's own text command (which knows EF's CREATE SCHEMA of the history table alone).</summary>
    Public Overrides Function ExecuteNonQuery() As Integer
        Using command As New Effort.Provider.EffortCommand() With {.Connection = Connection, .Transaction = Transaction, .CommandText = CommandText}
            Return command.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' ExecuteScalar always throws in this stub, unlike SqlCommand, which returns the first column
    ''' of the first row.
    ''' </summary>
    Public Overrides Function ExecuteScalar() As Object
        Throw New NotSupportedException("The in-memory store runs no SQL text; register RawSqlInterceptor.")
    End Function

    Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
        Throw New NotSupportedException("The in-memory store runs no SQL text; register RawSqlInterceptor.")
    End Function

    ''' <summary>
    ''' New parameters are Effort's own parameters here, not the SqlParameter that SqlCommand
    ''' creates.
    ''' </summary>
    Protected Overrides Function CreateDbParameter() As DbParameter
        Return New Effort.Provider.EffortParameter()
    End Function

    ''' <summary>A parameter list that takes any provider's parameters.</summary>
    Private Class RawSqlParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly _items As New List(Of DbParameter)

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return _items
            End Get
        End Property

        ''' <summary>
        ''' Takes any DbParameter, where SqlParameterCollection accepts only SqlParameter; a value
        ''' that is not a DbParameter fails the cast.
        ''' </summary>
        Public Overrides Function Add(value As Object) As Integer
            _items.Add(DirectCast(value, DbParameter))
            Return _items.Count - 1
        End Function

        Public Overrides Sub AddRange(values As Array)
            For Each value In values
                Add(value)
            Next
        End Sub

        Public Overrides Sub Clear()
            _items.Clear()
        End Sub

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Function Contains(value As Object) As Boolean
            Return _items.Contains(TryCast(value, DbParameter))
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(_items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return _items.GetEnumerator()
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return _items.FindIndex(Function(p) String.Equals(p.ParameterName.TrimStart("@"c), parameterName.TrimStart("@"c), StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return _items.IndexOf(TryCast(value, DbParameter))
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            _items.Insert(index, DirectCast(value, DbParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            _items.Remove(TryCast(value, DbParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            _items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            _items.RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return _items(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Return _items(IndexOf(parameterName))
        End Function

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            _items(index) = value
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            _items(IndexOf(parameterName)) = value
        End Sub

    End Class

End Class
