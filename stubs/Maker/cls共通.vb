' Stand-in for the maker's common helper library cls共通 (password dialog, JAN check digit; tax classes unused).
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.cls共通
    'パスワード入力：数字を入れて Enter、入力値は mintPassWord（Esc は -1）
    Public Class mFrmPassWord
        Inherits Form
        Public mintPassWord As Integer
        Private WithEvents txtPass As New TextBox With {.PasswordChar = "*"c, .MaxLength = 8, .Location = New Point(12, 36), .Width = 160}

        Public Sub New()
            Text = "パスワード"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False : MinimizeBox = False : KeyPreview = True
            ClientSize = New Size(184, 72)
            Controls.Add(New Label With {.Text = "パスワードを入力して下さい", .Location = New Point(12, 12), .AutoSize = True})
            Controls.Add(txtPass)
        End Sub

        Private Sub mFrmPassWord_Shown(sender As Object, e As EventArgs) Handles Me.Shown
            mintPassWord = -1
            txtPass.Text = ""
            txtPass.Focus()
        End Sub

        Private Sub txtPass_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPass.KeyPress
            If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then e.Handled = True
        End Sub

        Private Sub mFrmPassWord_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode = Keys.Enter Then
                mintPassWord = CInt(Val(txtPass.Text))
                DialogResult = DialogResult.OK
            ElseIf e.KeyCode = Keys.Escape Then
                mintPassWord = -1
                DialogResult = DialogResult.Cancel
            End If
        End Sub
    End Class

    Public Class mclsTAX
    End Class

    'ＪＡＮ：12桁の mlngInJAN にチェックデジットを付けて mlngOutJAN に
    Public Class mClsＪＡＮ管理
        Public mlngInJAN As Long
        Public mlngOutJAN As Long
        Public Function fncＪＡＮ_Chk_Add() As Boolean
            mlngOutJAN = 0
            If mlngInJAN <= 0 OrElse mlngInJAN > 999999999999L Then Return False
            ' 右端から 3,1,3,1... の重み
            Dim lngBody As Long = mlngInJAN
            Dim intSum As Integer = 0
            Dim intWeight As Integer = 3
            Do While lngBody > 0
                intSum += CInt(lngBody Mod 10) * intWeight
                intWeight = 4 - intWeight
                lngBody \= 10
            Loop
            mlngOutJAN = mlngInJAN * 10 + (10 - intSum Mod 10) Mod 10
            Return True
        End Function
    End Class

    Public Class mcls4Out5in
    End Class
End Namespace
