Imports System.Data.OracleClient

''' <summary>
''' The database foundation through modMT0322's own functions: the Oracle stand-in (outer joins, ROWNUM, sequences),
''' an unreadable common settings file at the start, the system master and parameters read by fncInitDB, new JANs and the set expansion.
''' </summary>
Public Class DatabaseTests
    Inherits FormTest

    ''' <summary>
    ''' Validates an EAN-13 check digit: the first twelve digits are weighted 1, 3, 1, 3 from the
    ''' left, and the check is (10 - sum mod 10) mod 10. For 4901234567894 the sum is 126, 126 mod
    ''' 10 = 6, and 10 - 6 = 4, which matches the last digit.
    ''' </summary>
    Private Shared Function fncCheckDigitOK(lngJAN As Long) As Boolean
        Dim str As String = lngJAN.ToString()
        Dim intSum As Integer = 0
        For i As Integer = 0 To 11
            intSum += CInt(str(i).ToString()) * If(i Mod 2 = 0, 1, 3)
        Next
        Return str.Length = 13 AndAlso (10 - intSum Mod 10) Mod 10 = CInt(str(12).ToString())
    End Function

    <Fact>
    Public Sub fncInitDBはシステムマスターとその他名の設定を読む()
        Assert.Equal("サンプル商事", gstrCompany)
        Assert.Equal(20250331, gintLockDate)
        ' no subcode 179: both lock checks stay on
        Assert.True(gblnEnableLockDate_SDate And gblnEnableLockDate_DDate)
        ' With this subcode 179 row (0, 1), the next fncInitDB turns off only the S_DATE lock
        ' check and leaves the DDATE check on.
        TestEnv.Insert("SNAME", "KAISYA, MAIN, SUB, VALUE1, VALUE2", 1, 999, 179, 0, 1)
        ' A negative difference limit of -5 is read as 0, while the 500 set by the update below is
        ' kept as is.
        TestEnv.Insert("SNAME", "KAISYA, MAIN, SUB, VALUE1", 1, 999, 301, -5)
        ' fncInitDB returns an empty string on success and the message text on failure, as the
        ' StartsWith check below shows.
        Assert.Equal("", fncInitDB())
        Assert.False(gblnEnableLockDate_SDate)
        Assert.True(gblnEnableLockDate_DDate)
        Assert.Equal(0, gintCheck差額)
        TestEnv.Exec("UPDATE SNAME SET VALUE1 = :VALUE1 WHERE MAIN = :MAIN AND SUB = :SUB", 500, 999, 301)
        Assert.Equal("", fncInitDB())
        Assert.Equal(500, gintCheck差額)
        ' a JAN head that is not two digits stops the start
        TestEnv.Exec("UPDATE SNAME SET VALUE1 = :VALUE1 WHERE MAIN = :MAIN AND SUB = :SUB", 5, 999, 48)
        Assert.StartsWith("ＪＡＮコード作成パラメータ", fncInitDB())
    End Sub
    <Fact>
    Public Sub 印刷SQLはマスターの無い明細を空の名前で残し区分の違う伝票を混ぜない()
        Const COLS As String = "KAISYA, S_DATE, TENPO, KUBN, SIIRE, SEQ, DDATE, DENP"
        For intKUBN As Integer = 1 To 2
            TestEnv.Insert("SITZT", COLS & ", DENPR, TNMTNO", 1, 20260701, 1, intKUBN, 1, 5, 20260701, 100, 1, 1)
        Next
        ' line 1: product, department and staff missing; line 2: all three there; a line of the kind-2 slip
        TestEnv.Insert("SITZM", COLS & ", GYO, JAN, BUMON, TANTO", 1, 20260701, 1, 1, 1, 5, 20260701, 100, 1, 4999999999993, 99, 99)
        TestEnv.Insert("SITZM", COLS & ", GYO, JAN, BUMON, TANTO", 1, 20260701, 1, 1, 1, 5, 20260701, 100, 2, 4901234567894, 10, 1)
        TestEnv.Insert("SITZM", COLS & ", GYO, JAN, BUMON, TANTO", 1, 20260701, 1, 2, 1, 5, 20260701, 100, 1, 4901234567894, 10, 1)
        Dim dtb As New DataTable
        dtb.Load(New OracleCommand(fncMakePrintSQL(1), gobjCommDB.mcnnMate).ExecuteReader())
        ' The three rows come in kind order: both lines of the kind-1 slip, then the kind-2 line,
        ' so lines are never merged across kinds.
        Assert.Equal({1, 1, 2}, dtb.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("KUBN"))).ToArray())
        ' The line with no master row for its JAN, department or staff still appears, and each of
        ' those names is a single space rather than null.
        Assert.Equal({" ", " ", " "}, {dtb.Rows(0)("JAN_NM"), dtb.Rows(0)("BUMON_NM"), dtb.Rows(0)("TANTO_NM")})
        Assert.Equal({"コットンシャツ", "婦人服", "山田　太郎", "本店", "東京衣料"},
                     {dtb.Rows(1)("JAN_NM"), dtb.Rows(1)("BUMON_NM"), dtb.Rows(1)("TANTO_NM"), dtb.Rows(1)("TENPO_NM"), dtb.Rows(1)("SIIRE_NM")})
    End Sub

    ''' <summary>
    ''' Two NEXTVAL calls leave 2, so the sequence starts at 1 here; after ResetLabelSEQ_999 the
    ''' next value is 1 again.
    ''' </summary>
    <Fact>
    Public Sub ResetLabelSEQ_999でラベル順序は1から始まる()
        gobjCommDB.pfcGetLabelSEQ_999()
        gobjCommDB.pfcGetLabelSEQ_999()
        Assert.Equal(2, gobjCommDB.mintLabelSEQ_999)
        Assert.True(ResetLabelSEQ_999())
        gobjCommDB.pfcGetLabelSEQ_999()
        Assert.Equal(1, gobjCommDB.mintLabelSEQ_999)
    End Sub

    <Fact>
    Public Sub fncGetNewJANは商品にない13桁のJANを作る()
        ' head 21 (SNAME 999/48); sequence 1 gives 2100000000012, which SYOHN already holds (another store)
        TestEnv.Insert("SYOHN", "KAISYA, TENPO, CD", 1, 9, 2100000000012)
        ' Sequence 1 gives 21, 0000000001 and check digit 2, which store 9 already holds, so
        ' sequence 2 is used instead: the weighted sum is 11 and the check digit 9. Codes that are
        ' taken are skipped whatever their store.
        Assert.Equal(2100000000029, fncGetNewJAN())
        ' type 1: head + supplier 005 + month 07 + 40 + sequence 00003
        gintJan1Type = 1
        gobjSITZ.mudtKey.intSIIRE = 5
        gobjSITZ.mudtKey.intDDATE = 20260715
        Dim lngJAN As Long = fncGetNewJAN()
        ' The prefix reads 21, 005, 47, 00003: 47 is 40 plus month 7, and the sequence is 3
        ' because the first call used 1 and 2.
        Assert.StartsWith("210054700003", lngJAN.ToString())
        Assert.True(fncCheckDigitOK(lngJAN))
    End Sub

    <Fact>
    Public Sub fncGetSameDataJANは四つの単価が全て合う商品だけを返す()
        Dim udtM As New clsSITZ.ClsSITZ.Data_M With {.intMAKER = 1, .strHINBAN = "CS-100", .intBUMON = 10, .strCOLONAME = "ホワイト",
            .strSIZENAME = "Ｍ", .decUKIN = 3900, .decDKIN = 1500, .decUKINS = 4290, .decDKINS = 1650}
        ' The seed product matches all four prices. Raising only DKINS by 1 gives 0, the value for
        ' no match.
        Assert.Equal(4901234567894, fncGetSameDataJAN(udtM, 1))
        udtM.decDKINS = 1651
        Assert.Equal(0L, fncGetSameDataJAN(udtM, 1))
    End Sub

    <Fact>
    Public Sub セット商品は構成品に展開され構成品が無ければ止まる()
        Const SET_JAN As Long = 2100000000999
        Assert.Equal("セットマスターにバラ商品の登録がありません。", fncCheck_Bara(1, SET_JAN))
        TestEnv.Insert("SETMF", "KAISYA, TENPO, CD, GYO, JAN, KOSU, DKIN", 1, 1, SET_JAN, 1, 4901234567894, 2, 1500)
        TestEnv.Insert("SETMF", "KAISYA, TENPO, CD, GYO, JAN, KOSU, DKIN", 1, 1, SET_JAN, 2, 4901234567900, 1, 2500)
        Assert.Equal("", fncCheck_Bara(1, SET_JAN))
        Dim udtSet As New clsSITZ.ClsSITZ.Data_M With {.intLine = 1, .lngJAN = SET_JAN, .decKOSU = 3}
        Dim lstBara As New List(Of clsSITZ.ClsSITZ.Data_M)
        ' fncAdd仕入バラ returns the number of component lines it added, 2 here, and -1 when a
        ' component is missing from SYOHN.
        Assert.Equal(2, fncAdd仕入バラ(udtSet, lstBara, 1))
        ' Quantities multiply by the set count: 2 per set × 3 sets = 6, and the cost total is 6 ×
        ' DKIN 1500 = 9000.
        Assert.Equal(6D, lstBara(0).decKOSU)
        Assert.Equal(9000D, lstBara(0).decDKEI)
        Assert.Equal(4901234567900, lstBara(1).lngJAN)
        Assert.Equal(3D, lstBara(1).decKOSU)
        ' a component missing from SYOHN
        TestEnv.Insert("SETMF", "KAISYA, TENPO, CD, GYO, JAN, KOSU", 1, 1, SET_JAN, 3, 4999999999993, 1)
        Assert.Equal("商品マスターに該当バラ商品の登録がありません。", fncCheck_Bara(1, SET_JAN))
        Assert.Equal(-1, fncAdd仕入バラ(udtSet, New List(Of clsSITZ.ClsSITZ.Data_M), 1))
    End Sub

    <Fact>
    Public Sub 設定が読めなければ開始しない()
        IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "INI", "共通設定.xml"), "<broken")
        ' The truncated XML cannot be read, so fncStartMain returns False and reports exactly one
        ' message.
        Assert.False(fncStartMain())
        Assert.Single(mlstMsg)
    End Sub
End Class
