' Stand-in for GrapeCity El Tabelle (MultiRowSheet grid), only the members MT0322 calls.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports GrapeCity.Win.ElTabelle.Editors

Namespace Global.GrapeCity.Win.ElTabelle
    Public Enum EditType
        EditMode
        [ReadOnly]
    End Enum
    Public Enum MKeyAction
        SelectNextRow = 1
        MoveRight
        MoveLeft
        TabRight
        CtrlEnd
        Enter
        ShiftTab = 14
    End Enum
    Public Enum KeyEventActions                             ' この代用品では何もしない
        CloseMessageBox
    End Enum
    Public Enum CellNotifyEvents
        ButtonClick
        CheckBoxClick
    End Enum
    Public Enum MoveStatus
        RightMove                                           ' Enter/Tab/→ (次のセル)
        LeftMove
        UpMove
        DownMove
        JumpMove                                            ' クリック、ActiveCellKey 等
    End Enum

    '***************************************************
    '* 複数段の明細グリッド
    '* セルは自分で描き、アクティブセルの上に TextBox を一つ置いて入力させる
    '* (チェック・ボタン・計算セルのときは TextBox を見えない所に置いてキーだけ受ける)
    '***************************************************
    Public Class MultiRowSheet
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        Friend Const mcintHW As Integer = 32                ' 行ヘッダーの幅
        Private Const mcintRH As Integer = Template.mcintRH

        Public Event CellNotify(ByVal sender As Object, ByVal e As MCellNotifyEventArgs)
        Public Event EnterEdit(ByVal sender As Object, ByVal e As MEnterEditEventArgs)
        Public Event LeaveCell(ByVal sender As Object, ByVal e As MLeaveCellEventArgs)

        Friend mlstRow As New List(Of MRow)
        Private mobjTpl As Template
        Private mintRow As Integer = -1                     ' アクティブ行 (-1 = なし)
        Private mintCell As Integer                         ' アクティブセル (テンプレートの並び)
        Private mintTop As Integer                          ' 先頭に表示する行
        Private mblnInLeave As Boolean                      ' LeaveCell 中 (中の移動では LeaveCell を出さない)
        Private mblnLoad As Boolean                         ' エディタへの値設定中
        Private mdtmClick As Date
        Private mintClickRow, mintClickCell As Integer
        Private WithEvents mtxtEdit As New EditBox
        Private WithEvents mvsbScroll As New VScrollBar With {.Dock = DockStyle.Right, .TabStop = False}
        Private mobjRowHead As New MRowHeaders With {.mobjSheet = Me}
        Private mobjRows As New MRowCollection With {.mobjSheet = Me}

        Public Sub New()
            SetStyle(ControlStyles.StandardDoubleClick, False)   ' ダブルクリックは MouseDown で判定
            DoubleBuffered = True
            BackColor = SystemColors.AppWorkspace
            Controls.Add(mvsbScroll)
            Controls.Add(mtxtEdit)
            mtxtEdit.BorderStyle = BorderStyle.None
            mtxtEdit.Left = -2000
        End Sub
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

