Option Strict Off
Option Explicit On
Imports System.Reflection

''' <summary>
''' modMyTool・modMT0322MF_Get の関数と、F17 で保存した画面定義 Xml の読み直し。
''' </summary>
Public Class ToolTests

    <Fact>
    Public Sub fncCheck_CInt_は区切りを外し数字でなければ0()
        Assert.Equal(20261215, fncCheck_CInt("2026/12/15"))
        Assert.Equal(1234, fncCheck_CInt("1,234"))
        Assert.Equal(0, fncCheck_CInt("12a"))
    End Sub

    <Fact>
    Public Sub fncRound_は切捨_四捨五入_切上()
        Assert.Equal(12D, fncRound(12.5D, 0, 0))
        Assert.Equal(13D, fncRound(12.5D, 0, 1))
        Assert.Equal(-13D, fncRound(-12.5D, 0, 1))
        Assert.Equal(12.35D, fncRound(12.341D, 2, 2))
    End Sub

    <Fact>
    Public Sub 税込額と税抜額は伝票日付の税率()
        TestEnv.Start()
        '部門 10 は税区分 0：20191001 から 8% → 10%
        Assert.Equal(1080D, fncGet税込額(1000D, 0, 10, 20190930))
        Assert.Equal(1100D, fncGet税込額(1000D, 0, 10, 20191001))
        Assert.Equal(1000D, fncGet税抜額(1080D, 0, 10, 20190930))
        Assert.Equal(1000D, fncGet税抜額(1100D, 0, 10, 20191001))
    End Sub

    <Fact>
    Public Sub fncGetNM_MyTable_は無いコードで未登録()
        TestEnv.Start()
        subMF_Index_Get_Tenpo(Nothing)
        Assert.Equal("本店", fncGetNM_MyTable(gdtbTENPO, 1))
        Assert.Equal("未登録", fncGetNM_MyTable(gdtbTENPO, 99998))
    End Sub

    <Fact>
    Public Sub F17で保存した画面定義を読み直す()
        Dim strFile As String = IO.Path.Combine(Application.StartupPath, "INI", "MT0322_仕入入力.xml")
        Dim strSave As String = IO.File.ReadAllText(strFile)
        TestEnv.Start()
        Dim frm As New frmMT0322
        Try
            frm.Show()
            Application.DoEvents()
            '備考を非表示（レベル 0）にして F17 の設定画面を登録で閉じる
            gudt項目(KeyCtrl.備考).intLevel = 0
            gudt項目(KeyCtrl.備考).strMemo1 = "メモ欄"
            Dim tmr As New Timer With {.Interval = 50}
            AddHandler tmr.Tick, Sub()
                                     For Each f As Form In Application.OpenForms
                                         If TypeOf f Is frmMT0322_設定 AndAlso f.Visible Then tmr.Stop() : f.DialogResult = DialogResult.Yes : Exit Sub
                                     Next
                                 End Sub
            tmr.Start()
            subCall(frm, "CntFP_cntFkey_Down", 17)
            tmr.Stop()
            Assert.False(frm.txtBiko.Visible)

            '書き換えた項目管理表をファイルから戻す
            gudt項目(KeyCtrl.備考).intLevel = 1
            gudt項目(KeyCtrl.備考).strMemo1 = ""
            subCall(frm, "subXml_画面定義_Read")
            Assert.Equal(0, gudt項目(KeyCtrl.備考).intLevel)
            Assert.Equal("メモ欄", gudt項目(KeyCtrl.備考).strMemo1)
            Assert.Equal("仕入 入力", gudt項目(0).strName)
        Finally
            frm.Dispose()
            IO.File.WriteAllText(strFile, strSave)
        End Try
    End Sub

    Private Sub subCall(frm As frmMT0322, strName As String, ParamArray objArgs() As Object)
        GetType(frmMT0322).GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, objArgs)
    End Sub
End Class
