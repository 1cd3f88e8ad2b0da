Option Strict Off
Option Explicit On

''' <summary>
''' 仕入伝票の取消行、見出しキーを変えた変更、削除で戻る発注明細を、frmMT0322 の読込（fncGet_1仕入伝票 / fncGet_1発注伝票）と
''' F12 の fnc実行処理（fncMake仕入Data と gobjSITZ の呼出し）で確かめる。
''' </summary>
Public Class SlipTests
    Inherits FormTest

    Public Sub New()
        ' The base constructor has already opened the window by the time this flag is set.
        gblnUpdateHedda = True
    End Sub

    '見出し（店舗・仕入先・担当 1、区分 1）
    Private Sub subSetHead(intDenp As Integer)
        With mfrm
            .cboKUBUN.SelectedIndex = 0
            .txtTenpo.Text = "1" : .txtSiire.Text = "1" : .txtTanto.Text = "1"
            .txtSDate.Text = "2026/01/10" : .txtDDate.Text = "2026/01/09" : .txtDenp.Text = intDenp.ToString
        End With
    End Sub

    '新規伝票：個数ごとに seed の商品 1 行（下代 1500）、intDelete 行目は取消
    Private Sub subNew(intDenp As Integer, intDelete As Integer, ParamArray decKOSU() As Decimal)
        genmMode = 処理Mode.新規
        subSetHead(intDenp)
        ' Slot 0 is left unused because lines start at 1, and the extra slots stay empty.
        ReDim gudtMeisai(decKOSU.Length + 5) : ReDim gudtIniValue(decKOSU.Length + 5)
        For i As Integer = 1 To decKOSU.Length
            With gudtMeisai(i)
                .intLine = i : .lngJAN = 4901234567894 : .intMAKER = 1 : .intBUMON = 10 : .strNAME = "コットンシャツ"
                ' The line amount is the unit cost times the quantity, for example 5 × 1500 =
                ' 7500.
                .decKOSU = decKOSU(i - 1) : .decDKIN = 1500 : .decDKINN = 1500 : .decDKEI = 1500 * .decKOSU : .decDKEIN = .decDKEI
                .intchkDelete = If(i = intDelete, 1, 0)
            End With
        Next
        ' One more row than the number of lines entered.
        mfrm.mrsMEISAI.MaxMRows = decKOSU.Length + 1
        ' On failure, the collected message box texts become the assert message.
        Assert.True(fncCall("fnc実行処理", 処理Mode.新規), String.Join("/", mlstMsg))
    End Sub

    '伝票番号で読んで画面へ（変更・削除）
    Private Sub subLoad(enmMode As 処理Mode, intDenp As Integer)
        genmMode = enmMode
        subSetHead(intDenp)
        Assert.True(fncCall("fncGet_1仕入伝票", True), String.Join("/", mlstMsg))
        fncCall("sub表示_1仕入伝票")
    End Sub

    Private Function fncRun(enmMode As 処理Mode) As Boolean
        Return fncCall("fnc実行処理", enmMode)
    End Function

    '発注 77（seed の商品を 5 個）から伝票番号 intDenp を登録すると、発注明細は仕入数 5 で完了
    Private Sub subNewFromOrder(intDenp As Integer)
        TestEnv.Insert("HACYT", "KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, TANTO", 1, 20260105, 1, 1, 1, 77, 1)
        TestEnv.Insert("HACYM", "KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, GYO, TANTO, MAKER, BUMON, JAN, KOSU, DKIN, DKINS, UKIN, UKINS",
                       1, 20260105, 1, 1, 1, 77, 1, 1, 1, 10, 4901234567894, 5, 1500, 1650, 3900, 4290)
        genmMode = 処理Mode.新規
        subSetHead(intDenp)
        ' Reading order 77 and showing it fills the detail lines. The header is set again
        ' afterwards so that the slip keeps the values from subSetHead.
        mfrm.txtH_Denp.Text = "77"
        Assert.True(fncCall("fncGet_1発注伝票", 0), String.Join("/", mlstMsg))
        fncCall("subDisp_1発注伝票")
        subSetHead(intDenp)
        Assert.True(fncRun(処理Mode.新規), String.Join("/", mlstMsg))
        ' The received quantity becomes 5, and the end date matches the digits of txtSDate.
        Assert.Equal("5/20260110", CStr(TestEnv.Scalar(C_HACYM, 77, 1)))
    End Sub

    ''' <summary>
    ''' Joins the received quantity and the end date into one string so that a single Scalar checks
    ''' both. DENP and GYO take the values in that order.
    ''' </summary>
    Private Const C_HACYM As String = "SELECT SIKOSU || '/' || SIENDDATE FROM HACYM WHERE DENP = :DENP AND GYO = :GYO"

    <Fact>
    Public Sub 登録した伝票は取消行を除いて読める()
        subNew(101, 2, 2, 5, 4)
        subLoad(処理Mode.変更, 101)
        Assert.Equal(2, gobjSITZ.mintM_Raed_Max)
        Assert.Equal({2D, 4D}, {gobjSITZ.mudtM(1).decKOSU, gobjSITZ.mudtM(2).decKOSU})
        Assert.Equal(6D, gobjSITZ.mudtT.decTKOSU)
        Assert.Equal(9000D, gobjSITZ.mudtT.decTDKEIN)
    End Sub

    <Fact>
    Public Sub 発注から登録した伝票の見出しキーを変えると旧伝票を消して新しいSEQへ移り_発注明細は新しい数量になる()
        subNewFromOrder(201)
        subLoad(処理Mode.変更, 201)
        Dim intOldSEQ As Integer = gobjSITZ.mudtKey.intSEQ
        ' 4 × 1500 = 6000. Changing the slip number is what changes the header key.
        gudtMeisai(1).decKOSU = 4 : gudtMeisai(1).decDKEI = 6000 : gudtMeisai(1).decDKEIN = 6000
        mfrm.txtDenp.Text = "202"
        Assert.True(fncRun(処理Mode.変更), String.Join("/", mlstMsg))
        ' The header is set back to the old number so it can be counted, and a count of 0 means
        ' the old slip is gone.
        subSetHead(201)
        Assert.Equal(0, fncCall("fncGetDenpCount", True))
        subLoad(処理Mode.変更, 202)
        Assert.NotEqual(intOldSEQ, gobjSITZ.mudtKey.intSEQ)
        Assert.Equal(4D, gobjSITZ.mudtM(1).decKOSU)
        '発注 5 に仕入 4：未完了に戻る
        Assert.Equal("4/0", CStr(TestEnv.Scalar(C_HACYM, 77, 1)))
    End Sub

    <Fact>
    Public Sub 発注から登録した伝票を削除すると発注明細の仕入数と完了日が戻る()
        subNewFromOrder(301)
        subLoad(処理Mode.削除, 301)
        Assert.True(fncRun(処理Mode.削除), String.Join("/", mlstMsg))
        ' Deleting the slip leaves both the received quantity and the end date at 0.
        Assert.Equal("0/0", CStr(TestEnv.Scalar(C_HACYM, 77, 1)))
    End Sub
End Class
