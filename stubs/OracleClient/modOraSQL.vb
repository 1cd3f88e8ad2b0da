' Stand-in for System.Data.OracleClient: rewrites the Oracle forms of the program's SQL for SQLite
' (NVL, (+) outer joins, ROWNUM, sequences, DUAL, SYSDATE) and reads result rows.
Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OracleClient
    Friend Module modOraSQL
        Private Const RO As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

        Friend Function fncTranslate(ByVal strSQL As String, ByVal cnn As OracleConnection) As String
            Dim s As String = strSQL
            ' Each written NEXTVAL advances the sequence once, at translation: two references in
            ' one statement get different values and a multi-row INSERT ... SELECT shares one,
            ' unlike Oracle, which advances once per row. CURRVAL is not rewritten.
            s = Regex.Replace(s, "(\w+)\.NEXTVAL\b", Function(m As Match) fncNextVal(m.Groups(1).Value, cnn).ToString(), RO)
            s = Regex.Replace(s, "\bNVL\s*\(", "IFNULL(", RO)
            s = Regex.Replace(s, "\bTO_CHAR\s*\(\s*SYSDATE\s*,\s*'([^']*)'\s*\)", Function(m As Match) "strftime('" & fncFormat(m.Groups(1).Value) & "','now','localtime')", RO)
            ' SYSDATE becomes local time as text, so adding a number to it does not add days as it
            ' does to an Oracle DATE.
            s = Regex.Replace(s, "\bSYSDATE\b", "datetime('now','localtime')", RO)
            s = Regex.Replace(s, "\s+FROM\s+DUAL\b", " ", RO)
            If s.Contains("(+)") OrElse Regex.IsMatch(s, "\bROWNUM\b", RO) Then s = fncRewrite(s)
            Return s
        End Function

        ' TO_CHAR の書式 → strftime の書式
        Private Function fncFormat(ByVal strFmt As String) As String
            ' Only YYYY, HH24, MI, SS, MM and DD are converted; other Oracle format elements such
            ' as YY or HH stay as literal text.
            Return strFmt.ToUpper().Replace("YYYY", "%Y").Replace("HH24", "%H").Replace("MI", "%M").Replace("SS", "%S").Replace("MM", "%m").Replace("DD", "%d")
        End Function

        ' 旧式外部結合 (+) を LEFT JOIN に、ROWNUM を LIMIT に書き換える（一段の SELECT）
        Private Function fncRewrite(ByVal s As String) As String
            Dim intFrom As Integer = fncFindTop(s, "FROM", 0)
            Dim intWhere As Integer = fncFindTop(s, "WHERE", intFrom + 1)
            If intFrom < 0 OrElse intWhere < 0 Then Return s
            Dim intTail As Integer = s.Length
            For Each strKey As String In {"GROUP", "ORDER", "HAVING", "UNION"}
                Dim i As Integer = fncFindTop(s, strKey, intWhere)
                If i >= 0 AndAlso i < intTail Then intTail = i
            Next
            Dim strLimit As String = ""
            Dim lstWhere As New List(Of String)
            Dim dicOn As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
            For Each strCond As String In fncSplitTop(s.Substring(intWhere + 5, intTail - intWhere - 5), "AND")
                Dim m As Match = Regex.Match(strCond, "^\s*ROWNUM\s*(<=|=|<)\s*(\d+)\s*$", RO)
                If m.Success Then
                    ' Worked: ROWNUM < 5 gives LIMIT 4. The LIMIT goes after ORDER BY, so it keeps
                    ' the first rows of the sorted result, whereas Oracle numbers rows before
                    ' sorting at the same query level.
                    strLimit = " LIMIT " & (CInt(m.Groups(2).Value) - If(m.Groups(1).Value = "<", 1, 0)).ToString()
                ElseIf strCond.Contains("(+)") Then
                    Dim strAlias As String = Regex.Match(strCond, "(\w+)\.\w+\s*\(\+\)").Groups(1).Value
                    If Not dicOn.ContainsKey(strAlias) Then dicOn(strAlias) = New List(Of String)
                    dicOn(strAlias).Add(strCond.Replace("(+)", ""))
                Else
                    lstWhere.Add(strCond)
                End If
            Next
            Dim lstInner As New List(Of String)
            Dim strOuter As String = ""
            For Each strTbl As String In fncSplitTop(s.Substring(intFrom + 4, intWhere - intFrom - 4), ",")
                Dim strWords() As String = strTbl.Trim().Split({" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                If dicOn.ContainsKey(strWords(strWords.Length - 1)) Then
                    strOuter &= " LEFT JOIN " & strTbl.Trim() & " ON " & String.Join(" AND ", dicOn(strWords(strWords.Length - 1)))
                Else
                    lstInner.Add(strTbl.Trim())
                End If
            Next
            Dim strRet As String = s.Substring(0, intFrom) & " FROM " & String.Join(", ", lstInner) & strOuter
            If lstWhere.Count > 0 Then strRet &= " WHERE " & String.Join(" AND ", lstWhere)
            Return strRet & " " & s.Substring(intTail) & strLimit
        End Function

        ' 括弧と引用符の外にある語（または記号）の位置
        Private Function fncTopPositions(ByVal s As String, ByVal strWord As String) As List(Of Integer)
            Dim lst As New List(Of Integer)
            Dim intDepth As Integer = 0
            Dim blnQuote As Boolean = False
            For i As Integer = 0 To s.Length - 1
                Dim c As Char = s(i)
                If c = "'"c Then
                    blnQuote = Not blnQuote
                ElseIf Not blnQuote Then
                    If c = "("c Then intDepth += 1
                    If c = ")"c Then intDepth -= 1
                    If intDepth = 0 AndAlso String.Compare(s, i, strWord, 0, strWord.Length, True) = 0 Then
                        If Not Char.IsLetter(strWord(0)) OrElse
                           ((i = 0 OrElse Not fncIsWordChar(s(i - 1))) AndAlso
                            (i + strWord.Length >= s.Length OrElse Not fncIsWordChar(s(i + strWord.Length)))) Then lst.Add(i)
                    End If
                End If
            Next
            Return lst
        End Function
        Private Function fncIsWordChar(ByVal c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c
        End Function
        Private Function fncFindTop(ByVal s As String, ByVal strWord As String, ByVal intStart As Integer) As Integer
            For Each i As Integer In fncTopPositions(s, strWord)
                If i >= intStart Then Return i
            Next
            Return -1
        End Function
        Private Function fncSplitTop(ByVal s As String, ByVal strSep As String) As List(Of String)
            Dim lst As New List(Of String)
            Dim intStart As Integer = 0
            For Each i As Integer In fncTopPositions(s, strSep)
                lst.Add(s.Substring(intStart, i - intStart))
                intStart = i + strSep.Length
            Next
            lst.Add(s.Substring(intStart))
            Return lst
        End Function

        ' 順序（表 ORA_SEQ）
        Private Function fncExec(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray objValues() As Object) As Integer
            Using cmd As New SqliteCommand(strSQL, cnn.mcnnLite)
                If cnn.mtrnNow IsNot Nothing Then cmd.Transaction = cnn.mtrnNow.mtrnLite
                For i As Integer = 0 To objValues.Length - 1
                    cmd.Parameters.Add(New SqliteParameter(":P" & i.ToString(), objValues(i)))
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Private Function fncNextVal(ByVal strName As String, ByVal cnn As OracleConnection) As Long
            Dim lngVal As Long
            Using cmd As New SqliteCommand("SELECT VAL, MINV, MAXV, INCR, CYC FROM ORA_SEQ WHERE NM = :P0", cnn.mcnnLite)
                If cnn.mtrnNow IsNot Nothing Then cmd.Transaction = cnn.mtrnNow.mtrnLite
                cmd.Parameters.Add(New SqliteParameter(":P0", strName.ToUpper()))
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    If Not rdr.Read() Then Throw New InvalidOperationException("ORA-02289: sequence does not exist: " & strName)
                    lngVal = CLng(rdr(0)) + CLng(rdr(3))
                    ' Only MAXVALUE is checked, so a negative INCREMENT BY runs past MINVALUE
                    ' without the ORA-08004 error Oracle raises.
                    If lngVal > CLng(rdr(2)) Then
                        If CLng(rdr(4)) = 0 Then Throw New InvalidOperationException("ORA-08004: " & strName & ".NEXTVAL exceeds MAXVALUE")
                        lngVal = CLng(rdr(1))
                    End If
                End Using
            End Using
            ' The update runs inside the connection's open transaction, so a rollback undoes this
            ' step, unlike Oracle, where NEXTVAL is never rolled back.
            fncExec(cnn, "UPDATE ORA_SEQ SET VAL = :P0 WHERE NM = :P1", lngVal, strName.ToUpper())
            Return lngVal
        End Function

        ' CREATE SEQUENCE / DROP SEQUENCE なら処理して True
        Friend Function fncSequenceDDL(ByVal strSQL As String, ByVal cnn As OracleConnection) As Boolean
            Dim m As Match = Regex.Match(strSQL, "^\s*DROP\s+SEQUENCE\s+(\w+)\s*$", RO)
            If m.Success Then
                If fncExec(cnn, "DELETE FROM ORA_SEQ WHERE NM = :P0", m.Groups(1).Value.ToUpper()) = 0 Then
                    Throw New InvalidOperationException("ORA-02289: sequence does not exist: " & m.Groups(1).Value)
                End If
                Return True
            End If
            m = Regex.Match(strSQL, "^\s*CREATE\s+SEQUENCE\s+(\w+)(.*)$", RO)
            If Not m.Success Then Return False
            Dim strOpt As String = m.Groups(2).Value
            Dim lngMin As Long = fncOption(strOpt, "MINVALUE", 1)
            Dim lngInc As Long = fncOption(strOpt, "INCREMENT\s+BY", 1)
            Dim lngStart As Long = fncOption(strOpt, "START\s+WITH", lngMin)
            ' 既にあれば主キー違反（Oracle の ORA-00955 と同じく失敗）
            fncExec(cnn, "INSERT INTO ORA_SEQ (NM, VAL, MINV, MAXV, INCR, CYC) VALUES (:P0, :P1, :P2, :P3, :P4, :P5)",
                    m.Groups(1).Value.ToUpper(), lngStart - lngInc, lngMin, fncOption(strOpt, "MAXVALUE", 999999999999999999L),
                    lngInc, If(Regex.IsMatch(strOpt, "\bCYCLE\b", RO), 1, 0))
            Return True
        End Function
        Private Function fncOption(ByVal strOpt As String, ByVal strKey As String, ByVal lngDefault As Long) As Long
            Dim m As Match = Regex.Match(strOpt, "\b" & strKey & "\s+(-?\d+)", RO)
            If m.Success Then Return CLng(m.Groups(1).Value)
            Return lngDefault
        End Function

        ' 結果行を DataTable に（数値は Decimal、文字は String）
        Friend Function fncReadTable(ByVal rdr As SqliteDataReader) As DataTable
            Dim dtb As New DataTable
            Dim lstRows As New List(Of Object())
            Do While rdr.Read()
                Dim objRow(rdr.FieldCount - 1) As Object
                For i As Integer = 0 To rdr.FieldCount - 1
                    objRow(i) = rdr.GetValue(i)
                    If TypeOf objRow(i) Is Long OrElse TypeOf objRow(i) Is Integer OrElse TypeOf objRow(i) Is Double Then objRow(i) = CDec(objRow(i))
                Next
                lstRows.Add(objRow)
            Loop
            For i As Integer = 0 To rdr.FieldCount - 1
                Dim typCol As Type = Nothing
                For Each objRow As Object() In lstRows
                    If objRow(i) Is DBNull.Value Then Continue For
                    If typCol Is Nothing Then
                        typCol = objRow(i).GetType()
                    ElseIf typCol IsNot objRow(i).GetType() Then
                        typCol = GetType(Object)
                    End If
                Next
                If typCol Is Nothing Then
                    Dim strType As String = If(rdr.GetDataTypeName(i), "").ToUpper()
                    typCol = If(strType.Contains("CHAR"), GetType(String), If(strType.Contains("NUM"), GetType(Decimal), GetType(Object)))
                End If
                Dim strName As String = rdr.GetName(i)
                If dtb.Columns.Contains(strName) Then strName &= "_" & i.ToString()
                dtb.Columns.Add(strName, typCol)
            Next
            For Each objRow As Object() In lstRows
                dtb.Rows.Add(objRow)
            Next
            Return dtb
        End Function
    End Module
End Namespace
