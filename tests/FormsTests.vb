Option Strict Off
Option Explicit On
Imports System.Reflection
Imports GrapeCity.Win.ElTabelle

''' <summary>
''' 明細から開くダイアログ（frmCM・frmLabelList・frmJanList）で選んだ値が、frmMT0322 の呼出し側を通って明細に入ること。
''' ダイアログはテスト内のタイマーが Application.OpenForms から見つけて答える（5秒で見つからなければ閉じる）。
''' </summary>
Public Class FormsTests
    Implements IDisposable

    Private mfrm As frmMT0322

    Public Sub New()
        TestEnv.Start()
        mfrm = New frmMT0322
        mfrm.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mfrm.Dispose()
    End Sub

    Private Function fncCall(strName As String, ParamArray objArgs() As Object) As Object
        Return GetType(frmMT0322).GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mfrm, objArgs)
    End Function

    '型 T のダイアログが開いたら subAnswer で答える（答えに失敗したら閉じる）。5秒で開かなければ、開いている他の画面を閉じる
    Private Sub subAnswer(Of T As Form)(subAnswer As Action(Of T))
        Dim tmr As New Timer With {.Interval = 50}
        Dim dtmEnd As Date = Now.AddSeconds(5)
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms
                                     If TypeOf frm Is T AndAlso frm.Visible Then
                                         tmr.Stop()
                                         Try
                                             subAnswer(CType(frm, T))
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

    <Fact>
    Public Sub コメントボタンで選んだコメントが明細に入る()
        mfrm.mrsMEISAI.MaxMRows = 1
        mfrm.mrsMEISAI.ActiveCellKey = "CM"
        subAnswer(Of frmCM)(Sub(frm)
                                frm.txtCM1.Text = "5"
                                frm.AcceptButton.PerformClick()
                            End Sub)
        fncCall("mrsSITZM_CellNotify", mfrm.mrsMEISAI, New MCellNotifyEventArgs With {.Name = CellNotifyEvents.ButtonClick})
        Assert.Equal(5, gudtMeisai(1).intCM1)
    End Sub

    <Fact>
    Public Sub ラベル一覧で選んだレイアウト番号がTAGに入る()
        mfrm.mrsMEISAI.MaxMRows = 1
        mfrm.mrsMEISAI.ActiveCellKey = "TAG"
        subAnswer(Of frmLabelList)(Sub(frm)
                                       Dim lst As ListBox = frm.Controls.OfType(Of ListBox).First
                                       lst.SelectedIndex = lst.FindString("  3")
                                       frm.AcceptButton.PerformClick()
                                   End Sub)
        Assert.Equal(3, fncCall("fncShowMaster", False))
        Assert.Equal("3", mfrm.mrsMEISAI.Item(0, "TAG").Text)
    End Sub

    <Fact>
    Public Sub 同一品番一覧で選んだ商品が明細に入る()
        TestEnv.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, NM, MAKER, BUMON, SIIRE, TEIKA, DKIN, UKIN, HINBAN, COLOR, SSIZE) " &
                     "VALUES (1, 1, 4901234567917, 'コットンシャツ', 1, 10, 1, 3900, 1800, 3900, 'CS-100', 'ブラック', 'Ｌ')")
        mfrm.txtTenpo.Text = "1"
        mfrm.txtSiire.Text = "1"
        mfrm.mrsMEISAI.MaxMRows = 1
        gudtMeisai(1).intMAKER = 1
        mfrm.mrsMEISAI.ActiveCellKey = "HINBAN"
        mfrm.mrsMEISAI.ActiveCell.Text = "CS-100"
        subAnswer(Of frmJanList)(Sub(frm)
                                     Dim lvw As ListView = frm.Controls.OfType(Of ListView).First
                                     lvw.Items(1).Selected = True       '原単価順の2件目
                                     frm.AcceptButton.PerformClick()
                                 End Sub)
        fncCall("fncShowMaster", False)
        Assert.Equal(4901234567917, gudtMeisai(1).lngJAN)
    End Sub

End Class
