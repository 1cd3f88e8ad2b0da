Option Strict Off
Option Explicit On

''' <summary>
''' 伝票の印刷プレビュー。Viewer1 に rptSITZ の Document を表示し、「印刷」で印刷して
''' DialogResult.Yes で閉じる(呼出し側はこれで印刷済とする)。それ以外の閉じ方は Yes にならない。
''' </summary>
Public Class frmView
    Inherits Form

    ''' <summary>
    ''' Friend so the caller can set Viewer1.Document before showing the form. It fills the space
    ''' left by the bottom button panel.
    ''' </summary>
    Friend Viewer1 As New Global.DataDynamics.ActiveReports.Viewer.Viewer With {.Dock = DockStyle.Fill}
    Private WithEvents btnPrint As New Button With {.Text = "印刷(F9)", .Width = 100, .Height = 30, .Left = 8, .Top = 5}
    Private WithEvents btnClose As New Button With {.Text = "閉じる(F1)", .Width = 100, .Height = 30, .Left = 116, .Top = 5}

    Public Sub New()
        Dim pnlCmd As New Panel With {.Dock = DockStyle.Bottom, .Height = 40}
        pnlCmd.Controls.AddRange({btnPrint, btnClose})
        Controls.Add(Viewer1)
        Controls.Add(pnlCmd)
        Text = "仕入伝票 印刷プレビュー"
        Size = New Size(1200, 900)
        StartPosition = FormStartPosition.CenterScreen
        ' KeyPreview lets the form's KeyDown see F9, F1 and Esc even while the viewer has focus.
        KeyPreview = True
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            ' Print errors are caught here. After the message, the form stays open so the user can
            ' try again or choose 閉じる.
            Viewer1.Document.Print()
        Catch ex As Exception
            ' 印刷できなかった時は印刷済にしない
            MessageBox.Show("印刷できませんでした。" & vbCrLf & ex.Message, "印刷", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        DialogResult = DialogResult.Yes
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub frmView_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            ' Keys go through PerformClick so they follow the same handlers as the buttons,
            ' including the print-failure path.
            Case Keys.F9 : btnPrint.PerformClick()
            Case Keys.F1, Keys.Escape : btnClose.PerformClick()
        End Select
    End Sub
End Class
