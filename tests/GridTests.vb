Option Strict Off
Option Explicit On

''' <summary>
''' 明細グリッド mrsMEISAI に店員がキーで入力したとき、frmMT0322 のハンドラ（LeaveCell・CellNotify）を通って明細と合計が動くこと。
''' </summary>
Public Class GridTests
    Inherits FormTest

    Public Sub New()
        ' 新規伝票: 仕入先 1 を入れて伝票番号で Enter（空白は自動採番）→ 明細の "*" 行へ
        mfrm.txtSiire.Text = "1"
        fncCall("txtSiire_Validated", mfrm.txtSiire, EventArgs.Empty)
        fncCall("txtDenp_KeyDown", mfrm.txtDenp, New KeyEventArgs(Keys.Enter))
        Assert.Equal(1, mfrm.mrsMEISAI.MaxMRows)
    End Sub

    <Fact>
    Public Sub 登録にないカラーでは取り消されてセルに留まる()
        With mfrm.mrsMEISAI
            .ActiveCellKey = "COLOR"
            subGridKey("9", Keys.Enter)
            Assert.Equal("COLOR", .ActiveCellKey)
            subGridKey("   2 : ブラック", Keys.Enter)
            Assert.Equal("SIZE", .ActiveCellKey)
            Assert.Equal(2, gudtMeisai(1).intCOLONO)
        End With
    End Sub

    <Fact>
    Public Sub JANと数量で商品マスタから明細と合計が出て_取消をチェックすると行が合計から外れる()
        With mfrm.mrsMEISAI
            Assert.Equal("JAN", .ActiveCellKey)
            subGridKey("4901234567894", Keys.Enter)
            Assert.Equal("コットンシャツ", .Item(0, "JAN_NM").Text)
            Assert.Equal(1500D, .Item(0, "DKIN").Value)
            Assert.Equal("KOSU", .ActiveCellKey)        '商品が決まると数量へ

            subGridKey("2", Keys.Enter)
            Assert.Equal(3000D, .Item(0, "DKEI").Value)
            Assert.Equal("2", mfrm.lblTkosu.Text)
            Assert.Equal("3,000", mfrm.lblTDkei.Text)
            Assert.Equal(2, .MaxMRows)                  '次の星行
            Assert.Equal("1", .RowHeaders(0, 0, 0).Caption)
            Assert.Equal("*", .RowHeaders(1, 0, 0).Caption)

            .ActiveMRowIndex = 0
            .ActiveCellKey = "chkDelete"
            subGridKey(Nothing, Keys.Space)
            Assert.Equal(1, .Item(0, "chkDelete").Value)
            Assert.Equal("0", mfrm.lblTkosu.Text)
            subGridKey(Nothing, Keys.Space)
            Assert.Equal("2", mfrm.lblTkosu.Text)
        End With
    End Sub
End Class
