Option Strict Off
Option Explicit On
Imports System.Reflection

''' <summary>
''' 画面部品（ファンクションキー・入力チェック付きテキスト）を frmMT0322 の上で操作する。
''' メッセージボックスはタイマーが閉じ、その文言を mlstMsg に残す（Mono の MessageBoxForm）。
''' </summary>
Public Class ControlTests
    Implements IDisposable

    Private mfrm As frmMT0322
    Private mlstMsg As New List(Of String)
    Private WithEvents mtmrMsg As New Timer With {.Interval = 50}

    Public Sub New()
        TestEnv.Start()
        mfrm = New frmMT0322
        mfrm.Show()
        Application.DoEvents()
        mtmrMsg.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mtmrMsg.Stop()
        NnsTextBox.NnsTextBox.NnsExitCheckSh = True
        mfrm.Dispose()
    End Sub

    Private Sub mtmrMsg_Tick(sender As Object, e As EventArgs) Handles mtmrMsg.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray
            If frm.GetType.Name = "MessageBoxForm" Then
                mlstMsg.Add(CStr(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                frm.Close()
            End If
        Next
    End Sub

    '画面のキー押下（KeyPreview で frmMT0322_KeyDown/KeyUp へ）
    Private Sub subKey(strHandler As String, keyData As Keys)
        GetType(frmMT0322).GetMethod(strHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mfrm, {mfrm, New KeyEventArgs(keyData)})
        Application.DoEvents()
    End Sub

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
        subKey("frmMT0322_KeyDown", Keys.F12)
        Assert.Empty(mlstMsg)
        Assert.False(mfrm.CntFP.mcntFPintF_FUNC(12))

        'Shift+F12 = F24（実行表示）で F12 を使用可に
        subKey("frmMT0322_KeyDown", Keys.ShiftKey Or Keys.Shift)
        subKey("frmMT0322_KeyDown", Keys.F12 Or Keys.Shift)
        subKey("frmMT0322_KeyUp", Keys.ShiftKey)
        Assert.True(mfrm.CntFP.mcntFPintF_FUNC(12))

        '明細の無い伝票：実行処理のチェックで中止のメッセージ
        subKey("frmMT0322_KeyDown", Keys.F12)
        Assert.NotEmpty(mlstMsg)
    End Sub

    <Fact>
    Public Sub 店舗コードが上限を超えるとメッセージを出しフォーカスが残る()
        mfrm.txtTenpo.Enabled = True           '処理店舗 99999（本部）の時と同じく入力可に
        subInput(mfrm.txtTenpo, "100000", mfrm.txtSiire)
        Assert.Equal({"入力の値が正しくありません"}, mlstMsg)
        Assert.True(mfrm.txtTenpo.NnsErrValue)
        Assert.Same(mfrm.txtTenpo, mfrm.ActiveControl)

        subInput(mfrm.txtTenpo, "1", mfrm.txtSiire)
        Assert.False(mfrm.txtTenpo.NnsErrValue)
        Assert.Same(mfrm.txtSiire, mfrm.ActiveControl)
    End Sub

    <Fact>
    Public Sub 日付はyyyymmddを書式表示し_ありえない日付は拒否する()
        subInput(mfrm.txtDDate, "20261215", mfrm.txtDenp)
        Assert.Equal("2026/12/15", mfrm.txtDDate.Text)
        Assert.Empty(mlstMsg)

        subInput(mfrm.txtDDate, "20261332", mfrm.txtDenp)
        Assert.Equal({"入力の日付が正しくありません"}, mlstMsg)
        Assert.True(mfrm.txtDDate.NnsErrValue)
        Assert.Same(mfrm.txtDDate, mfrm.ActiveControl)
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
