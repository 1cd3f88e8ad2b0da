' Stand-in for the maker's password dialog FrmPassWard.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing

Namespace Global.FrmPassWard
    ''' <summary>
    ''' 変更・削除のパスワード入力。共通設定（プログラムの場所の INI）の XmlSuperPassWord と一致すれば
    ''' DialogResult.Yes、違えば No、キャンセルは Cancel で閉じる。
    ''' </summary>
    Public Class frmPassW
        Inherits Form

        Private mtxtPass As New TextBox With {.Location = New Point(100, 16), .Width = 140, .PasswordChar = "*"c}

        Public Sub New()
            Me.Text = "パスワード"
            Me.ClientSize = New Size(260, 90)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MinimizeBox = False
            Me.MaximizeBox = False

            Dim btnOK As New Button With {.Text = "OK", .Location = New Point(70, 54), .Size = New Size(80, 25)}
            Dim btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(160, 54), .Size = New Size(80, 25), _
                                              .DialogResult = DialogResult.Cancel}
            AddHandler btnOK.Click, AddressOf btnOK_Click
            Me.Controls.AddRange(New Control() {New Label With {.Text = "パスワード", .Location = New Point(16, 20), .AutoSize = True}, _
                                                mtxtPass, btnOK, btnCancel})
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim objCmn As New Global.clsCommDB.mclsCommDB
            objCmn.mstrPATH = Application.StartupPath
            If objCmn.pfc共通開始() AndAlso mtxtPass.Text = If(objCmn.Xml初期設定.XmlSuperPassWord, "").Trim Then
                Me.DialogResult = DialogResult.Yes
            Else
                Me.DialogResult = DialogResult.No
            End If
        End Sub
    End Class
End Namespace
