Option Strict Off
Option Explicit On

''' <summary>
''' 明細グリッド mrsMEISAI に店員がキーで入力したとき、frmMT0322 のハンドラ（LeaveCell・CellNotify）を通って明細と合計が動くこと。
''' </summary>
Public Class GridTests
    Inherits FormTest

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts on the single "*" row of a
    ''' new slip for supplier 1.
    ''' </summary>
    Public Sub New()
        ' 新規伝票: 仕入先 1 を入れて伝票番号で Enter（空白は自動採番）→ 明細の "*" 行へ
        subHead()
        Assert.Equal(1, mfrm.mrsMEISAI.MaxMRows)
    End Sub

    <Fact>
    Public Sub 登録にないカラーでは取り消されてセルに留まる()
        With mfrm.mrsMEISAI
            .ActiveCellKey = "COLOR"
            subType(mfrm.mrsMEISAI, "9")
            Assert.Equal("COLOR", .ActiveCellKey)
            ' The color is accepted from the list text, number 2 is stored for the line, and the
            ' cursor moves on to SIZE.
            subType(mfrm.mrsMEISAI, "   2 : ブラック")
            Assert.Equal("SIZE", .ActiveCellKey)
            Assert.Equal(2, gudtMeisai(1).intCOLONO)
        End With
    End Sub

    <Fact>
    Public Sub 部門が未登録の税区分9の品番は入れ直しても取り消される()
        TestEnv.Insert("SYOHN", "KAISYA, TENPO, CD, NM, MAKER, BUMON, SIRTAX, SIIRE, HINBAN", 1, 1, 4901234567917, "旧商品", 1, 99, 9, 1, "OLD-9")
        With mfrm.mrsMEISAI
            subType(mfrm.mrsMEISAI, "0")                'JAN なし・メーカー 1
            subType(mfrm.mrsMEISAI, "1")
            ' Each retry adds exactly one message, so the count rises from 1 to 2. The same HINBAN
            ' is rejected again the second time rather than accepted.
            For Each intCount As Integer In {1, 2}
                subType(mfrm.mrsMEISAI, "OLD-9")
                Assert.Equal(intCount, mlstMsg.Count)
                Assert.Equal("該当の部門コードの登録がありません。", mlstMsg.Last)
                Assert.Equal("HINBAN", .ActiveCellKey)
            Next
        End With
    End Sub

    <Fact>
    Public Sub JANの行は商品の品種区分を持ち_運送費が空でも合計して登録する()
        TestEnv.Exec("UPDATE SYOHN SET KIKAKCD2 = :KIKAKCD2, HINKUBN2 = :HINKUBN2 WHERE CD = :CD", 5, 7, 4901234567894)
        subType(mfrm.mrsMEISAI, "4901234567894")
        subType(mfrm.mrsMEISAI, "2")
        Assert.Equal(7, gudtMeisai(1).intHINKUBN2)

        '運送費を消したまま F12
        mfrm.txtUnsou.Focus()
        mfrm.txtUnsou.Text = ""
        ' Answering No to the tag question lets the save go on.
        mdlgMsgAnswer = DialogResult.No                 'タグ番号の問い
        subKey(Keys.F12)
        Assert.Equal(0, mfrm.mrsMEISAI.MaxMRows)
        ' The slip is found by its total of 3000 (2 × 1500); the blanked freight field is stored
        ' as 0.
        Assert.Equal(0D, TestEnv.Scalar("SELECT SORYO FROM SITZT WHERE TDKEIN = :TDKEIN", 3000))
    End Sub

    <Fact>
    Public Sub 取消をチェックすると行が合計から外れ_外すと戻る()
        With mfrm.mrsMEISAI
            subType(mfrm.mrsMEISAI, "4901234567894")
            subType(mfrm.mrsMEISAI, "2")
            Assert.Equal("2", mfrm.lblTkosu.Text)

            .ActiveMRowIndex = 0
            .ActiveCellKey = "chkDelete"
            ' Space toggles the check box. A value of 1 drops the row from the total count, and a
            ' second Space puts it back.
            subType(mfrm.mrsMEISAI, Nothing, Keys.Space)
            Assert.Equal(1, .Item(0, "chkDelete").Value)
            Assert.Equal("0", mfrm.lblTkosu.Text)
            subType(mfrm.mrsMEISAI, Nothing, Keys.Space)
            Assert.Equal("2", mfrm.lblTkosu.Text)
        End With
    End Sub
End Class
