Option Strict Off
Option Explicit On

Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

    ''' <summary>日付欄のカレンダー（mblnOutFlag = 日付が選ばれた）</summary>
    Private mFrmMCalender As New frmMCalender

    ''' <summary>日付欄（objTarget）のカレンダーを表示し、選んだ日付を yyyy/MM/dd で書き戻す</summary>
    Private Sub subShowCalendar(ByVal objTarget As Object)
        ' objTarget is cast directly to Control, so the caller must pass a control.
        Dim ctlDate As Control = CType(objTarget, Control)
        Dim datValue As Date

        ' Empty or unparseable text opens the calendar at today.
        If Not Date.TryParse(ctlDate.Text, datValue) Then datValue = Today
        ' The same calendar instance is reused. Clearing the flag stops an earlier pick from
        ' counting as a choice after a cancel.
        mFrmMCalender.mblnOutFlag = False
        mFrmMCalender.mdatValue = datValue
        ' This places the calendar just below the field in screen coordinates. The Load handler
        ' then pulls it back inside the working area.
        mFrmMCalender.Location = ctlDate.PointToScreen(New Point(0, ctlDate.Height))
        mFrmMCalender.ShowDialog(Me)
        If mFrmMCalender.mblnOutFlag Then
            ' The field is rewritten only when a date was chosen, so Esc or closing the window
            ' leaves the text as it was.
            ctlDate.Text = Format(mFrmMCalender.mdatValue, "yyyy/MM/dd")
        End If
    End Sub
End Class

''' <summary>
''' 日付選択カレンダー：日付クリック／Enter で選択（mblnOutFlag = True）、Esc・閉じるで取消
''' 矢印キーで日、PageUp/PageDown・◀▶で月を移動（Mono の MonthCalendar は日付を描かないため自前の表）
''' </summary>
Public Class frmMCalender
    Inherits System.Windows.Forms.Form

    Public mblnOutFlag As Boolean
    Public mdatValue As Date
    Private mlblMonth As New Label
    ''' <summary>
    ''' The grid has 42 cells, 6 weeks of 7 days. A 31-day month that starts on a Saturday uses all
    ''' six rows.
    ''' </summary>
    Private mbtnDay(41) As Button

    Public Sub New()
        Dim strWeek() As String = {"日", "月", "火", "水", "木", "金", "土"}
        Me.Text = "カレンダー"
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.StartPosition = FormStartPosition.Manual
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(232, 216)

        ' With TabStop off, Tab never lands on the month buttons.
        Dim btnPrev As New Button With {.Text = "◀", .Bounds = New Rectangle(4, 4, 32, 24), .TabStop = False}
        Dim btnNext As New Button With {.Text = "▶", .Bounds = New Rectangle(196, 4, 32, 24), .TabStop = False}
        ' These lambdas read mdatValue at click time, so the month changes from the currently
        ' highlighted day. AddMonths clamps the day, so 31 January becomes the last day of
        ' February.
        AddHandler btnPrev.Click, Sub() subMove(mdatValue.AddMonths(-1))
        AddHandler btnNext.Click, Sub() subMove(mdatValue.AddMonths(1))
        mlblMonth.Bounds = New Rectangle(36, 4, 160, 24)
        mlblMonth.TextAlign = ContentAlignment.MiddleCenter
        Me.Controls.AddRange(New Control() {btnPrev, mlblMonth, btnNext})
        For intI As Integer = 0 To 41
            If intI < 7 Then
                Me.Controls.Add(New Label With {.Text = strWeek(intI), .Bounds = New Rectangle(4 + intI * 32, 32, 32, 20), .TextAlign = ContentAlignment.MiddleCenter})
            End If
            ' The cell's column is intI Mod 7 and its row is intI \ 7. For example, intI 9 is the
            ' Tuesday column of row 1, placed at x=68, y=80.
            mbtnDay(intI) = New Button With {.Bounds = New Rectangle(4 + (intI Mod 7) * 32, 54 + (intI \ 7) * 26, 32, 26), .FlatStyle = FlatStyle.Flat}
            ' Tag holds the Date that subMove assigns. Clicking a grey day from a neighbouring
            ' month also selects that date.
            AddHandler mbtnDay(intI).Click, Sub(sender As Object, e As EventArgs) subOut(CDate(CType(sender, Button).Tag))
            Me.Controls.Add(mbtnDay(intI))
        Next
    End Sub

    Private Sub frmMCalender_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '画面からはみ出さない位置へ
        Dim rctArea As Rectangle = Screen.FromPoint(Me.Location).WorkingArea
        ' When the form is larger than the working area, Math.Max lets the left and top edges win.
        Me.Left = Math.Max(rctArea.Left, Math.Min(Me.Left, rctArea.Right - Me.Width))
        Me.Top = Math.Max(rctArea.Top, Math.Min(Me.Top, rctArea.Bottom - Me.Height))
        ' The grid is filled here because Load runs on every ShowDialog, after the caller has set
        ' mdatValue.
        subMove(mdatValue)
    End Sub

    '選択日を datValue にして、その月を表示
    Private Sub subMove(ByVal datValue As Date)
        Dim datTop As Date

        mdatValue = datValue
        mlblMonth.Text = Format(datValue, "yyyy年 M月")
        datTop = New Date(datValue.Year, datValue.Month, 1)
        ' This backs up to the Sunday of the first week, since Sunday's DayOfWeek is 0. A month
        ' starting on Wednesday (3) begins the grid three days earlier. A month starting on Sunday
        ' puts the 1st in cell 0.
        datTop = datTop.AddDays(-CInt(datTop.DayOfWeek))
        For intI As Integer = 0 To 41
            With mbtnDay(intI)
                .Tag = datTop.AddDays(intI)
                .Text = datTop.AddDays(intI).Day.ToString
                ' Days outside the shown month are grey. Column 0 (Sunday) is red and column 6
                ' (Saturday) is blue.
                .ForeColor = If(datTop.AddDays(intI).Month <> datValue.Month, Color.Gray, If(intI Mod 7 = 0, Color.Red, If(intI Mod 7 = 6, Color.Blue, Color.Black)))
                .BackColor = If(datTop.AddDays(intI) = datValue, Color.LightSkyBlue, Color.White)
                If datTop.AddDays(intI) = datValue Then .Focus()
            End With
        Next
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' ProcessCmdKey sees keys before the focused day button does. Arrows therefore move the
        ' date rather than focus, and Enter picks mdatValue instead of clicking the focused
        ' button.
        Select Case keyData
            Case Keys.Enter : subOut(mdatValue)
            Case Keys.Escape : Me.Close()
            ' Moving past the first or last visible day just calls subMove with a date in another
            ' month, which redraws that month.
            Case Keys.Left : subMove(mdatValue.AddDays(-1))
            Case Keys.Right : subMove(mdatValue.AddDays(1))
            Case Keys.Up : subMove(mdatValue.AddDays(-7))
            Case Keys.Down : subMove(mdatValue.AddDays(7))
            Case Keys.PageUp : subMove(mdatValue.AddMonths(-1))
            Case Keys.PageDown : subMove(mdatValue.AddMonths(1))
            Case Else : Return MyBase.ProcessCmdKey(msg, keyData)
        End Select
        ' Returning True marks the key as handled so it goes no further.
        Return True
    End Function

    ''' <summary>
    ''' The flag is set before Close, so after ShowDialog returns the caller sees both the flag and
    ''' the date.
    ''' </summary>
    Private Sub subOut(ByVal datValue As Date)
        mdatValue = datValue
        mblnOutFlag = True
        Me.Close()
    End Sub
End Class
