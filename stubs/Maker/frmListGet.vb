' Part of the stand-ins for the maker's look-up dialogs: the list window that frmMASTER_GET, frmDENP_GET and
' frmMT2_SYOHN_GET share.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing

''' <summary>一覧（行選択）と OK・キャンセル。OK・Enter・ダブルクリックで subOK。</summary>
Public MustInherit Class frmListGet
    Inherits Form

    Protected mgrdList As New DataGridView

    Protected Sub New(ByVal strTitle As String, ByVal intWidth As Integer, ByVal intHeight As Integer)
        Me.Text = strTitle
        Me.Size = New Size(intWidth, intHeight)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MinimizeBox = False
        Me.MaximizeBox = False

        With mgrdList
            .Dock = DockStyle.Fill
            .ReadOnly = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            .MultiSelect = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End With
        AddHandler mgrdList.DoubleClick, AddressOf subOK
        AddHandler mgrdList.KeyDown, AddressOf mgrdList_KeyDown

        Dim pnlBtn As New Panel With {.Dock = DockStyle.Bottom, .Height = 36}
        Dim btnOK As New Button With {.Text = "OK", .Location = New Point(intWidth - 200, 6), .Size = New Size(80, 25)}
        Dim btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(intWidth - 110, 6), .Size = New Size(80, 25), _
                                          .DialogResult = DialogResult.Cancel}
        AddHandler btnOK.Click, AddressOf subOK
        pnlBtn.Controls.AddRange(New Control() {btnOK, btnCancel})
        Me.CancelButton = btnCancel

        Me.Controls.Add(mgrdList)
        Me.Controls.Add(pnlBtn)
    End Sub

    Private Sub mgrdList_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            subOK(sender, e)
        End If
    End Sub

    ''' <summary>選んだ行を結果にして閉じる。</summary>
    Protected MustOverride Sub subOK(ByVal sender As Object, ByVal e As EventArgs)
End Class
