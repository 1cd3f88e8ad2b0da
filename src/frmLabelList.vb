Option Strict Off
Option Explicit On

''' <summary>
''' ラベルレイアウト一覧（glstLayOut）から1件選ぶ。既定インスタンス（frmLabelList.ShowDialog）で使われる。
''' 選んだレイアウトの番号（ファイル名の先頭の数字）を gintOutLabel へ（取消時は 0）。
''' </summary>
Public Class frmLabelList
    Inherits Form

    ''' <summary>
    ''' The layout list is rebuilt from glstLayOut each time the form becomes visible. Confirming
    ''' reads the leading number of the selected entry into gintOutLabel. Because the same instance
    ''' is shown again and again, the reset on becoming visible is what makes a cancelled show
    ''' return 0.
    ''' </summary>
    Public gintOutLabel As Integer

    Private WithEvents lstLayOut As New ListBox
    Private WithEvents btnOK As New Button
    Private btnCancel As New Button

    Public Sub New()
        Me.Text = "ラベル一覧"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(320, 330)

        lstLayOut.SetBounds(8, 8, 304, 272)
        ' Sorted takes effect as items are added, so the AddRange on each show inserts the entries
        ' in text order.
        lstLayOut.Sorted = True                  'ファイル順は環境で変わるため名前順（番号順）に並べる
        btnOK.Text = "決定"
        btnOK.SetBounds(116, 290, 95, 32)
        btnCancel.Text = "キャンセル"
        btnCancel.SetBounds(217, 290, 95, 32)
        btnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lstLayOut, btnOK, btnCancel})
    End Sub

    '既定インスタンスは閉じても残るため、表示の都度、選択をクリアして一覧を作り直す
    Private Sub frmLabelList_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        ' Closing also raises VisibleChanged. Returning early here keeps the value just set by OK
        ' from being cleared.
        If Not Me.Visible Then Exit Sub
        gintOutLabel = 0
        lstLayOut.Items.Clear()
        lstLayOut.Items.AddRange(glstLayOut.ToArray)
        If lstLayOut.Items.Count > 0 Then lstLayOut.SelectedIndex = 0
        lstLayOut.Focus()
    End Sub

    '決定・Enter・ダブルクリックで選択レイアウトの番号を返す
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click, lstLayOut.DoubleClick
        If lstLayOut.SelectedIndex < 0 Then Exit Sub
        ' Val reads leading digits and stops at the first character that is not a number. "12 タグ"
        ' gives 12, and text with no leading digits gives 0.
        gintOutLabel = CInt(Val(Trim(lstLayOut.SelectedItem.ToString)))
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
