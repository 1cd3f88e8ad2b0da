' Stand-in for the maker's text box control NnsTextBox.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing

Namespace Global.NnsTextBox
    ''' <summary>入力チェック付きテキストボックス（0:文字 1:数値 2:日付）</summary>
    Public Class NnsTextBox
        Inherits TextBox

        ''' <summary>False の間、全ボックスの終了チェックを止める（F1/F3/F13 マウス押下中）</summary>
        Public Shared NnsExitCheckSh As Boolean = True

        Public Property NnsCharMode As Short
        Public Property NnsDecimal As Integer
        Public Property NnsDefault As String = ""
        Public Property NnsErrValue As Boolean
        Public Property NnsExitCheck As Boolean
        Public Property NnsFormat As String = ""
        Public Property NnsMaxByte As Integer = 32767
        Public Property NnsMaxValue As Decimal
        Public Property NnsMinValue As Decimal
        Public Property NnsMode As Short
        Public Property NnsMsg As String = ""
        Public Property NnsNextFocus As Boolean
        Public Property NnsOnlyChar As String = ""
        Public Property NnsSelAll As Boolean
        Public Property Nnsﾏｲﾅｽ As Boolean

        '入力時：数値の桁区切りを外し、全選択
        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            If NnsMode = 1 AndAlso NnsFormat <> "" Then Me.Text = Me.Text.Replace(",", "")
            MyBase.OnGotFocus(e)
            If NnsSelAll Then Me.SelectAll()
        End Sub

        'Enter で次の項目へ
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Enter AndAlso NnsNextFocus AndAlso Not e.Handled AndAlso Me.Focused Then
                Dim frm As Form = Me.FindForm()
                If frm IsNot Nothing Then frm.SelectNextControl(Me, True, True, True, True)
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If e.KeyChar = ControlChars.Cr Then e.Handled = True '単一行の Enter 音を止める
            MyBase.OnKeyPress(e)
        End Sub

        'バイト数制限（半角 1・全角 2 バイト）
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            If NnsMaxByte > 0 AndAlso NnsMaxByte < 32767 Then
                Dim intByte As Integer = 0
                For intI As Integer = 0 To Me.Text.Length - 1
                    Dim intC As Integer = AscW(Me.Text.Chars(intI))
                    intByte += If(intC < &H80 OrElse (intC >= &HFF61 AndAlso intC <= &HFF9F), 1, 2)
                    If intByte > NnsMaxByte Then
                        Me.Text = Me.Text.Substring(0, intI)    '再度 OnTextChanged が呼ばれる
                        Me.SelectionStart = Me.Text.Length
                        Exit Sub
                    End If
                Next
            End If
            MyBase.OnTextChanged(e)
        End Sub

        '終了チェック：不正値はメッセージ表示、NnsErrValue を立ててフォーカスを残す
        Protected Overrides Sub OnValidating(ByVal e As System.ComponentModel.CancelEventArgs)
            If NnsExitCheck AndAlso NnsExitCheckSh Then
                If Me.Text.Trim = "" AndAlso NnsDefault <> "" Then Me.Text = NnsDefault
                Dim strValue As String = Nothing
                NnsErrValue = Not fncCheck(strValue)
                If NnsErrValue Then
                    If NnsMsg <> "" Then MessageBox.Show(NnsMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.SelectAll()
                    e.Cancel = True
                ElseIf strValue IsNot Nothing Then
                    Me.Text = strValue
                End If
            End If
            MyBase.OnValidating(e)
        End Sub

        '値のチェック　strValue：表示する値（変更無しは Nothing）
        Private Function fncCheck(ByRef strValue As String) As Boolean
            Dim strText As String = Me.Text.Trim
            Dim decValue As Decimal
            If strText = "" OrElse NnsMode = 0 Then Return True
            If NnsMode = 1 Then
                If Not Decimal.TryParse(strText.Replace(",", ""), decValue) Then Return False
                If decValue < 0 AndAlso Not Nnsﾏｲﾅｽ Then Return False
                'ﾏｲﾅｽ可は絶対値で範囲チェック
                If Nnsﾏｲﾅｽ Then decValue = Math.Abs(decValue)
                If decValue < NnsMinValue OrElse decValue > NnsMaxValue Then Return False
                strValue = If(NnsFormat = "", strText, Format(CDec(strText.Replace(",", "")), NnsFormat))
                Return True
            End If
            '日付：yyyymmdd または区切り付き
            Dim strPart() As String = strText.Split("/"c, "-"c, "."c)
            Dim intY, intM, intD As Integer
            If strPart.Length = 3 Then
                If Not (Integer.TryParse(strPart(0), intY) AndAlso Integer.TryParse(strPart(1), intM) AndAlso Integer.TryParse(strPart(2), intD)) Then Return False
            ElseIf strText.Length = 8 AndAlso Integer.TryParse(strText, intY) Then
                intD = intY Mod 100 : intM = (intY \ 100) Mod 100 : intY \= 10000
            Else
                Return False
            End If
            If intY < 1 OrElse intY > 9999 OrElse intM < 1 OrElse intM > 12 OrElse intD < 1 OrElse intD > Date.DaysInMonth(intY, intM) Then Return False
            decValue = intY * 10000 + intM * 100 + intD
            If decValue < NnsMinValue OrElse decValue > NnsMaxValue Then Return False
            strValue = If(NnsFormat = "", decValue.ToString, Format(decValue, NnsFormat))
            Return True
        End Function
    End Class
End Namespace
