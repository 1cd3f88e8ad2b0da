Option Strict Off
Option Explicit On
Imports System.Reflection

''' <summary>
''' 仕事 8～10 を担当者の操作どおりに：F17 の画面設定（一覧の編集と登録）、F13（Shift+F1）の担当者変更、日付欄の Home キーのカレンダー。
''' F17 の Xml 保存と読み直しは ToolTests、マスタ参照の範囲は DialogTests が見る。
''' </summary>
Public Class JobSetupTests
    Inherits FormTest

    '15秒経っても残っている画面は閉じる（ダイアログが二度開いても止まらないため）
    Private WithEvents mtmrEnd As New Timer With {.Interval = 500}
    Private mdtmEnd As Date = Now.AddSeconds(15)

    Public Sub New()
        mtmrEnd.Start()
    End Sub

    Public Overrides Sub Dispose()
        mtmrEnd.Stop()
        MyBase.Dispose()
    End Sub

    Private Sub mtmrEnd_Tick(sender As Object, e As EventArgs) Handles mtmrEnd.Tick
        If Now < mdtmEnd Then Exit Sub
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray
            If frm IsNot mfrm Then frm.Close()
        Next
    End Sub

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
    Public Sub F17の設定画面で備考のレベルを0にして登録すると備考が消える()
        Dim strFile As String = IO.Path.Combine(Application.StartupPath, "INI", "MT0322_仕入入力.xml")
        Dim strSave As String = IO.File.ReadAllText(strFile)
        Try
            Assert.True(mfrm.txtBiko.Visible)
            subAnswer(Of frmMT0322_設定)(Sub(frm)
                                           Dim dgv As DataGridView = frm.Controls.OfType(Of DataGridView).First
                                           dgv.Rows(KeyCtrl.備考 - KeyCtrl.区分).Cells(1).Value = "0"
                                           frm.Controls.OfType(Of Button).First(Function(b) b.Text = "登録").PerformClick()
                                       End Sub)
            subShiftKey(Keys.F5)
            Assert.False(mfrm.txtBiko.Visible)
            Assert.Empty(mlstMsg)
        Finally
            IO.File.WriteAllText(strFile, strSave)
        End Try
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
