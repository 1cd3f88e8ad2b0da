Option Strict Off
Option Explicit On

''' <summary>
''' 明細グリッド mrsMEISAI に店員がキーで入力したとき、frmMT0322 のハンドラ（LeaveCell・CellNotify）を通って明細と合計が動くこと。
''' </summary>
Public Class GridTests
    Inherits FormTest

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
            subType(mfrm.mrsMEISAI, "   2 : ブラック")
            Assert.Equal("SIZE", .ActiveCellKey)
            Assert.Equal(2, gudtMeisai(1).intCOLONO)
        End With
    End Sub

    <Fact>
    Public Sub 取消をチェックすると行が合計から外れ_外すと戻る()
        With mfrm.mrsMEISAI
            subType(mfrm.mrsMEISAI, "4901234567894")
            subType(mfrm.mrsMEISAI, "2")
            Assert.Equal("2", mfrm.lblTkosu.Text)

            .ActiveMRowIndex = 0
            .ActiveCellKey = "chkDelete"
            subType(mfrm.mrsMEISAI, Nothing, Keys.Space)
            Assert.Equal(1, .Item(0, "chkDelete").Value)
            Assert.Equal("0", mfrm.lblTkosu.Text)
            subType(mfrm.mrsMEISAI, Nothing, Keys.Space)
            Assert.Equal("2", mfrm.lblTkosu.Text)
        End With
    End Sub
End Class
