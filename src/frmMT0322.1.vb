Option Strict Off
Option Explicit On

Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

    ''' <summary>日付欄のカレンダー（mblnOutFlag = 日付が選ばれた）</summary>
    Private mFrmMCalender As New frmMCalender

    ''' <summary>日付欄（objTarget）のカレンダーを表示し、選んだ日付を yyyy/MM/dd で書き戻す</summary>
    Private Sub subShowCalendar(ByVal objTarget As Object)
        Dim ctlDate As Control = CType(objTarget, Control)
        Dim datValue As Date

        If Not Date.TryParse(ctlDate.Text, datValue) Then datValue = Today
        mFrmMCalender.mblnOutFlag = False
        mFrmMCalender.mdatValue = datValue
        mFrmMCalender.Location = ctlDate.PointToScreen(New Point(0, ctlDate.Height))
        mFrmMCalender.ShowDialog(Me)
        If mFrmMCalender.mblnOutFlag Then
            ctlDate.Text = Format(mFrmMCalender.mdatValue, "yyyy/MM/dd")
        End If
    End Sub
End Class

''' <summary>
''' 日付選択カレンダー：日付クリック／Enter で選択（mblnOutFlag = True）、Esc・閉じるで取消
''' </summary>
Public Class frmMCalender
    Inherits System.Windows.Forms.Form

    Public mblnOutFlag As Boolean
    Public mdatValue As Date
    Private WithEvents mclnMonth As New MonthCalendar

    Public Sub New()
        Me.Text = "カレンダー"
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.StartPosition = FormStartPosition.Manual
        Me.ShowInTaskbar = False
        Me.KeyPreview = True
        mclnMonth.MaxSelectionCount = 1
        Me.Controls.Add(mclnMonth)
        Me.ClientSize = mclnMonth.Size
    End Sub

    Private Sub frmMCalender_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        mclnMonth.SetDate(mdatValue)
        mclnMonth.Focus()
    End Sub

    Private Sub mclnMonth_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles mclnMonth.DateSelected
        subOut(e.Start)
    End Sub

    Private Sub frmMCalender_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
            subOut(mclnMonth.SelectionStart)
        ElseIf e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub subOut(ByVal datValue As Date)
        mdatValue = datValue
        mblnOutFlag = True
        Me.Close()
    End Sub
End Class
