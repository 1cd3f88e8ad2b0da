' Stand-in for the maker's function-key panel control cntFkeyPanel.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing

Namespace Global.cntFkeyPanel
    ''' <summary>ファンクションキー パネル（F1～F12、Shift 押下中は F13～F24）</summary>
    Public Class cntFkeyPanel
        Inherits UserControl

        ''' <summary>キー上でマウス押下(True)・解放(False)　intI：キー番号 1～24</summary>
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)
        ''' <summary>キー実行　e：キー番号 1～24</summary>
        Public Event cntFkey_Down(ByVal e As Integer)

        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar() As Integer
        Public mcntFPintF_FUNC() As Boolean
        Public mcntFPstrL_NAME() As String
        Public mcntFPstrB_NAME() As String
        Public mcntFPcolBColor() As Color
        Public mcntFPcolFColor() As Color

        Private mintShift As Integer            '0:F1～F12 表示　12:F13～F24 表示
        Private mbtnKey(12) As clsKeyButton
        Private mlblMsg As New Label
        Private mpbrBar As New ProgressBar

        '押下前(フォーカス移動・検証の前)にマウスを知らせるボタン
        Private Class clsKeyButton
            Inherits Button
            Public mintNo As Integer
            Protected Overrides Sub WndProc(ByRef m As Message)
                Dim objP As cntFkeyPanel = CType(Me.Parent, cntFkeyPanel)
                If m.Msg = &H201 Then objP.subMouse(True, mintNo)          'WM_LBUTTONDOWN
                MyBase.WndProc(m)
                If m.Msg = &H202 Then objP.subMouse(False, mintNo)         'WM_LBUTTONUP
            End Sub
        End Class

        Public Sub New()
            Dim intI As Integer
            Me.Size = New Size(1012, 100)
            mlblMsg.SetBounds(4, 4, 760, 24)
            mlblMsg.BorderStyle = BorderStyle.Fixed3D
            mlblMsg.TextAlign = ContentAlignment.MiddleLeft
            mpbrBar.SetBounds(772, 4, 236, 24)
            mpbrBar.Visible = False
            Me.Controls.Add(mlblMsg)
            Me.Controls.Add(mpbrBar)
            For intI = 1 To 12
                mbtnKey(intI) = New clsKeyButton
                With mbtnKey(intI)
                    .mintNo = intI
                    '4 キー毎に間隔
                    .SetBounds(4 + (intI - 1) * 82 + ((intI - 1) \ 4) * 12, 34, 78, 60)
                    .TabStop = False
                    .FlatStyle = FlatStyle.Standard
                    AddHandler .Click, AddressOf subKey_Click
                End With
                Me.Controls.Add(mbtnKey(intI))
            Next
            mcntFP_Init()
        End Sub

        ''' <summary>キー 0～24 の配列を初期化</summary>
        Public Sub mcntFP_Init()
            Dim intI As Integer
            ReDim mcntFPintPbar(1)
            ReDim mcntFPintF_FUNC(24)
            ReDim mcntFPstrL_NAME(24)
            ReDim mcntFPstrB_NAME(24)
            ReDim mcntFPcolBColor(24)
            ReDim mcntFPcolFColor(24)
            For intI = 0 To 24
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mintShift = 0
        End Sub

        ''' <summary>表示　1:キー  2:Shift 側のキー  5:メッセージ  6:プログレスバー</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1, 2
                    If intMode = 2 AndAlso mintShift = 12 Then Exit Sub     'キーリピート
                    mintShift = If(intMode = 2, 12, 0)
                    For intI As Integer = 1 To 12
                        Dim intK As Integer = intI + mintShift
                        With mbtnKey(intI)
                            .Text = mcntFPstrL_NAME(intK) & vbCrLf & mcntFPstrB_NAME(intK)
                            .BackColor = mcntFPcolBColor(intK)
                            .ForeColor = mcntFPcolFColor(intK)
                            .Enabled = mcntFPintF_FUNC(intK)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    mlblMsg.Refresh()
                Case 6
                    '最大値 0 で非表示
                    mpbrBar.Visible = (mcntFPintPbar(0) > 0)
                    If mpbrBar.Visible Then
                        mpbrBar.Maximum = mcntFPintPbar(0)
                        mpbrBar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mcntFPintPbar(0))
                        mpbrBar.Refresh()
                    End If
            End Select
        End Sub

        ''' <summary>キー n にフォーカス</summary>
        Public Sub cntsubFP_Focus(ByVal intKey As Integer)
            mbtnKey((intKey - 1) Mod 12 + 1).Focus()
        End Sub

        ''' <summary>物理キー F1～F24 の押下　使用可のキーだけ実行</summary>
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey <= 12 Then intKey += mintShift
            If intKey >= 1 AndAlso intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then RaiseEvent cntFkey_Down(intKey)
        End Sub

        Private Sub subKey_Click(ByVal sender As Object, ByVal e As EventArgs)
            cntFkey_Down_Chk(CType(sender, clsKeyButton).mintNo)
        End Sub

        Private Sub subMouse(ByVal blnDown As Boolean, ByVal intNo As Integer)
            RaiseEvent cntFkey_Mouse(blnDown, intNo + mintShift)
        End Sub
    End Class
End Namespace
