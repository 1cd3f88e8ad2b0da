' Stand-in for System.Data.OracleClient (no Oracle server or client here): hands the SQL on to SQLite.
' The connection string "Data Source=<file>" names the SQLite file. The Oracle forms used by the
' program are rewritten in modOraSQL; sequences live in the table ORA_SEQ.
Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OracleClient
    Public Class OracleConnection
        Public Property ConnectionString As String
        Friend mcnnLite As SqliteConnection
        Friend mtrnNow As OracleTransaction               '開いているトランザクション（コマンドが共用）

        Public ReadOnly Property State As ConnectionState
            Get
                If mcnnLite Is Nothing Then Return ConnectionState.Closed
                Return mcnnLite.State
            End Get
        End Property
        Public Sub New()
        End Sub
        Public Sub New(ByVal strConnectionString As String)
            ConnectionString = strConnectionString
        End Sub
        Public Sub Open()
            ' Opens the SQLite file named in the connection string and makes sure the ORA_SEQ
            ' sequence table exists, where System.Data.OracleClient would log on to an Oracle
            ' server instead.
            mcnnLite = New SqliteConnection(ConnectionString)
            mcnnLite.Open()
            Using cmd As New SqliteCommand("CREATE TABLE IF NOT EXISTS ORA_SEQ (NM TEXT PRIMARY KEY, VAL INTEGER, MINV INTEGER, MAXV INTEGER, INCR INTEGER, CYC INTEGER)", mcnnLite)
                cmd.ExecuteNonQuery()
            End Using
        End Sub
        Public Sub Close()
            If mcnnLite Is Nothing Then Exit Sub
            If mtrnNow IsNot Nothing Then mtrnNow.Rollback()
            mcnnLite.Close()
            mcnnLite = Nothing
        End Sub
        Public Function BeginTransaction() As OracleTransaction
            mtrnNow = New OracleTransaction(Me, mcnnLite.BeginTransaction())
            Return mtrnNow
        End Function
    End Class

    Public Class OracleTransaction
        Private mcnn As OracleConnection
        Friend mtrnLite As SqliteTransaction
        Friend Sub New(ByVal cnn As OracleConnection, ByVal trn As SqliteTransaction)
            mcnn = cnn : mtrnLite = trn
        End Sub
        Public Sub Commit()
            mtrnLite.Commit()
            subEnd()
        End Sub
        Public Sub Rollback()
            mtrnLite.Rollback()
            subEnd()
        End Sub
        Private Sub subEnd()
            If mcnn.mtrnNow Is Me Then mcnn.mtrnNow = Nothing
        End Sub
    End Class

    ' :NAME binds, added by name without the colon
    Public Class OracleParameterCollection
        Friend mdicParam As New Dictionary(Of String, Object)
        ''' <summary>
        ''' Returns the value itself, not an OracleParameter as System.Data.OracleClient does, so no
        ''' direction, type or size can be set and output parameters are not supported.
        ''' </summary>
        Public Function AddWithValue(ByVal strName As String, ByVal objValue As Object) As Object
            mdicParam(strName.TrimStart(":"c)) = objValue
            Return objValue
        End Function
        Public Sub Clear()
            mdicParam.Clear()
        End Sub
    End Class

    Public Class OracleCommand
        Public Property Connection As OracleConnection
        Public Property CommandText As String
        ''' <summary>
        ''' CommandType is never read here, so every CommandText runs as plain SQL, unlike
        ''' System.Data.OracleClient, which calls a stored procedure when it is StoredProcedure.
        ''' </summary>
        Public Property CommandType As CommandType
        ''' <summary>
        ''' This property is ignored: a command joins whatever transaction its connection has open,
        ''' whereas System.Data.OracleClient uses the transaction assigned here.
        ''' </summary>
        Public Property Transaction As OracleTransaction
        Public ReadOnly Property Parameters As New OracleParameterCollection
        Public Sub New()
        End Sub
        Public Sub New(ByVal strSQL As String, ByVal cnn As OracleConnection)
            CommandText = strSQL : Connection = cnn
        End Sub

        ' SQLite のコマンドを作る（Oracle の書き方を変換し、順序は値に置き換える）
        Private Function fncLiteCmd(ByVal strSQL As String) As SqliteCommand
            Dim cmd As New SqliteCommand(modOraSQL.fncTranslate(strSQL, Connection), Connection.mcnnLite)
            If Connection.mtrnNow IsNot Nothing Then cmd.Transaction = Connection.mtrnNow.mtrnLite
            For Each kv As KeyValuePair(Of String, Object) In Parameters.mdicParam
                If Not Regex.IsMatch(cmd.CommandText, ":" & kv.Key & "\b", RegexOptions.IgnoreCase) Then Continue For
                Dim objValue As Object = kv.Value
                ' Decimal values are bound as Double, so they keep only about 15 to 17 significant
                ' digits instead of the full precision of Oracle's NUMBER.
                If TypeOf objValue Is Decimal Then objValue = CDbl(objValue)
                If objValue Is Nothing Then objValue = DBNull.Value
                cmd.Parameters.Add(New SqliteParameter(":" & kv.Key, objValue))
            Next
            Return cmd
        End Function

        Public Function ExecuteReader() As OracleDataReader
            Using cmd As SqliteCommand = fncLiteCmd(CommandText)
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    Return New OracleDataReader(modOraSQL.fncReadTable(rdr))
                End Using
            End Using
        End Function

        Public Function ExecuteNonQuery() As Integer
            ' CREATE/DROP SEQUENCE and other DDL return 0 as in Oracle
            If modOraSQL.fncSequenceDDL(CommandText, Connection) Then Return 0
            Using cmd As SqliteCommand = fncLiteCmd(CommandText)
                Dim intRet As Integer = cmd.ExecuteNonQuery()
                If Regex.IsMatch(CommandText, "^\s*(CREATE|DROP|ALTER)\s", RegexOptions.IgnoreCase) Then Return 0
                Return intRet
            End Using
        End Function

        Public Function ExecuteScalar() As Object
            Dim rdr As OracleDataReader = ExecuteReader()
            If rdr.Read() Then Return rdr(0)
            Return Nothing
        End Function
    End Class

    ' Rows are read at once into a DataTable, so a reader left open holds no lock.
    ' Numbers come back as Decimal, text as String (as Oracle's NUMBER / VARCHAR2).
    Public Class OracleDataReader
        Inherits DbDataReader
        Private mdtb As DataTable
        Private mrdr As DataTableReader
        Friend Sub New(ByVal dtb As DataTable)
            mdtb = dtb : mrdr = dtb.CreateDataReader()
        End Sub
        Public Overrides Function Read() As Boolean
            Return mrdr.Read()
        End Function
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mrdr.IsClosed
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal strName As String) As Object
            Get
                Return mrdr(strName)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal intIndex As Integer) As Object
            Get
                Return mrdr(intIndex)
            End Get
        End Property
        Public Overrides Sub Close()
            mrdr.Close()
        End Sub
        ' IDataReader のその他（DataTable.Load などが使う）は DataTableReader へ
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mrdr.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mdtb.Rows.Count > 0
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return -1
            End Get
        End Property
        Public Overrides Function NextResult() As Boolean
            Return False
        End Function
        Public Overrides Function GetSchemaTable() As DataTable
            ' Describes the buffered DataTable's columns, so the Oracle type, size and precision
            ' details that System.Data.OracleClient reports are not given.
            Return mrdr.GetSchemaTable()
        End Function
        Public Overrides Function GetEnumerator() As Collections.IEnumerator
            Return mrdr.GetEnumerator()
        End Function
        Public Overrides Function GetName(ByVal i As Integer) As String
            Return mrdr.GetName(i)
        End Function
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return mrdr.GetOrdinal(name)
        End Function
        Public Overrides Function GetDataTypeName(ByVal i As Integer) As String
            Return mrdr.GetDataTypeName(i)
        End Function
        Public Overrides Function GetFieldType(ByVal i As Integer) As Type
            Return mrdr.GetFieldType(i)
        End Function
        Public Overrides Function GetValue(ByVal i As Integer) As Object
            Return mrdr.GetValue(i)
        End Function
        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return mrdr.GetValues(values)
        End Function
        Public Overrides Function IsDBNull(ByVal i As Integer) As Boolean
            Return mrdr.IsDBNull(i)
        End Function
        Public Overrides Function GetBoolean(ByVal i As Integer) As Boolean
            Return CBool(mrdr.GetValue(i))
        End Function
        Public Overrides Function GetByte(ByVal i As Integer) As Byte
            Return CByte(mrdr.GetValue(i))
        End Function
        Public Overrides Function GetBytes(ByVal i As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return mrdr.GetBytes(i, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetChar(ByVal i As Integer) As Char
            Return CChar(mrdr.GetValue(i))
        End Function
        Public Overrides Function GetChars(ByVal i As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return mrdr.GetChars(i, dataOffset, buffer, bufferOffset, length)
        End Function
        Public Overrides Function GetDateTime(ByVal i As Integer) As Date
            Return CDate(mrdr.GetValue(i))
        End Function
        Public Overrides Function GetDecimal(ByVal i As Integer) As Decimal
            Return CDec(mrdr.GetValue(i))
        End Function
        Public Overrides Function GetDouble(ByVal i As Integer) As Double
            Return CDbl(mrdr.GetValue(i))
        End Function
        Public Overrides Function GetFloat(ByVal i As Integer) As Single
            Return CSng(mrdr.GetValue(i))
        End Function
        Public Overrides Function GetGuid(ByVal i As Integer) As Guid
            Return mrdr.GetGuid(i)
        End Function
        Public Overrides Function GetInt16(ByVal i As Integer) As Short
            Return CShort(mrdr.GetValue(i))
        End Function
        Public Overrides Function GetInt32(ByVal i As Integer) As Integer
            Return CInt(mrdr.GetValue(i))
        End Function
        Public Overrides Function GetInt64(ByVal i As Integer) As Long
            Return CLng(mrdr.GetValue(i))
        End Function
        Public Overrides Function GetString(ByVal i As Integer) As String
            Return CStr(mrdr.GetValue(i))
        End Function
    End Class
End Namespace