#Region "プロパティ"
        Public Property Data As TemplateData
            Get
                ' Reading Data in this stub always returns Nothing, even after a value has been
                ' assigned, because the setter only builds the layout from the text and keeps no
                ' copy of the TemplateData; the grid's Data property is a read-write property that
                ' returns the layout it holds.
                Return Nothing
            End Get
            Set(ByVal value As TemplateData)
                mobjTpl = New Template(value.mstrText)
                Invalidate()
            End Set
        End Property

        Public Property MaxMRows As Integer
            Get
                Return mlstRow.Count
            End Get
            Set(ByVal value As Integer)
                Do While mlstRow.Count > value
                    mlstRow.RemoveAt(mlstRow.Count - 1)
                Loop
                Do While mlstRow.Count < value
                    Dim objRow As New MRow With {.mobjSheet = Me}
                    objRow.mobjHead.mobjSheet = Me
                    For Each cel As MCell In mobjTpl.mlstCell
                        objRow.mlstCell.Add(cel.fncNew(Me))
                    Next
                    mlstRow.Add(objRow)
                Loop
                If value = 0 Then
                    mintRow = -1
                ElseIf mintRow < 0 Then
                    mintRow = 0
                    mintCell = 0
                ElseIf mintRow >= value Then
                    mintRow = value - 1
                End If
                subScrollSet()
                subShowEditor()
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property RowHeaders As MRowHeaders
            Get
                Return mobjRowHead
            End Get
        End Property
        Public ReadOnly Property RowFooters As New MRowFooters
        Public ReadOnly Property ColumnHeaders As MColumnHeaders
            Get
                Return mobjTpl.ColumnHeaders
            End Get
        End Property
        Public ReadOnly Property MRows As MRowCollection
            Get
                Return mobjRows
            End Get
        End Property
        Public ReadOnly Property Shortcuts As New MShortcuts
        Public Property ScrollBars As ScrollBars

        Private menmEditType As EditType
        Public Property EditType As EditType
            Get
                Return menmEditType
            End Get
            Set(ByVal value As EditType)
                menmEditType = value
                subShowEditor()
            End Set
        End Property

        Public Property Template As Template
            Get
                Return mobjTpl
            End Get
            Set(ByVal value As Template)
                mobjTpl = value
                subShowEditor()
                Invalidate()
            End Set
        End Property

        Public Property AlternateMRowColor As Boolean
        Public Property MRowColorPattern As Color()
        Public Property KeepHighlighted As Boolean
        Public Property HighlightEditText As Boolean
        Public Property ExitOnArrows As Boolean
        Public Property AllowUserToAddMRows As Boolean

        Public Property ActiveMRowIndex As Integer
            Get
                Return mintRow
            End Get
            Set(ByVal value As Integer)
                subMoveTo(value, mintCell, MoveStatus.JumpMove)
            End Set
        End Property

        Public Property ActiveCellKey As String
            Get
                If mintRow < 0 Then Return ""
                Return mobjTpl.mlstCell(mintCell).mstrKey
            End Get
            Set(ByVal value As String)
                If mintRow >= 0 Then subMoveTo(mintRow, mobjTpl.fncIndex(value), MoveStatus.JumpMove)
            End Set
        End Property

        Public Property ActivePosition As MPosition
            Get
                If mintRow < 0 Then Return Nothing
                Return New MPosition(mintRow, mobjTpl.mlstCell(mintCell).mintCol, mobjTpl.mlstCell(mintCell).mintRow)
            End Get
            Set(ByVal value As MPosition)
                Dim cel As MCell = mobjTpl.Cells(value.mintColumn, value.mintRow)
                subMoveTo(value.mintMRow, mobjTpl.mlstCell.IndexOf(cel), MoveStatus.JumpMove)
            End Set
        End Property

        Public ReadOnly Property ActiveCell As MCell
            Get
                If mintRow < 0 Then Return Nothing
                Return mlstRow(mintRow).mlstCell(mintCell)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal intMRow As Integer, ByVal strCellKey As String) As MCell
            Get
                Return mlstRow(intMRow).mlstCell(mobjTpl.fncIndex(strCellKey))
            End Get
        End Property
#End Region

