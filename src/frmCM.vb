Option Strict Off
Option Explicit On

''' <summary>
''' タグのコメント入力：コメント１・２のコードを入力するか、コメントマスタ（gdtbCM：CD・NM）から選ぶ。
''' 決定で DialogResult.Yes（呼出し側が txtCM1・txtCM2 を読む）、取消で Cancel。
''' </summary>
Public Class frmCM
    Inherits Form

    ''' <summary>
    ''' Keeps two code and name pairs in step: typing a code selects the matching master name in the
    ''' combo, and choosing a name writes its code back into the text box. Combo item n+1 stands for
    ''' master row n, because the blank item is added first, and both handlers rely on that offset.
    ''' The OK button has no DialogResult of its own, so its click handler sets Yes. Cancel closes
    ''' through the button's DialogResult.
    ''' </summary>
    Friend WithEvents txtCM1 As New TextBox
    Friend WithEvents txtCM2 As New TextBox
    Private WithEvents cboCM1 As New ComboBox
    Private WithEvents cboCM2 As New ComboBox
    Private WithEvents btnOK As New Button
    Private btnCancel As New Button
    Private mdtbCM As DataTable

    Public Sub New(ByVal dtbCM As DataTable)
        ' This must be set before the subSetLine calls below, which read it to fill the combos. If
        ' it is Nothing, each combo gets only the blank item.
        mdtbCM = dtbCM
        Me.Text = "タグコメント"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(420, 130)

        subSetLine(1, txtCM1, cboCM1, 12)
        subSetLine(2, txtCM2, cboCM2, 46)

        btnOK.Text = "決定"
        btnOK.SetBounds(212, 88, 95, 32)
        btnCancel.Text = "キャンセル"
        btnCancel.SetBounds(313, 88, 95, 32)
        btnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {btnOK, btnCancel})
    End Sub

    '1行分（見出し・コード・名称コンボ）を配置。コンボの0番目は「なし」、以降は gdtbCM の行順
    Private Sub subSetLine(ByVal intNo As Integer, ByVal txt As TextBox, ByVal cbo As ComboBox, ByVal intTop As Integer)
        Dim lbl As New Label
        lbl.Text = "コメント" & StrConv(intNo.ToString, VbStrConv.Wide)
        lbl.SetBounds(12, intTop + 4, 80, 20)
        txt.SetBounds(96, intTop, 50, 24)
        cbo.SetBounds(152, intTop, 256, 24)
        cbo.DropDownStyle = ComboBoxStyle.DropDownList
        cbo.Items.Add("")
        If mdtbCM IsNot Nothing Then
            For Each row As DataRow In mdtbCM.Rows
                cbo.Items.Add(row("NM").ToString)
            Next
        End If
        Me.Controls.AddRange(New Control() {lbl, txt, cbo})
    End Sub

    'コード入力 → 名称コンボを合わせる（未登録は空白）
    Private Sub txtCM_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtCM1.TextChanged, txtCM2.TextChanged
        Dim cbo As ComboBox = If(sender Is txtCM1, cboCM1, cboCM2)
        ' A code of 0 leaves the blank item selected.
        Dim intCD As Integer = fncCheck_CInt(CType(sender, TextBox).Text)
        ' Resetting to the blank item first means an unknown code shows as blank. Setting
        ' SelectedIndex in code does not raise SelectionChangeCommitted, so the two handlers do
        ' not call each other in a loop.
        cbo.SelectedIndex = 0
        If intCD = 0 OrElse mdtbCM Is Nothing Then Exit Sub
        For intI As Integer = 0 To mdtbCM.Rows.Count - 1
            ' For example, if the table's third row has CD 5, typing "5" selects combo item 3. The
            ' first row with the code wins.
            If fncCheck_CInt(mdtbCM.Rows(intI)("CD").ToString) = intCD Then
                cbo.SelectedIndex = intI + 1
                Exit For
            End If
        Next
    End Sub

    '名称選択 → コードをセット
    Private Sub cboCM_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles cboCM1.SelectionChangeCommitted, cboCM2.SelectionChangeCommitted
        Dim cbo As ComboBox = CType(sender, ComboBox)
        Dim txt As TextBox = If(cbo Is cboCM1, txtCM1, txtCM2)
        If cbo.SelectedIndex > 0 Then
            ' Setting Text raises txtCM_TextChanged, which selects the combo item again from the
            ' code just written.
            txt.Text = mdtbCM.Rows(cbo.SelectedIndex - 1)("CD").ToString
        Else
            ' The blank choice writes "0", which the TextChanged handler maps back to the blank
            ' item.
            txt.Text = "0"
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.Yes
    End Sub

End Class
