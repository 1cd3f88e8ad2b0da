Option Strict Off
Option Explicit On

''' <summary>
''' 参照ダイアログ（frmMASTER_GET・frmDENP_GET・FrmPassWard）を frmMT0322 の呼出し側から開き、選んだ結果が画面に戻ること。
''' </summary>
Public Class DialogTests
    Inherits FormTest

    'ダイアログ内のコントロール（パネルの中も）
    Private Function fncFind(Of T As Control)(ctl As Control) As IEnumerable(Of T)
        ' The search is depth-first: direct children of type T come first, then matches inside
        ' each child container, so First prefers a top-level control.
        Return ctl.Controls.OfType(Of T).Concat(ctl.Controls.Cast(Of Control).SelectMany(Function(c) fncFind(Of T)(c)))
    End Function

    '一覧で列 intCol が objValue の行を選び OK を押す。一覧の列 intCol の値を返す
    Private Function fncPick(frm As Form, intCol As Integer, objValue As Object) As List(Of String)
        Dim grd As DataGridView = fncFind(Of DataGridView)(frm).First
        Dim lstValue As List(Of String) = grd.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(intCol).Value)).ToList
        ' Cell values are compared as strings through CStr. A value missing from the column makes
        ' IndexOf return -1, and Rows(-1) then throws.
        grd.CurrentCell = grd.Rows(lstValue.IndexOf(CStr(objValue))).Cells(0)
        fncFind(Of Button)(frm).First(Function(b) b.Text = "OK").PerformClick()
        Return lstValue
    End Function

    <Fact>
    Public Sub 店舗参照で選んだ店舗が戻る()
        TestEnv.Insert("TENPO", "KAISYA, CD, NM", 1, 2, "駅前店")
        ' The dialog's answer is registered before fncCall opens it; it picks the row whose column
        ' 0 holds store 2.
        subAnswer(Of frmMASTER_GET.mfrmMASTER_GET)(Sub(frm) fncPick(frm, 0, 2))
        ' The search returns the chosen code and writes the store name into the label that is
        ' passed in.
        Dim lngCD As Long = fncCall("fnc検索ByMasterGet", 3, mfrm.lblTenpoNM)
        Assert.Equal(2L, lngCD)
        Assert.Equal("駅前店", mfrm.lblTenpoNM.Text)
    End Sub

    <Fact>
    Public Sub 変更モードのF11で選んだ伝票が表示される()
        Const C_COLS As String = "KAISYA, TENPO, KUBN, SIIRE, TANTO, SEQ, S_DATE, DDATE, DENP"
        TestEnv.Insert("SITZT", C_COLS & ", MEMO", 1, 1, 1, 1, 1, 5, 20250410, 20250409, 123, "選んだ伝票")
        TestEnv.Insert("SITZT", C_COLS & ", MEMO", 1, 1, 1, 1, 1, 6, 20250411, 20250411, 124, "別の伝票")
        TestEnv.Insert("SITZM", C_COLS & ", GYO, JAN, KOSU, NAME", 1, 1, 1, 1, 1, 5, 20250410, 20250409, 123, 1, 4901234567894, 2, "コットンシャツ")
        ' A value of 0 lets F7 switch to change mode without the password dialog used in the last
        ' test.
        gintIni伝票変更Pass = 0
        fncCall("CntFP_cntFkey_Down", PF7)
        mfrm.txtTenpo.Text = "1"
        mfrm.txtSiire.Text = "1"
        Dim lstDenp As List(Of String) = Nothing
        subAnswer(Of frmDENP_GET.mFrmDENP_GET)(Sub(frm) lstDenp = fncPick(frm, 3, 123))
        fncCall("CntFP_cntFkey_Down", PF11)
        ' Both slips of supplier 1 are listed. The one with DENP 123 in column 3 is chosen, so SEQ
        ' 5 and its detail line are loaded, and slip 124's are not.
        Assert.Equal(2, lstDenp.Count)
        Assert.Equal("123", mfrm.txtDenp.Text)
        Assert.Equal("選んだ伝票", mfrm.txtBiko.Text.Trim)
        Assert.Equal(5, gobjSITZ.mudtKey.intSEQ)
        Assert.Equal(4901234567894L, gudtMeisai(1).lngJAN)
    End Sub

    <Fact>
    Public Sub F7は誤ったパスワードでは変更モードにならない()
        gintIni伝票変更Pass = 1
        For Each strPass As String In {"999", gobjCommDB.Xml初期設定.XmlSuperPassWord}
            subAnswer(Of FrmPassWard.frmPassW)(Sub(frm)
                                                    fncFind(Of TextBox)(frm).First.Text = strPass
                                                    frm.AcceptButton.PerformClick()
                                                End Sub)
            fncCall("CntFP_cntFkey_Down", PF7)
            ' A wrong password leaves the new-entry mode in place; only the super password from
            ' the settings switches to change mode.
            Assert.Equal(If(strPass = "999", 処理Mode.新規, 処理Mode.変更), genmMode)
        Next
    End Sub
End Class