#Region "操作"
        '全行の値・色・見出しを初期化
        Public Sub Clear()
            For Each objRow As MRow In mlstRow
                For i As Integer = 0 To objRow.mlstCell.Count - 1
                    objRow.mlstCell(i) = mobjTpl.mlstCell(i).fncNew(Me)
                Next
                objRow.BackColor = Color.Empty
                objRow.Enabled = True
                objRow.mobjHead.Caption = ""
            Next
            subShowEditor()
        End Sub

        Public Sub KeyAction(ByVal action As MKeyAction)
            If mlstRow.Count = 0 Then Exit Sub
            Select Case action
                Case MKeyAction.SelectNextRow, MKeyAction.MoveRight, MKeyAction.TabRight
                    subMoveNext(1, MoveStatus.RightMove)
                Case MKeyAction.MoveLeft, MKeyAction.ShiftTab
                    subMoveNext(-1, MoveStatus.LeftMove)
                Case MKeyAction.CtrlEnd                     '最終行の最後の入力セル
                    Dim intLast As Integer = mlstRow.Count - 1
                    Dim k As Integer = mobjTpl.mlstCell.Count - 1
                    Do While k > 0 AndAlso Not fncCanStop(intLast, k)
                        k -= 1
                    Loop
                    subMoveTo(intLast, k, MoveStatus.JumpMove)
                Case MKeyAction.Enter                       '編集開始
                    mtxtEdit.Focus()
                    mtxtEdit.SelectAll()
            End Select
        End Sub

        Private Function fncCanStop(ByVal r As Integer, ByVal k As Integer) As Boolean
            Return Not mobjTpl.mlstCell(k).mblnRO AndAlso mlstRow(r).Enabled AndAlso mlstRow(r).mlstCell(k).Enabled
        End Function

        '次(前)の入力できるセルへ。行末で次の行へ回る
        Private Sub subMoveNext(ByVal intDir As Integer, ByVal enmStatus As MoveStatus)
            Dim r As Integer = mintRow
            Dim k As Integer = mintCell
            Dim n As Integer = mobjTpl.mlstCell.Count
            Do
                k += intDir
                If k >= n Then r += 1 : k = 0
                If k < 0 Then r -= 1 : k = n - 1
                If r < 0 OrElse r >= mlstRow.Count Then Exit Sub
            Loop Until fncCanStop(r, k)
            subMoveTo(r, k, enmStatus)
        End Sub

        '上下の使える行の同じセルへ
        Private Sub subMoveRow(ByVal intDir As Integer)
            Dim r As Integer = mintRow + intDir
            Do While r >= 0 AndAlso r < mlstRow.Count AndAlso Not mlstRow(r).Enabled
                r += intDir
            Loop
            If r >= 0 AndAlso r < mlstRow.Count Then subMoveTo(r, mintCell, If(intDir < 0, MoveStatus.UpMove, MoveStatus.DownMove))
        End Sub

        'アクティブセルの移動。LeaveCell が Cancel ならそのまま
        Friend Function subMoveTo(ByVal r As Integer, ByVal k As Integer, ByVal enmStatus As MoveStatus) As Boolean
            If r < 0 OrElse r >= mlstRow.Count OrElse k < 0 Then Return False
            If r = mintRow AndAlso k = mintCell Then Return True
            If mintRow >= 0 AndAlso Not mblnInLeave Then
                Dim e As New MLeaveCellEventArgs With {.MoveStatus = enmStatus}
                mblnInLeave = True
                Try
                    RaiseEvent LeaveCell(Me, e)
                Finally
                    mblnInLeave = False
                End Try
                If e.Cancel Then
                    subShowEditor()
                    Return False
                End If
                If r >= mlstRow.Count Then Return False
            End If
            mintRow = r
            mintCell = k
            If mintRow < mintTop Then mintTop = mintRow
            If mintRow >= mintTop + fncRowsVisible() Then mintTop = mintRow - fncRowsVisible() + 1
            subScrollSet()
            subShowEditor()
            Invalidate()
            RaiseEvent EnterEdit(Me, New MEnterEditEventArgs)
            Return True
        End Function

        Private Sub subNotify()
            If mintRow < 0 OrElse menmEditType = EditType.ReadOnly OrElse Not fncCanStop(mintRow, mintCell) Then Exit Sub
            Dim ed As Editor = ActiveCell.Editor
            If TypeOf ed Is CheckBoxEditor Then
                RaiseEvent CellNotify(Me, New MCellNotifyEventArgs With {.Name = CellNotifyEvents.CheckBoxClick})
            ElseIf TypeOf ed Is ButtonEditor Then
                RaiseEvent CellNotify(Me, New MCellNotifyEventArgs With {.Name = CellNotifyEvents.ButtonClick})
            End If
        End Sub
#End Region

