Option Strict Off
Option Explicit On

''' <summary>
''' 画面設定（F17）：項目管理表 gudt項目(2)～(12) を一覧で編集する。
''' 登録で gudt項目 へ書き戻して DialogResult.Yes で閉じる（Xml保存・画面再設定は呼出し側）。
''' </summary>
Public Class frmMT0322_設定
    Inherits Form

    ''' <summary>
    ''' Row r of this grid stands for gudt項目(KeyCtrl.区分 + r). The constructor adds rows in that
    ''' order and btnOK_Click reads them back the same way, which is why users cannot add or delete
    ''' rows.
    ''' </summary>
    Private dgv項目 As New DataGridView
    Private WithEvents btnOK As New Button
    Private btnCancel As New Button

    Public Sub New()
        Me.Text = "画面設定"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(980, 330)

        With dgv項目
            .SetBounds(8, 8, 964, 272)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            '列：項目名は表示のみ
            Dim strHead() As String = {"項目名", "レベル", "初期値", "ｲﾝﾃﾞｯｸｽ", "TabStop", "ﾌｫｰｶｽ", "初期表示", "ガイド１", "ガイド２"}
            ' Widths pair with strHead by index. The loop runs over strHead's length, so intWidth
            ' needs at least as many entries or the loop throws.
            Dim intWidth() As Integer = {110, 50, 50, 60, 60, 50, 70, 300, 210}
            For intC As Integer = 0 To strHead.Length - 1
                .Columns.Add("C" & intC.ToString, strHead(intC))
                .Columns(intC).Width = intWidth(intC)
                .Columns(intC).SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            .Columns(0).ReadOnly = True
            ' The range is inclusive and rows are added in this order, so the grid gets C_MAX_項目 -
            ' KeyCtrl.区分 + 1 rows.
            For intI As Integer = KeyCtrl.区分 To C_MAX_項目
                With gudt項目(intI)
                    dgv項目.Rows.Add(.strName, .intLevel, .intInit, .intIndex, .intTabStop, .intFocus, .strNewSet, .strMemo1, .strMemo2)
                End With
            Next
        End With

        btnOK.Text = "登録"
        btnOK.SetBounds(776, 290, 95, 32)
        btnCancel.Text = "キャンセル"
        btnCancel.SetBounds(877, 290, 95, 32)
        ' Clicking Cancel, or pressing Esc through CancelButton, closes the modal dialog with
        ' Cancel and leaves gudt項目 unchanged.
        btnCancel.DialogResult = DialogResult.Cancel
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {dgv項目, btnOK, btnCancel})
    End Sub

    ''' <summary>登録：一覧の内容を gudt項目 へ書き戻す</summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' Commits the cell still in edit mode. Otherwise its typed text is not yet in Value and
        ' would be lost.
        dgv項目.EndEdit()
        For intR As Integer = 0 To dgv項目.Rows.Count - 1
            Dim objCell As DataGridViewCellCollection = dgv項目.Rows(intR).Cells
            With gudt項目(KeyCtrl.区分 + intR)
                ' "" & Value turns an empty cell (Nothing) into "". fncCheck_CInt then gives 0 for
                ' blanks or non-numbers, e.g. "1,2" → 12 and "abc" → 0.
                .intLevel = fncCheck_CInt("" & objCell(1).Value)
                .intInit = fncCheck_CInt("" & objCell(2).Value)
                .intIndex = fncCheck_CInt("" & objCell(3).Value)
                .intTabStop = fncCheck_CInt("" & objCell(4).Value)
                .intFocus = fncCheck_CInt("" & objCell(5).Value)
                'Xmlの1行はカンマ区切りのため、文字項目のカンマは全角に置換
                .strNewSet = ("" & objCell(6).Value).Trim.Replace(",", "、")
                .strMemo1 = ("" & objCell(7).Value).Trim.Replace(",", "、")
                ' Only trailing blanks are cut here, so leading spaces in ガイド２ are kept, unlike
                ' the other two text columns.
                .strMemo2 = ("" & objCell(8).Value).TrimEnd.Replace(",", "、")
            End With
        Next
        ' Setting DialogResult on the modal form closes it, so the caller sees Yes only after
        ' every row was written back.
        Me.DialogResult = DialogResult.Yes
    End Sub

End Class
