Option Strict Off
Option Explicit On
Imports System.Reflection

''' <summary>
''' 画面設定・担当者変更・参照を担当者の操作どおりに：F17 の画面設定（一覧の編集と登録）、F13（Shift+F1）の担当者変更、
''' 担当者コンボ、日付欄の Home キーのカレンダー。
''' </summary>
Public Class JobSetupTests
    Inherits FormTest

    'コントロール上でのキー押下（KeyDown イベント）
    Private Sub subCtlKey(ctl As Control, keyData As Keys)
        ' OnKeyDown is protected, so it is reached by reflection. Raising it runs the control's
        ' KeyDown handlers without real keyboard input, and DoEvents lets any window or focus
        ' change they queue happen before the caller checks.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(ctl, {New KeyEventArgs(keyData)})
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub Shift_F5の設定画面で備考のレベルを0にして登録すると備考が消え画面定義に残る()
        Assert.True(mfrm.txtBiko.Visible)
        ' The answer is armed before the key because the settings dialog opens modally and
        ' subShiftKey only returns after it closes. The row is the item's offset from KeyCtrl.区分,
        ' and the checks below show that cell 1 becomes intLevel and cell 7 becomes strMemo1.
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
        ' Both in-memory values are reset first, so the two checks after the read can only pass if
        ' the saved screen definition holds level 0 and the new memo.
        gudt項目(KeyCtrl.備考).strMemo1 = ""
        fncCall("subXml_画面定義_Read")
        Assert.Equal(0, gudt項目(KeyCtrl.備考).intLevel)
        Assert.Equal("メモ欄", gudt項目(KeyCtrl.備考).strMemo1)
    End Sub

    <Fact>
    Public Sub Shift_F1で選んだ担当者はパスワードが合えばヘッダーに出る()
        TestEnv.Insert("TANTO", "KAISYA, CD, NM, PASSWORD, TLEVEL", 1, 2, "鈴木　花子", 1234, 5)
        ' Two answers are armed before Shift+F1: the list pick of staff code 2, then the password
        ' dialog. The password answer sets blnPass, so the test proves that dialog really
        ' appeared.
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
        ' The header shows the staff code padded to five digits.
        Assert.Contains("00002", lstHead)
        Assert.Contains("鈴木　花子", lstHead)
        Assert.True(blnPass)
        Assert.Equal(2L, glngIni担当者)
        Assert.Empty(mlstMsg)
    End Sub

    <Fact>
    Public Sub 担当者コンボで続けて選ぶとその担当者が入り_コンボの幅は元のまま備考へ進む()
        TestEnv.Insert("TANTO", "KAISYA, CD, NM, PASSWORD, TLEVEL", 1, 2, "鈴木　花子", 0, 9)
        subMF_Index_Get_Tanto(mfrm.cboTanto)            '画面の読込と同じく担当者一覧を読み直す
        Dim intWidth As Integer = mfrm.cboTanto.Width
        ' Two picks in a row, index 0 then 1. Each pick runs as open, commit, close, with
        ' SelectedIndex set only at the commit step as a click would set it. The width is checked
        ' after every round.
        For Each intIndex As Integer In {0, 1}
            '▼で開き、一覧から選び、閉じる
            For Each strEvent As String In {"OnDropDown", "OnSelectionChangeCommitted", "OnDropDownClosed"}
                If strEvent = "OnSelectionChangeCommitted" Then mfrm.cboTanto.SelectedIndex = intIndex
                GetType(ComboBox).GetMethod(strEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mfrm.cboTanto, {EventArgs.Empty})
                Application.DoEvents()
            Next
            Assert.Equal(intWidth, mfrm.cboTanto.Width)
        Next
        ' After the last pick, the staff code and name come from the inserted row, and focus moves
        ' on to the memo box.
        Assert.Equal({"2", "鈴木　花子"}, {mfrm.txtTanto.Text, mfrm.lblTantoNM.Text})
        Assert.Same(mfrm.txtBiko, mfrm.ActiveControl)
    End Sub

    <Fact>
    Public Sub 伝票日付でHomeキーを押すとその月のカレンダーが開き選んだ日付が入る()
        mfrm.txtDDate.Text = "2026/11/10"
        mfrm.txtDDate.Focus()
        Application.DoEvents()
        ' Armed before Home, this answer clicks the day button whose Tag is the 24th of the month
        ' typed into the box. That day must then fill the box and send focus to the slip number.
        subAnswer(Of frmMCalender)(Sub(frm) frm.Controls.OfType(Of Button).First(Function(b) Equals(b.Tag, #11/24/2026#)).PerformClick())
        subCtlKey(mfrm.txtDDate, Keys.Home)
        Assert.Equal("2026/11/24", mfrm.txtDDate.Text)
        Assert.Same(mfrm.txtDenp, mfrm.ActiveControl)
        Assert.Empty(mlstMsg)
    End Sub
End Class