#Region "エディタ"
        Private Function fncEditable() As Boolean
            If mintRow < 0 Then Return False
            Dim ed As Editor = ActiveCell.Editor
            Return (TypeOf ed Is TextEditor OrElse TypeOf ed Is NumberEditor OrElse TypeOf ed Is ComboBoxEditor) AndAlso Not mobjTpl.mlstCell(mintCell).mblnRO
        End Function

        'アクティブセルの値をエディタへ (入力できないセルは見えない所へ)
        Private Sub subShowEditor()
            mblnLoad = True
            If fncEditable() Then
                Dim cel As MCell = ActiveCell
                Dim ted As TextEditor = TryCast(cel.Editor, TextEditor)
                mtxtEdit.MaxLength = If(ted Is Nothing OrElse ted.LengthAsByte OrElse ted.MaxLength = 0, 32767, ted.MaxLength)
                mtxtEdit.ReadOnly = menmEditType = EditType.ReadOnly OrElse Not fncCanStop(mintRow, mintCell)
                mtxtEdit.TextAlign = If(TypeOf cel.Editor Is NumberEditor, HorizontalAlignment.Right, HorizontalAlignment.Left)
                mtxtEdit.Text = cel.fncFormat(True)
                Dim rct As Rectangle = fncRect(mintRow, mintCell)
                rct.Inflate(-2, -2)
                If mintRow < mintTop OrElse mintRow >= mintTop + fncRowsVisible() Then rct.X = -2000
                mtxtEdit.Bounds = rct
                mtxtEdit.BackColor = fncBack(mintRow)
                If HighlightEditText Then mtxtEdit.SelectAll()
            Else
                mtxtEdit.Text = ""
                mtxtEdit.ReadOnly = True
                mtxtEdit.Left = -2000
            End If
            mblnLoad = False
        End Sub

        '値を設定されたとき
        Friend Sub subCellChanged(ByVal cel As MCell)
            If Not mblnLoad AndAlso (cel Is Nothing OrElse cel Is ActiveCell) Then subShowEditor()
            Invalidate()
        End Sub

        Private Sub mtxtEdit_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mtxtEdit.TextChanged
            If mblnLoad OrElse Not fncEditable() Then Exit Sub
            mblnLoad = True
            ActiveCell.Text = mtxtEdit.Text
            mblnLoad = False
        End Sub

        Private Sub mtxtEdit_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles mtxtEdit.KeyPress
            If Char.IsControl(e.KeyChar) OrElse Not fncEditable() Then Exit Sub
            Dim ed As Editor = ActiveCell.Editor
            If TypeOf ed Is NumberEditor Then
                e.Handled = Not (Char.IsDigit(e.KeyChar) OrElse "-.,".Contains(e.KeyChar))
            ElseIf TypeOf ed Is TextEditor AndAlso CType(ed, TextEditor).LengthAsByte Then
                Dim strNew As String = mtxtEdit.Text.Remove(mtxtEdit.SelectionStart, mtxtEdit.SelectionLength) & e.KeyChar
                e.Handled = fncByteLen(strNew) > CType(ed, TextEditor).MaxLength
            End If
        End Sub

        'Shift-JIS のバイト数 (半角カナ以外の全角は 2)
        Private Shared Function fncByteLen(ByVal strText As String) As Integer
            Return strText.Sum(Function(c) If(AscW(c) < &H80 OrElse (AscW(c) >= &HFF61 AndAlso AscW(c) <= &HFF9F), 1, 2))
        End Function

        Private Sub mtxtEdit_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles mtxtEdit.KeyDown
            OnKeyDown(e)
        End Sub

        Private Sub mtxtEdit_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mtxtEdit.MouseDown
            OnMouseDown(New MouseEventArgs(e.Button, e.Clicks, e.X + mtxtEdit.Left, e.Y + mtxtEdit.Top, e.Delta))
        End Sub

        'キー: フォームの KeyDown の後、移動・選択・チェック
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse mintRow < 0 Then Exit Sub
            Dim acts() As MKeyAction = Nothing
            If Shortcuts.mdicKey.TryGetValue(e.KeyData, acts) Then
                For Each act As MKeyAction In acts
                    KeyAction(act)
                Next
            Else
                Select Case e.KeyData
                    Case Keys.Enter, Keys.Tab
                        KeyAction(MKeyAction.TabRight)
                    Case Keys.Shift Or Keys.Tab
                        KeyAction(MKeyAction.ShiftTab)
                    Case Keys.Right, Keys.Left
                        If Not ExitOnArrows Then Exit Sub
                        KeyAction(If(e.KeyData = Keys.Right, MKeyAction.MoveRight, MKeyAction.MoveLeft))
                    Case Keys.Up, Keys.Down
                        subMoveRow(If(e.KeyData = Keys.Up, -1, 1))
                    Case Keys.Shift Or Keys.Up, Keys.Shift Or Keys.Down
                        subSelectItem(If(e.KeyData = (Keys.Shift Or Keys.Up), -1, 1))
                    Case Keys.Space
                        If fncEditable() Then Exit Sub
                        subNotify()
                    Case Else
                        Exit Sub
                End Select
            End If
            e.Handled = True
            e.SuppressKeyPress = True
        End Sub

        'コンボの項目を前後に
        Private Sub subSelectItem(ByVal intDir As Integer)
            Dim ed As ComboBoxEditor = TryCast(ActiveCell.Editor, ComboBoxEditor)
            If ed Is Nothing OrElse ed.Items.Count = 0 OrElse mtxtEdit.ReadOnly Then Exit Sub
            Dim i As Integer = ed.Items.IndexOf(ActiveCell.Text) + intDir
            ActiveCell.Text = CStr(ed.Items(Math.Max(0, Math.Min(ed.Items.Count - 1, i))))
        End Sub

        Private mblnInEnter As Boolean
        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If mintRow < 0 OrElse mblnInEnter Then Exit Sub
            mblnInEnter = True
            mtxtEdit.Focus()
            mblnInEnter = False
            RaiseEvent EnterEdit(Me, New MEnterEditEventArgs)
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            If mintRow >= 0 Then mtxtEdit.Focus()
        End Sub
