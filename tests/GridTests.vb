Option Strict Off
Option Explicit On
Imports System.Reflection
Imports GrapeCity.Win.ElTabelle

''' <summary>
''' 明細グリッド mrsMEISAI に店員がキーで入力したとき、frmMT0322 のハンドラ（LeaveCell・CellNotify）を通って明細と合計が動くこと。
''' キーはグリッドの入力 TextBox に WM_KEYDOWN として渡す（フォームの KeyPreview → グリッドの KeyDown → 移動）。
''' </summary>
Public Class GridTests
    Implements IDisposable

    Private mfrm As frmMT0322
    Private mtmrGuard As Timer

    Public Sub New()
        TestEnv.Start()
        mfrm = New frmMT0322
        mfrm.Show()
        Application.DoEvents()
        ' 思わぬ確認メッセージで止まらないよう、10秒たっても開いている他の画面は閉じる
        mtmrGuard = New Timer With {.Interval = 10000}
        AddHandler mtmrGuard.Tick, Sub()
                                       For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray
                                           If frm IsNot mfrm Then frm.Close()
                                       Next
                                   End Sub
        mtmrGuard.Start()
        ' 新規伝票: 仕入先 1 を入れて伝票番号で Enter（空白は自動採番）→ 明細の "*" 行へ
        mfrm.txtSiire.Text = "1"
        fncCall("txtSiire_Validated", mfrm.txtSiire, EventArgs.Empty)
        fncCall("txtDenp_KeyDown", mfrm.txtDenp, New KeyEventArgs(Keys.Enter))
        Assert.Equal(1, mfrm.mrsMEISAI.MaxMRows)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mtmrGuard.Dispose()
        mfrm.Dispose()
    End Sub

    Private Function fncCall(strName As String, ParamArray objArgs() As Object) As Object
        Return GetType(frmMT0322).GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mfrm, objArgs)
    End Function

    '入力 TextBox に文字を入れ、キーを押す
    Private Sub subKey(strText As String, key As Keys)
        Dim txt As TextBox = mfrm.mrsMEISAI.Controls.OfType(Of TextBox).First
        If strText IsNot Nothing Then txt.Text = strText
        Dim msg As Message = Message.Create(txt.Handle, &H100, New IntPtr(key), IntPtr.Zero)
        GetType(Control).GetMethod("ProcessKeyMessage", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(txt, New Object() {msg})
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub JANと数量を入れると商品マスタから明細が埋まり合計が出て次の星行が増える()
        With mfrm.mrsMEISAI
            Assert.Equal("JAN", .ActiveCellKey)
            subKey("4901234567894", Keys.Enter)
            Assert.Equal("コットンシャツ", .Item(0, "JAN_NM").Text)
            Assert.Equal(1500D, .Item(0, "DKIN").Value)
            Assert.Equal("KOSU", .ActiveCellKey)        '商品が決まると数量へ

            subKey("2", Keys.Enter)
            Assert.Equal(3000D, .Item(0, "DKEI").Value)
            Assert.Equal("2", mfrm.lblTkosu.Text)
            Assert.Equal("3,000", mfrm.lblTDkei.Text)
            Assert.Equal(2, .MaxMRows)
            Assert.Equal("1", .RowHeaders(0, 0, 0).Caption)
            Assert.Equal("*", .RowHeaders(1, 0, 0).Caption)
        End With
    End Sub

    <Fact>
    Public Sub 登録にないカラーでは取り消されてセルに留まる()
        With mfrm.mrsMEISAI
            .ActiveCellKey = "COLOR"
            subKey("9", Keys.Enter)
            Assert.Equal("COLOR", .ActiveCellKey)
            subKey("   2 : ブラック", Keys.Enter)
            Assert.Equal("SIZE", .ActiveCellKey)
            Assert.Equal(2, gudtMeisai(1).intCOLONO)
        End With
    End Sub

    <Fact>
    Public Sub 取消をチェックすると行が合計から外れる()
        With mfrm.mrsMEISAI
            subKey("4901234567894", Keys.Enter)
            subKey("2", Keys.Enter)
            .ActiveMRowIndex = 0
            .ActiveCellKey = "chkDelete"
            subKey(Nothing, Keys.Space)
            Assert.Equal(1, .Item(0, "chkDelete").Value)
            Assert.Equal("0", mfrm.lblTkosu.Text)
            subKey(Nothing, Keys.Space)
            Assert.Equal("2", mfrm.lblTkosu.Text)
        End With
    End Sub
End Class
