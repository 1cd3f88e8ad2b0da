Option Strict Off
Option Explicit On
Imports System.Reflection

''' <summary>
''' 画面部品（ファンクションキー・入力チェック付きテキスト）を frmMT0322 の上で操作する。
''' </summary>
Public Class ControlTests
    Inherits FormTest

    <Fact>
    Public Sub Shift_F12で使用可にしたF12は実行処理へ進む()
        'Shift+F12 = F24（実行表示）で F12 を使用可に
        subShiftKey(Keys.F12)
        Assert.True(mfrm.CntFP.mcntFPintF_FUNC(PF12))

        '明細の無い伝票：実行処理のチェックで中止のメッセージ
        subKey(Keys.F12)
        Assert.NotEmpty(mlstMsg)
    End Sub

    <Fact>
    Public Sub F3キーのマウス押下中は入力チェックをしない()
        mfrm.txtDDate.Focus()
        Application.DoEvents()
        ' Month 13, day 32 is not a valid date, so an exit check on txtDDate would add a message;
        ' the empty mlstMsg asserted below shows the check was skipped.
        mfrm.txtDDate.Text = "20261332"
        'F3 キーをマウスで押して離す
        Dim btnF3 As Control = mfrm.CntFP.Controls.Cast(Of Control).First(Function(c) TypeOf c Is Button AndAlso c.Text.StartsWith("F3"))
        ' WndProc is Protected, so it is reached by reflection; &H201 and &H202 are the Win32
        ' left-button down and up messages, and lParam 10 + (10 << 16) = 655370 puts the click at
        ' (10, 10).
        Dim wndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim ptrXY As New IntPtr(10 + (10 << 16))
        wndProc.Invoke(btnF3, {Message.Create(btnF3.Handle, &H201, New IntPtr(1), ptrXY)})
        Application.DoEvents()
        ' This is checked while the button is still down; after the button-up it must be True
        ' again.
        Assert.False(NnsTextBox.NnsTextBox.NnsExitCheckSh)
        wndProc.Invoke(btnF3, {Message.Create(btnF3.Handle, &H202, IntPtr.Zero, ptrXY)})
        Application.DoEvents()

        Assert.Empty(mlstMsg)
        Assert.NotSame(mfrm.txtDDate, mfrm.ActiveControl)
        Assert.True(NnsTextBox.NnsTextBox.NnsExitCheckSh)
    End Sub
End Class
