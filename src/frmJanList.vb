Option Strict Off
Option Explicit On

''' <summary>
''' 同一品番の商品一覧（MakeSQLJanList の結果：JAN・DKIN・UKIN・TEIKA・COLOR・SSIZE）から1件選ぶ。
''' 選んだ商品コードを glngSelectedJan へ（取消時は 0 のまま）。
''' </summary>
Public Class frmJanList
    Inherits Form

    ''' <summary>
    ''' Shows the given table as list rows in table order with the first row preselected. On
    ''' confirm, the selected row's first-column text is parsed into glngSelectedJan. The caller
    ''' reads this public field after ShowDialog. Only a confirmed row writes it.
    ''' </summary>
    Public glngSelectedJan As Long

    Private WithEvents lvwJan As New ListView
    Private WithEvents btnOK As New Button
    Private btnCancel As New Button

    Public Sub New(ByVal strHINBAN As String, ByVal dtbJan As DataTable)
        Me.Text = "同一品番一覧　品番：" & strHINBAN
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(560, 330)

        With lvwJan
            .SetBounds(8, 8, 544, 272)
            .View = View.Details
            .FullRowSelect = True
            .MultiSelect = False
            .HideSelection = False
            .Columns.Add("商品コード", 130)
            .Columns.Add("原単価", 80, HorizontalAlignment.Right)
            .Columns.Add("売単価", 80, HorizontalAlignment.Right)
            .Columns.Add("定価", 80, HorizontalAlignment.Right)
            .Columns.Add("カラー", 80)
            .Columns.Add("サイズ", 80)
            For Each row As DataRow In dtbJan.Rows
                Dim itm As New ListViewItem(row("JAN").ToString)
                ' The cost shows up to two decimals, so 1234.5 appears as "1,234.5". The sales
                ' price and list price use a whole-number format.
                itm.SubItems.Add(Format(CDec(row("DKIN")), "#,##0.##"))
                itm.SubItems.Add(Format(CDec(row("UKIN")), "#,##0"))
                itm.SubItems.Add(Format(CDec(row("TEIKA")), "#,##0"))
                itm.SubItems.Add(row("COLOR").ToString.Trim)
                itm.SubItems.Add(row("SSIZE").ToString.Trim)
                .Items.Add(itm)
            Next
            ' Preselecting the first row lets Enter or OK confirm without a click.
            If .Items.Count > 0 Then .Items(0).Selected = True
        End With

        btnOK.Text = "決定"
        btnOK.SetBounds(356, 290, 95, 32)
        btnCancel.Text = "キャンセル"
        btnCancel.SetBounds(457, 290, 95, 32)
        btnCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {lvwJan, btnOK, btnCancel})
        Me.ActiveControl = lvwJan
    End Sub

    '決定・Enter・ダブルクリックで選択行の商品コードを返す
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click, lvwJan.DoubleClick
        ' With no row selected, the click does nothing and the dialog stays open.
        If lvwJan.SelectedItems.Count = 0 Then Exit Sub
        ' The JAN column text is converted with CLng. The ListView shows the text as read from the
        ' table.
        glngSelectedJan = CLng(lvwJan.SelectedItems(0).Text)
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
