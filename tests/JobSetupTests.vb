Option Strict Off
Option Explicit On
Imports System.Reflection

''' <summary>
''' 仕事 8～10 を担当者の操作どおりに：F17 の画面設定（一覧の編集と登録）、F13（Shift+F1）の担当者変更、日付欄の Home キーのカレンダー。
''' マスタ参照の範囲は DialogTests が見る。
''' </summary>
Public Class JobSetupTests
    Inherits FormTest

    'Shift を押したままファンクションキー（F1～F12 → F13～F24）
    Private Sub subShiftKey(keyData As Keys)
        subKey(Keys.ShiftKey Or Keys.Shift)
        subKey(keyData Or Keys.Shift)
        fncCall("frmMT0322_KeyUp", mfrm, New KeyEventArgs(Keys.ShiftKey))
    End Sub

    'コントロール上でのキー押下（KeyDown イベント）
    Private Sub subCtlKey(ctl As Control, keyData As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {New KeyEventArgs(keyData)})
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub Shift_F5の設定画面で備考のレベルを0にして登録すると備考が消え画面定義に残る()
        Assert.True(mfrm.txtBiko.Visible)
        subAnswer(Of frmMT0322_設定)(Sub(frm)
                                       Dim dgv As DataGridView = frm.Controls.OfType(Of DataGridView).First
                                       dgv.Rows(KeyCtrl.備考 - KeyCtrl.区分).Cells(1).Value = "0"
                                       dgv.Rows(KeyCtrl.備考 - KeyCtrl.区分).Cells(7).Value = "メモ欄"
                                       frm.Controls.OfType(Of Button).First(Function(b) b.Text = "登録").PerformClick()
                                   End Sub)
        subShiftKey(Keys.F5)
        Assert.False(mfrm.txtBiko.Visible)
        Assert.Empty(mlstMsg)

        '項目管理表を戻してから INI\MT0322_仕入入力.xml を読み直す
        gudt項目(KeyCtrl.備考).intLevel = 1
        gudt項目(KeyCtrl.備考).strMemo1 = ""
        fncCall("subXml_画面定義_Read")
        Assert.Equal(0, gudt項目(KeyCtrl.備考).intLevel)
        Assert.Equal("メモ欄", gudt項目(KeyCtrl.備考).strMemo1)
    End Sub

    <Fact>
    Public Sub Shift_F1で選んだ担当者はパスワードが合えばヘッダーに出る()
        TestEnv.Exec("INSERT INTO TANTO (KAISYA, CD, NM, PASSWORD, TLEVEL) VALUES (1, 2, '鈴木　花子', 1234, 5)")
        subAnswer(Of frmMASTER_GET.mfrmMASTER_GET)(Sub(frm)
                                                       Dim grd As DataGridView = frm.Controls.OfType(Of DataGridView).First
                                                       grd.CurrentCell = grd.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "2").Cells(0)
                                                       subCtlKey(grd, Keys.Enter)
                                                   End Sub)
        Dim blnPass As Boolean
        subAnswer(Of cls共通.mFrmPassWord)(Sub(frm)
                                             blnPass = True
                                             frm.Controls.OfType(Of TextBox).First.Text = "1234"
                                             subCtlKey(frm, Keys.Enter)
                                         End Sub)
        subShiftKey(Keys.F1)
        Dim lstHead As List(Of String) = mfrm.CntHP.Controls.OfType(Of Label).Select(Function(l) l.Text).ToList
        Assert.Contains("00002", lstHead)
        Assert.Contains("鈴木　花子", lstHead)
        Assert.True(blnPass)
        Assert.Equal(2L, glngIni担当者)
        Assert.Empty(mlstMsg)
    End Sub

    <Fact>
    Public Sub 伝票日付でHomeキーを押すとその月のカレンダーが開き選んだ日付が入る()
        mfrm.txtDDate.Text = "2026/11/10"
        mfrm.txtDDate.Focus()
        Application.DoEvents()
        subAnswer(Of frmMCalender)(Sub(frm) frm.Controls.OfType(Of Button).First(Function(b) Equals(b.Tag, #11/24/2026#)).PerformClick())
        subCtlKey(mfrm.txtDDate, Keys.Home)
        Assert.Equal("2026/11/24", mfrm.txtDDate.Text)
        Assert.Same(mfrm.txtDenp, mfrm.ActiveControl)
        Assert.Empty(mlstMsg)
    End Sub
End Class