#End Region

#Region "マウス・スクロール"
        'クリックでセル移動、チェック・ボタンは通知。同じセルの2回目はダブルクリック
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Dim blnDouble As Boolean = False
            For r As Integer = mintTop To Math.Min(mlstRow.Count, mintTop + fncRowsVisible()) - 1
                For k As Integer = 0 To mobjTpl.mlstCell.Count - 1
                    If fncRect(r, k).Contains(e.Location) AndAlso fncCanStop(r, k) Then
                        blnDouble = r = mintClickRow AndAlso k = mintClickCell AndAlso
                            (Now - mdtmClick).TotalMilliseconds <= SystemInformation.DoubleClickTime
                        mdtmClick = If(blnDouble, Date.MinValue, Now)
                        mintClickRow = r
                        mintClickCell = k
                        If Not ContainsFocus Then mtxtEdit.Focus() '先にグリッドへ入る (EnterEdit は今のセル)
                        If subMoveTo(r, k, MoveStatus.JumpMove) Then
                            If e.Button = MouseButtons.Left AndAlso e.Clicks = 1 AndAlso fncOnGrid(e) Then subNotify()
                        End If
                    End If
                Next
            Next
            MyBase.OnMouseDown(e)
            If blnDouble Then OnDoubleClick(EventArgs.Empty)
        End Sub

        'エディタ上のクリックはチェック・ボタンではない
        Private Function fncOnGrid(ByVal e As MouseEventArgs) As Boolean
            Return Not mtxtEdit.Bounds.Contains(e.Location)
        End Function

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            mvsbScroll.Value = Math.Max(0, Math.Min(mvsbScroll.Maximum - mvsbScroll.LargeChange + 1, mvsbScroll.Value - Math.Sign(e.Delta)))
        End Sub

        Private Sub mvsbScroll_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mvsbScroll.ValueChanged
            mintTop = mvsbScroll.Value
            subShowEditor()
            Invalidate()
        End Sub

        Private Function fncRowsVisible() As Integer
            Return Math.Max(1, (Height - 2 * mcintRH) \ (2 * mcintRH))
        End Function

        Private Sub subScrollSet()
            mvsbScroll.Maximum = Math.Max(0, mlstRow.Count - 1)
            mvsbScroll.LargeChange = fncRowsVisible()
            mintTop = Math.Max(0, Math.Min(mintTop, mlstRow.Count - fncRowsVisible()))
            mvsbScroll.Value = Math.Min(mintTop, mvsbScroll.Maximum)
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            If mobjTpl Is Nothing Then Exit Sub
            subScrollSet()
            subShowEditor()
            Invalidate()
        End Sub
#End Region

