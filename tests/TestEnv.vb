Imports System.Data.OracleClient

''' <summary>
''' Shared test setup: a fresh database made from the schema and seed, opened through the program's own start path.
''' </summary>
Public Module TestEnv
    Public ReadOnly DbFile As String = IO.Path.Combine(Application.StartupPath, "MT0322_test.db")

    ''' <summary>
    ''' Deletes the test database and starts as Main does (fncStartMain, fncInitDB) on a new one. The common settings
    ''' and the screen definition are first copied again from src/INI, because closing the main window and F17 write them.
    ''' </summary>
    Public Sub Start()
        If gobjCommDB IsNot Nothing Then gobjCommDB.mcnnMate.Close()
        IO.File.Delete(DbFile)
        For Each strName As String In {"共通設定.xml", "MT0322_仕入入力.xml"}
            ' The tests run on their own database, with the confirmation before F12 switched off.
            IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "INI", strName),
                                 IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "..", "..", "..", "..", "src", "INI", strName)) _
                                 .Replace("<Xml実行チェック>True<", "<Xml実行チェック>False<").Replace("MT0322.db", DbFile))
        Next
        gobjCommDB = New clsCommDB.mclsCommDB
        Assert.True(fncStartMain())
        Assert.Equal("", fncInitDB())
    End Sub

    ''' <summary>Runs one statement (Oracle SQL, through the stand-in) on the program's connection; its :names take objValues in order.</summary>
    Public Function Exec(strSQL As String, ParamArray objValues() As Object) As Integer
        Return fncCommand(strSQL, objValues).ExecuteNonQuery()
    End Function

    ''' <summary>First column of the first row, or Nothing.</summary>
    Public Function Scalar(strSQL As String, ParamArray objValues() As Object) As Object
        Return fncCommand(strSQL, objValues).ExecuteScalar()
    End Function

    ''' <summary>A row of strTable: the columns strCols ("A, B, …") take objValues.</summary>
    Public Sub Insert(strTable As String, strCols As String, ParamArray objValues() As Object)
        Exec("INSERT INTO " & strTable & " (" & strCols & ") VALUES (:" & strCols.Replace(", ", ", :") & ")", objValues)
    End Sub

    Private Function fncCommand(strSQL As String, objValues() As Object) As OracleCommand
        Dim cmd As New OracleCommand(strSQL, gobjCommDB.mcnnMate)
        Dim mtcNames As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(strSQL, ":(\w+)")
        For i As Integer = 0 To objValues.Length - 1
            cmd.Parameters.AddWithValue(mtcNames(i).Groups(1).Value, objValues(i))
        Next
        Return cmd
    End Function
End Module

''' <summary>
''' Base of the tests that work on the main window: a fresh database, frmMT0322 opened as the program opens it,
''' every message box closed by a timer with the answer mdlgMsgAnswer and its text kept in mlstMsg (Mono's
''' MessageBoxForm), dialogs answered from inside the test (subAnswer) and any other dialog closed after 10 seconds,
''' so that nothing can hang.
''' </summary>
Public MustInherit Class FormTest
    Implements IDisposable

    Protected mfrm As frmMT0322
    Protected mlstMsg As New List(Of String)
    Protected mdlgMsgAnswer As DialogResult = DialogResult.Cancel
    Private WithEvents mtmrMsg As New Timer With {.Interval = 50}
    Private mdicDialog As New Dictionary(Of Form, Date)

    Protected Sub New()
        TestEnv.Start()
        mfrm = New frmMT0322
        mfrm.Show()
        Application.DoEvents()
        mtmrMsg.Start()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        mtmrMsg.Stop()
        NnsTextBox.NnsTextBox.NnsExitCheckSh = True
        mfrm.Dispose()
    End Sub

    Private Sub mtmrMsg_Tick(sender As Object, e As EventArgs) Handles mtmrMsg.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray
            If frm.GetType.Name = "MessageBoxForm" Then
                mlstMsg.Add(CStr(frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)))
                frm.DialogResult = mdlgMsgAnswer
                frm.Close()
            ElseIf frm IsNot mfrm AndAlso frm.Modal Then
                ' a dialog that nobody answers is closed after 10 seconds, so that the test fails instead of hanging
                If Not mdicDialog.ContainsKey(frm) Then mdicDialog(frm) = Now
                If Now > mdicDialog(frm).AddSeconds(10) Then frm.Close()
            End If
        Next
    End Sub

    ''' <summary>Calls a private member of the main window.</summary>
    Protected Function fncCall(strName As String, ParamArray objArgs() As Object) As Object
        Return GetType(frmMT0322).GetMethod(strName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mfrm, objArgs)
    End Function

    ''' <summary>A key pressed on the main window (its KeyPreview handler).</summary>
    Protected Sub subKey(keyData As Keys)
        fncCall("frmMT0322_KeyDown", mfrm, New KeyEventArgs(keyData))
        Application.DoEvents()
    End Sub

    ''' <summary>A function key pressed with Shift held (F1～F12 → F13～F24).</summary>
    Protected Sub subShiftKey(keyData As Keys)
        subKey(Keys.ShiftKey Or Keys.Shift)
        subKey(keyData Or Keys.Shift)
        fncCall("frmMT0322_KeyUp", mfrm, New KeyEventArgs(Keys.ShiftKey))
    End Sub

    ''' <summary>
    ''' Text typed into a control (Nothing leaves it; the grid means its input TextBox) and a key sent to it as
    ''' WM_KEYDOWN: the form's KeyPreview, then the control's KeyDown (and the grid's move).
    ''' </summary>
    Protected Sub subType(ctl As Control, strText As String, Optional key As Keys = Keys.Enter)
        If ctl Is mfrm.mrsMEISAI Then ctl = mfrm.mrsMEISAI.Controls.OfType(Of TextBox).First Else ctl.Focus()
        Application.DoEvents()
        If strText IsNot Nothing Then ctl.Text = strText
        GetType(Control).GetMethod("ProcessKeyMessage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(ctl, {Message.Create(ctl.Handle, &H100, New IntPtr(key), IntPtr.Zero)})
        Application.DoEvents()
    End Sub

    ''' <summary>The header as a clerk types it: supplier 1, then the slip number (blank: numbered) and Enter.</summary>
    Protected Sub subHead(Optional strDenp As String = "")
        subType(mfrm.txtSiire, "1")
        subType(mfrm.txtDenp, strDenp)
    End Sub

    ''' <summary>
    ''' When a dialog of type T opens, actAnswer answers it (it is closed when that fails); when none opens within
    ''' 5 seconds, every other window is closed.
    ''' </summary>
    Protected Sub subAnswer(Of T As Form)(actAnswer As Action(Of T))
        Dim tmr As New Timer With {.Interval = 50}
        Dim dtmEnd As Date = Now.AddSeconds(5)
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms
                                     If TypeOf frm Is T AndAlso frm.Visible Then
                                         tmr.Stop()
                                         Try
                                             actAnswer(CType(frm, T))
                                         Catch
                                             frm.Close()
                                         End Try
                                         Exit Sub
                                     End If
                                 Next
                                 If Now < dtmEnd Then Exit Sub
                                 tmr.Stop()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray
                                     If frm IsNot mfrm Then frm.Close()
                                 Next
                             End Sub
        tmr.Start()
    End Sub
End Class
