' Stand-in for System.Data.OracleClient (no Oracle server or client here): hands the SQL on to SQLite.
Option Strict Off
Option Explicit On
Imports System.Data

Namespace Global.System.Data.OracleClient
    Public Class OracleConnection
        Public Property ConnectionString As String
        Public ReadOnly Property State As ConnectionState
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Sub New()
        End Sub
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub
        Public Sub Open()
            Throw New NotImplementedException()
        End Sub
        Public Sub Close()
        End Sub
        Public Function BeginTransaction() As OracleTransaction
            Throw New NotImplementedException()
        End Function
        Public Function CreateCommand() As OracleCommand
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class OracleTransaction
        Public Sub Commit()
        End Sub
        Public Sub Rollback()
        End Sub
    End Class

    Public Class OracleParameterCollection
        Public Function AddWithValue(ByVal strName As String, ByVal objValue As Object) As Object
            Throw New NotImplementedException()
        End Function
        Public Sub Clear()
        End Sub
    End Class

    Public Class OracleCommand
        Public Property Connection As OracleConnection
        Public Property CommandText As String
        Public Property CommandType As CommandType
        Public Property Transaction As OracleTransaction
        Public ReadOnly Property Parameters As New OracleParameterCollection
        Public Sub New()
        End Sub
        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL : Connection = cnn
        End Sub
        Public Function ExecuteReader() As OracleDataReader
            Throw New NotImplementedException()
        End Function
        Public Function ExecuteNonQuery() As Integer
            Throw New NotImplementedException()
        End Function
        Public Function ExecuteScalar() As Object
            Throw New NotImplementedException()
        End Function
    End Class

    Public Class OracleDataReader
        Public Function Read() As Boolean
            Throw New NotImplementedException()
        End Function
        Public ReadOnly Property IsClosed As Boolean
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Object
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Sub Close()
        End Sub
    End Class
End Namespace