#Region "描画"
        Private Function fncRect(ByVal r As Integer, ByVal k As Integer) As Rectangle
            Dim cel As MCell = mobjTpl.mlstCell(k)
            Dim intW As Integer = mobjTpl.fncLeft(cel.mintCol + cel.mintSpan) - mobjTpl.fncLeft(cel.mintCol)
            Return New Rectangle(mcintHW + mobjTpl.fncLeft(cel.mintCol), (2 + 2 * (r - mintTop) + cel.mintRow) * mcintRH, intW, mcintRH)
        End Function

        Private Function fncBack(ByVal r As Integer) As Color
            If mlstRow(r).BackColor <> Color.Empty Then Return mlstRow(r).BackColor
            If AlternateMRowColor AndAlso MRowColorPattern IsNot Nothing Then Return MRowColorPattern(r Mod MRowColorPattern.Length)
            Return Color.White
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If mobjTpl Is Nothing Then Exit Sub
            Dim g As Graphics = e.Graphics
            Const fmtC As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine
            '列見出し
            g.FillRectangle(SystemBrushes.Control, 0, 0, mcintHW + mobjTpl.fncLeft(mobjTpl.mintWidth.Length), 2 * mcintRH)
            For Each cel As MCell In mobjTpl.mlstCell
                Dim rct As New Rectangle(mcintHW + mobjTpl.fncLeft(cel.mintCol), cel.mintRow * mcintRH, mobjTpl.fncLeft(cel.mintCol + cel.mintSpan) - mobjTpl.fncLeft(cel.mintCol), mcintRH)
                g.FillRectangle(SystemBrushes.Control, rct)
                g.DrawRectangle(SystemPens.ControlDark, rct)
                TextRenderer.DrawText(g, CStr(mobjTpl.ColumnHeaders(cel.mintCol, cel.mintRow).Value), Font, rct, SystemColors.ControlText, fmtC)
            Next
            '明細
            For r As Integer = mintTop To Math.Min(mlstRow.Count, mintTop + fncRowsVisible() + 1) - 1
                Dim rctHead As New Rectangle(0, (2 + 2 * (r - mintTop)) * mcintRH, mcintHW, 2 * mcintRH)
                Using br As New SolidBrush(fncBack(r))
                    g.FillRectangle(br, mcintHW, rctHead.Y, mobjTpl.fncLeft(mobjTpl.mintWidth.Length), rctHead.Height)
                End Using
                g.FillRectangle(SystemBrushes.Control, rctHead)
                g.DrawRectangle(SystemPens.ControlDark, rctHead)
                TextRenderer.DrawText(g, mlstRow(r).mobjHead.Caption, Font, rctHead, SystemColors.ControlText, fmtC)
                For k As Integer = 0 To mobjTpl.mlstCell.Count - 1
                    Dim cel As MCell = mlstRow(r).mlstCell(k)
                    Dim rct As Rectangle = fncRect(r, k)
                    Using br As New SolidBrush(fncBack(r))
                        g.FillRectangle(br, rct)
                    End Using
                    Dim colFore As Color = If(fncCanStop(r, k) OrElse mobjTpl.mlstCell(k).mblnRO, ForeColor, SystemColors.GrayText)
                    If TypeOf cel.Editor Is CheckBoxEditor Then
                        ControlPaint.DrawCheckBox(g, rct.X + (rct.Width - 13) \ 2, rct.Y + 2, 13, 13, If(CInt(cel.Value) <> 0, ButtonState.Checked, ButtonState.Normal))
                    ElseIf TypeOf cel.Editor Is ButtonEditor Then
                        Dim rctBtn As Rectangle = Rectangle.Inflate(rct, -1, -1)
                        ControlPaint.DrawButton(g, rctBtn, ButtonState.Normal)
                        TextRenderer.DrawText(g, cel.mstrKey, Font, rctBtn, colFore, fmtC)
                    Else
                        Dim fmt As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or
                            If(TypeOf cel.Editor Is NumberEditor, TextFormatFlags.Right, TextFormatFlags.Left)
                        TextRenderer.DrawText(g, cel.Text, Font, rct, colFore, fmt)
                    End If
                    g.DrawRectangle(Pens.Silver, rct)
                    If r = mintRow AndAlso k = mintCell Then
                        Using pen As New Pen(Color.Blue, 2)
                            g.DrawRectangle(pen, Rectangle.Inflate(rct, -1, -1))
                        End Using
                    End If
                Next
            Next
        End Sub
#End Region

        '入力用 TextBox: Enter・Tab・矢印もグリッドの KeyDown へ
        Private Class EditBox
            Inherits TextBox
            Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
                Select Case keyData And Keys.KeyCode
                    Case Keys.Enter, Keys.Tab, Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Home, Keys.Space
                        Return True
                End Select
                Return MyBase.IsInputKey(keyData)
            End Function
        End Class
    End Class
End Namespace
