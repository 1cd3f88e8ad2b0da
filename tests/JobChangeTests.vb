Option Strict Off
Option Explicit On
Imports System.Reflection

''' <summary>
''' 仕事 4〜7（変更・削除・印刷・印刷対象の解除）を店員の操作どおりに：F キーは CntFP.cntFkey_Down_Chk、
''' 伝票番号は Enter、明細はグリッドの入力 TextBox へのキー。結果はデータベース（SITZT/SITZM）で見る。
''' </summary>
Public Class JobChangeTests
    Inherits FormTest

    '仕入先 1・伝票番号 intDenp を入れて Enter
    Private Sub subEnterDenp(intDenp As Integer)
        mfrm.txtSiire.Text = "1"
        fncCall("txtSiire_Validated", mfrm.txtSiire, EventArgs.Empty)
        mfrm.txtDenp.Text = intDenp.ToString
        fncCall("txtDenp_KeyDown", mfrm.txtDenp, New KeyEventArgs(Keys.Enter))
    End Sub

    '新規（起動時のモード）で seed の商品 2 個、伝票印刷ありの伝票を F12 で登録（タグ番号なしの問いには「いいえ」）
    Private Sub subSave(intDenp As Integer)
        subEnterDenp(intDenp)
        subGridKey("4901234567894", Keys.Enter)
        subGridKey("2", Keys.Enter)
        mfrm.chkPrint.Checked = True
        mdlgMsgAnswer = DialogResult.No
        mfrm.CntFP.cntFkey_Down_Chk(12)
        Assert.Equal({"1行目のタグ番号の入力がありません。 中止しますか？"}, mlstMsg)
        mlstMsg.Clear()
        mdlgMsgAnswer = DialogResult.Cancel
        Assert.Equal("2/1", CStr(TestEnv.Scalar(C_SITZT & intDenp)))
    End Sub

    Private Const C_SITZT As String = "SELECT TKOSU || '/' || DENPR FROM SITZT WHERE DELDATE = 0 AND DENP = "

    <Fact>
    Public Sub 変更_F7で読んだ伝票の数量を直すとF12で同じSEQのまま置き換わる()
        subSave(101)
        Dim lngSEQ As Long = CLng(TestEnv.Scalar("SELECT SEQ FROM SITZT WHERE DENP = 101"))
        mfrm.CntFP.cntFkey_Down_Chk(7)
        subEnterDenp(101)
        Assert.Equal(4901234567894L, CLng(mfrm.mrsMEISAI.Item(0, "JAN").Value))
        mfrm.mrsMEISAI.ActiveMRowIndex = 0
        mfrm.mrsMEISAI.ActiveCellKey = "KOSU"
        subGridKey("5", Keys.Enter)
        mfrm.CntFP.cntFkey_Down_Chk(12)
        Assert.Empty(mlstMsg)
        Assert.Equal("5/1", CStr(TestEnv.Scalar(C_SITZT & "101")))
        Assert.Equal(lngSEQ & "/5/7500", CStr(TestEnv.Scalar("SELECT SEQ || '/' || KOSU || '/' || DKEI FROM SITZM WHERE DENP = 101 AND GYO = 1")))
        Assert.Equal(1L, CLng(TestEnv.Scalar("SELECT COUNT(*) FROM SITZT WHERE DENP = 101")))
    End Sub

    <Fact>
    Public Sub 削除_F8で読んだ伝票はF12で削除され数えられない()
        subSave(102)
        mfrm.CntFP.cntFkey_Down_Chk(8)
        subEnterDenp(102)
        Assert.Equal(2D, CDec(mfrm.mrsMEISAI.Item(0, "KOSU").Value))
        mfrm.CntFP.cntFkey_Down_Chk(12)
        Assert.Empty(mlstMsg)
        Assert.NotEqual(0L, CLng(TestEnv.Scalar("SELECT DELDATE FROM SITZT WHERE DENP = 102")))
        mfrm.txtSiire.Text = "1" : mfrm.txtDenp.Text = "102"
        Assert.Equal(0, fncCall("fncGetDenpCount", True))
    End Sub

    <Fact>
    Public Sub 印刷_新規のF9で印刷待ちの伝票がプレビューに出て印刷すると対象外になる()
        subSave(103)
        Dim intPages As Integer = -1
        subAnswer(Of frmView)(Sub(frm)
                                  intPages = frm.Viewer1.Document.Pages.Count
                                  frm.DialogResult = DialogResult.Yes
                              End Sub)
        mfrm.CntFP.cntFkey_Down_Chk(9)
        Assert.Empty(mlstMsg)
        Assert.Equal(1, intPages)
        Assert.Equal("2/0", CStr(TestEnv.Scalar(C_SITZT & "103")))
    End Sub

    <Fact>
    Public Sub 印刷対象解除_F15の確認にはいで印刷待ちが外れる()
        subSave(104)
        mdlgMsgAnswer = DialogResult.Yes
        mfrm.CntFP.cntFkey_Down_Chk(15)
        Assert.Single(mlstMsg)
        Assert.Equal("2/0", CStr(TestEnv.Scalar(C_SITZT & "104")))
    End Sub
End Class
