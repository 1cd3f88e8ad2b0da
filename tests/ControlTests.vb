Option Strict Off
Option Explicit On
Imports System.Reflection

''' <summary>
''' 画面部品（ファンクションキー・入力チェック付きテキスト）を frmMT0322 の上で操作する。
''' </summary>
Public Class ControlTests
    Inherits FormTest

    '入力して次の項目へ移る
    Private Sub subInput(txtBox As Control, strText As String, ctlNext As Control)
        txtBox.Focus()
        Application.DoEvents()
        txtBox.Text = strText
        ctlNext.Focus()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub F12は使用不可なら何もせず_Shift_F12で使用可にすると実行処理へ進む()
        subKey(Keys.F12)
        Assert.Empty(mlstMsg)
        Assert.False(mfrm.CntFP.mcntFPintF_FUNC(12))

        'Shift+F12 = F24（実行表示）で F12 を使用可に
        subKey(Keys.ShiftKey Or Keys.Shift)
        subKey(Keys.F12 Or Keys.Shift)
        fncCall("frmMT0322_KeyUp", mfrm, New KeyEventArgs(Keys.ShiftKey))
        Assert.True(mfrm.CntFP.mcntFPintF_FUNC(12))

        '明細の無い伝票：実行処理のチェックで中止のメッセージ
        subKey(Keys.F12)
        Assert.NotEmpty(mlstMsg)
    End Sub

    <Fact>
    Public Sub ありえない日付と上限を超える店舗コードはメッセージを出しフォーカスが残る()
        subInput(mfrm.txtDDate, "20261332", mfrm.txtDenp)
        Assert.True(mfrm.txtDDate.NnsErrValue)
        Assert.Same(mfrm.txtDDate, mfrm.ActiveControl)
        'yyyymmdd は書式表示して次へ
        subInput(mfrm.txtDDate, "20261215", mfrm.txtDenp)
        Assert.Equal("2026/12/15", mfrm.txtDDate.Text)
        Assert.False(mfrm.txtDDate.NnsErrValue)
        Assert.Same(mfrm.txtDenp, mfrm.ActiveControl)

        mfrm.txtTenpo.Enabled = True           '処理店舗 99999（本部）の時と同じく入力可に
        subInput(mfrm.txtTenpo, "100000", mfrm.txtSiire)
        Assert.Equal({"入力の日付が正しくありません", "入力の値が正しくありません"}, mlstMsg)
        Assert.True(mfrm.txtTenpo.NnsErrValue)
        Assert.Same(mfrm.txtTenpo, mfrm.ActiveControl)
    End Sub

    <Fact>
    Public Sub F3キーのマウス押下中は入力チェックをしない()
        subInput(mfrm.txtDDate, "20261332", mfrm.txtDDate)
        'F3 キーをマウスで押して離す
        Dim btnF3 As Control = mfrm.CntFP.Controls.Cast(Of Control).First(Function(c) TypeOf c Is Button AndAlso c.Text.StartsWith("F3"))
        Dim wndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim ptrXY As New IntPtr(10 + (10 << 16))
        wndProc.Invoke(btnF3, {Message.Create(btnF3.Handle, &H201, New IntPtr(1), ptrXY)})
        Application.DoEvents()
        Assert.False(NnsTextBox.NnsTextBox.NnsExitCheckSh)
        wndProc.Invoke(btnF3, {Message.Create(btnF3.Handle, &H202, IntPtr.Zero, ptrXY)})
        Application.DoEvents()

        Assert.Empty(mlstMsg)
        Assert.NotSame(mfrm.txtDDate, mfrm.ActiveControl)
        Assert.True(NnsTextBox.NnsTextBox.NnsExitCheckSh)
    End Sub
End Class
