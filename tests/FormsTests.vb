Option Strict Off
Option Explicit On
Imports GrapeCity.Win.ElTabelle

''' <summary>
''' 明細から開くダイアログ（frmCM・frmLabelList・frmJanList）で選んだ値が、frmMT0322 の呼出し側を通って明細に入ること。
''' </summary>
Public Class FormsTests
    Inherits FormTest

    '明細 1 行目のセル strKey へ
    Private Sub subCell(strKey As String)
        ' One detail row must exist for ActiveCellKey to place the cell in row 0.
        mfrm.mrsMEISAI.MaxMRows = 1
        mfrm.mrsMEISAI.ActiveCellKey = strKey
    End Sub

    <Fact>
    Public Sub コメントボタンで選んだコメントが明細に入る()
        subCell("CM")
        subAnswer(Of frmCM)(Sub(frm)
                                frm.txtCM1.Text = "5"
                                frm.AcceptButton.PerformClick()
                            End Sub)
        ' This raises the grid's ButtonClick notification directly, as a click on the comment
        ' cell's button would.
        fncCall("mrsMEISAI_CellNotify", mfrm.mrsMEISAI, New MCellNotifyEventArgs With {.Name = CellNotifyEvents.ButtonClick})
        Assert.Equal(5, gudtMeisai(1).intCM1)
    End Sub

    <Fact>
    Public Sub ラベル一覧で選んだレイアウト番号がTAGに入る()
        subCell("TAG")
        subAnswer(Of frmLabelList)(Sub(frm)
                                       Dim lst As ListBox = frm.Controls.OfType(Of ListBox).First
                                       ' FindString matches the first item that begins with the
                                       ' text, so the padded "  3" selects layout 3.
                                       lst.SelectedIndex = lst.FindString("  3")
                                       frm.AcceptButton.PerformClick()
                                   End Sub)
        ' fncShowMaster returns the chosen layout number and also writes it into the TAG cell as
        ' text.
        Assert.Equal(3, fncCall("fncShowMaster", False))
        Assert.Equal("3", mfrm.mrsMEISAI.Item(0, "TAG").Text)
    End Sub

    <Fact>
    Public Sub 同一品番一覧で選んだ商品が明細に入る()
        ' This product has the same maker and HINBAN as the seed product but a cost price of 1800.
        ' The seed item costs 1500, so in cost-price order this one is second.
        TestEnv.Insert("SYOHN", "KAISYA, TENPO, CD, NM, MAKER, BUMON, SIIRE, TEIKA, DKIN, UKIN, HINBAN, COLOR, SSIZE",
                       1, 1, 4901234567917, "コットンシャツ", 1, 10, 1, 3900, 1800, 3900, "CS-100", "ブラック", "Ｌ")
        mfrm.txtTenpo.Text = "1"
        mfrm.txtSiire.Text = "1"
        subCell("HINBAN")
        ' The maker is set on the line so that the HINBAN lookup finds the products of maker 1.
        gudtMeisai(1).intMAKER = 1
        mfrm.mrsMEISAI.ActiveCell.Text = "CS-100"
        subAnswer(Of frmJanList)(Sub(frm)
                                     Dim lvw As ListView = frm.Controls.OfType(Of ListView).First
                                     lvw.Items(1).Selected = True       '原単価順の2件目
                                     frm.AcceptButton.PerformClick()
                                 End Sub)
        fncCall("fncShowMaster", False)
        Assert.Equal(4901234567917, gudtMeisai(1).lngJAN)
    End Sub
End Class
