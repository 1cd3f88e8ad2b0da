Option Strict Off
Option Explicit On
Imports System.Data.OracleClient

''' <summary>
''' 共通ツール（数値変換・端数処理・バイト長・税額・JAN/全角チェック）
''' </summary>
Module modMyTool
    '端数処理区分（SYSTM.HASU・SIIRE.TAXCOMP・その他名 999/76 の値）
    Public Const C_端数_切捨 As Integer = 0
    ''' <summary>
    ''' fncRound treats any mode other than 四捨五入 and 切上, including unknown values, as 切捨.
    ''' </summary>
    Public Const C_端数_四捨五入 As Integer = 1
    Public Const C_端数_切上 As Integer = 2

    ''' <summary>
    ''' Used only for byte counts: full-width characters count 2 bytes, ASCII and half-width kana 1.
    ''' </summary>
    Private ReadOnly mencSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>"/" "," 区切りの数字を Integer に（"2026/12/15" → 20261215, "1,234" → 1234）。数字でなければ 0</summary>
    Public Function fncCheck_CInt(ByVal strValue As String) As Integer
        Dim lngValue As Long = fncCheck_CLng(strValue)
        ' A value that fits Long but not Integer gives 0 instead of an overflow, e.g.
        ' "3,000,000,000" → 0.
        If lngValue > Integer.MaxValue Or lngValue < Integer.MinValue Then Return 0
        Return CInt(lngValue)
    End Function

    ''' <summary>fncCheck_CInt の Long 版</summary>
    Public Function fncCheck_CLng(ByVal strValue As String) As Long
        Dim decValue As Decimal
        ' Slashes and commas are removed wherever they appear, so "1/2" becomes "12".
        ' Decimal.TryParse then follows the current culture.
        strValue = ("" & strValue).Replace("/", "").Replace(",", "").Trim
        If Not Decimal.TryParse(strValue, decValue) Then Return 0
        ' Checked before CLng so a value beyond Long returns 0 instead of throwing
        ' OverflowException.
        If decValue > Long.MaxValue Or decValue < Long.MinValue Then Return 0
        ' CLng rounds a fraction to even: "12.5" → 12, "13.5" → 14.
        Return CLng(decValue)
    End Function

    ''' <summary>小数 intDigits 桁で端数処理（0:切捨 1:四捨五入 2:切上、負数は絶対値で処理）</summary>
    Public Function fncRound(ByVal decValue As Decimal, ByVal intDigits As Integer, ByVal intMode As Integer) As Decimal
        ' 10 ^ intDigits is computed as Double. For example, 2 digits gives scale 100, so 1.234
        ' becomes 123.4 before rounding, and 0 digits gives scale 1.
        Dim decScale As Decimal = CDec(10 ^ intDigits)
        ' Rounding works on the absolute value, so results mirror around zero. -12.5 with 四捨五入
        ' gives -13, and -12.1 with 切上 gives -13, not -12.
        Dim decAbs As Decimal = Math.Abs(decValue) * decScale

        Select Case intMode
            Case C_端数_四捨五入
                decAbs = Math.Round(decAbs, MidpointRounding.AwayFromZero)
            Case C_端数_切上
                decAbs = Math.Ceiling(decAbs)
            Case Else
                decAbs = Math.Truncate(decAbs)
        End Select
        ' Sign of 0 is 0, so a zero input returns 0 in every mode.
        Return Math.Sign(decValue) * decAbs / decScale
    End Function

    ''' <summary>Shift-JIS で intBytes バイト以内に切り詰める（全角の途中では切らない）</summary>
    Public Function fncTrimByteSize(ByVal strValue As String, ByVal intBytes As Integer) As String
        If strValue Is Nothing Then Return ""
        Dim intLen As Integer = strValue.Length
        ' Characters are dropped one at a time from the end until the Shift-JIS size fits. "ABあ"
        ' is 4 bytes, so a limit of 3 returns "AB"; a limit of 0 or less returns "".
        Do While intLen > 0 AndAlso mencSJIS.GetByteCount(strValue.Substring(0, intLen)) > intBytes
            intLen -= 1
        Loop
        Return strValue.Substring(0, intLen)
    End Function

    ''' <summary>税込額：部門の税区分（BUMON.SIRTAX、部門が無い時は 0）で TAXMF の日付時点の税率を掛ける</summary>
    Public Function fncGet税込額(ByVal decAmount As Decimal, ByVal intHasu As Integer, ByVal intBUMON As Integer, ByVal intDate As Integer) As Decimal
        ' Example: 1001 at 8% is 1081.08, which 切捨 turns into 1081 and 切上 into 1082.
        Return fncRound(decAmount * (100 + fncGet税率(intBUMON, intDate)) / 100, 0, intHasu)
    End Function

    ''' <summary>税抜額：fncGet税込額 の逆</summary>
    Public Function fncGet税抜額(ByVal decAmount As Decimal, ByVal intHasu As Integer, ByVal intBUMON As Integer, ByVal intDate As Integer) As Decimal
        ' Both directions round to whole units, so a result may not convert back to its start.
        ' 1081 at 8% is 1000.925..., giving 1000 with 切捨 but 1001 with 四捨五入.
        Return fncRound(decAmount * 100 / (100 + fncGet税率(intBUMON, intDate)), 0, intHasu)
    End Function

    ''' <summary>税率（%）：TAXMF の CD = 部門の税区分、SDATE が intDate 以前で最新の RITU。無ければ 0</summary>
    Private Function fncGet税率(ByVal intBUMON As Integer, ByVal intDate As Integer) As Decimal
        Dim strSQL As String
        Dim selMyCommand As New OracleCommand
        Dim objRITU As Object = Nothing

        strSQL = "SELECT RITU FROM TAXMF"
        strSQL = strSQL & " WHERE KAISYA = :KAISYA"
        ' NVL makes a department that is not found fall back to tax class 0.
        strSQL = strSQL & "   AND CD = NVL((SELECT SIRTAX FROM BUMON WHERE KAISYA = :KAISYA AND CD = :BUMON), 0)"
        strSQL = strSQL & "   AND SDATE <= :SDATE"
        ' ExecuteScalar reads only the first row, so the descending order picks the latest SDATE
        ' on or before intDate, compared as numbers.
        strSQL = strSQL & " ORDER BY SDATE DESC"
        Try
            With selMyCommand
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
                .Parameters.AddWithValue("KAISYA", gintIni会社)
                .Parameters.AddWithValue("BUMON", intBUMON)
                .Parameters.AddWithValue("SDATE", intDate)
                objRITU = .ExecuteScalar()
            End With
        Catch ex As Exception
            Call gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
        End Try
        ' A query error or no matching row gives 0%, so the tax functions then only round the
        ' amount.
        If objRITU Is Nothing OrElse IsDBNull(objRITU) Then Return 0
        Return CDec(objRITU)
    End Function

    ''' <summary>JAN 入力チェック：数字 1～13 桁なら桁数、違えば -1（blnNoMsg = False の時はメッセージ）</summary>
    Public Function fncCheckJAN_Tool(ByVal strJAN As String, ByVal blnNoMsg As Boolean) As Integer
        strJAN = ("" & strJAN).Trim
        ' The value is trimmed first and only ASCII digits match. " 4901234 " returns 7, while
        ' full-width digits or 14 digits return -1.
        If strJAN.Length > 0 And strJAN.Length <= 13 And System.Text.RegularExpressions.Regex.IsMatch(strJAN, "^[0-9]+$") Then
            Return strJAN.Length
        End If
        If Not blnNoMsg Then MessageBox.Show("JANコードは数字13桁以内で入力して下さい。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Return -1
    End Function

    ''' <summary>全角文字（Shift-JIS で 2 バイトの文字）があれば False</summary>
    Public Function fncCheck_2ByteStr(ByVal strValue As String) As Boolean
        strValue = "" & strValue
        ' Passes only when every character encodes to one byte; an empty string returns True.
        Return mencSJIS.GetByteCount(strValue) = strValue.Length
    End Function

    ''' <summary>画面定義のプリンタが有ればその名前、無ければ印刷に使われる通常使うプリンタの名前（それも無ければその旨）</summary>
    Public Function fncCheckPrinter(ByVal strPrinterName As String) As String
        For Each strName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            ' The name must match an InstalledPrinters entry exactly.
            If strName = strPrinterName Then Return strPrinterName
        Next
        ' A new PrinterSettings starts on the default printer, so its PrinterName is what printing
        ' uses when strPrinterName is not installed.
        Dim strDefault As String = New System.Drawing.Printing.PrinterSettings().PrinterName
        If strDefault = "" Then Return "プリンタがありません"
        Return strDefault
    End Function
End Module
