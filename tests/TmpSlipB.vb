Option Strict Off
Imports System.Reflection
Public Class TmpSlipB
    Implements IDisposable
    Private mfrm As frmMT0322
    Private WithEvents mtmrMsg As New Timer With {.Interval = 50}
    Private Sub mtmrMsg_Tick(sender As Object, e As EventArgs) Handles mtmrMsg.Tick
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToArray
            If frm.GetType.Name = "MessageBoxForm" Then
                Console.WriteLine("MSG: " & CStr(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                frm.Close()
            ElseIf frm IsNot mfrm Then
                Console.WriteLine("FORM: " & frm.GetType.Name)
                frm.Close()
            End If
        Next
    End Sub
    Public Sub New()
        TestEnv.Start()
        mfrm = New frmMT0322
        mfrm.Show()
        Application.DoEvents()
        gblnIni実行chk = False
        mtmrMsg.Start()
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        mfrm.Dispose()
    End Sub
    Private Function fncCall(strName As String, ParamArray objArgs() As Object) As Object
        Return GetType(frmMT0322).GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mfrm, objArgs)
    End Function
    <Fact>
    Public Sub Tmp()
        genmMode = 処理Mode.新規
        With mfrm
            .cboKUBUN.SelectedIndex = 0
            .txtTenpo.Text = "1" : .txtSiire.Text = "1" : .txtTanto.Text = "1"
            .txtSDate.Text = "2026/01/10" : .txtDDate.Text = "2026/01/09" : .txtDenp.Text = "55"
            .chkPrint.Checked = True
        End With
        ReDim gudtMeisai(7) : ReDim gudtIniValue(7)
        With gudtMeisai(1)
            .intLine = 1 : .lngJAN = 0 : .intMAKER = 1 : .intBUMON = 10 : .strNAME = "新品" : .strHINBAN = "NEW-1"
            .decKOSU = 2 : .decDKIN = 100 : .decDKINN = 100 : .decDKEI = 200 : .decDKEIN = 200 : .decTEIKA = 300
            .decTAGKOSU = 2 : .intLABELNO = 3 : .decTAGTEIKA = 300
        End With
        mfrm.mrsMEISAI.MaxMRows = 2
        Assert.True(fncCall("fnc実行処理", 処理Mode.新規))
        Console.WriteLine("SYOHN: " & CStr(TestEnv.Scalar("SELECT CD || ' ' || NM || ' ' || HINBAN || ' ' || DKIN || ' ' || TENPO FROM SYOHN WHERE NM = '新品'")))
        Console.WriteLine("TAGTR: " & CStr(TestEnv.Scalar("SELECT GYO || ' ' || SEQ || ' ' || LABELNO || ' ' || KOSU || ' ' || JAN FROM TAGTR")))
        Console.WriteLine("SITZT: " & CStr(TestEnv.Scalar("SELECT SEQ || ' ' || TKOSU || ' ' || DENPR || ' ' || TNMTNO || ' ' || TANTO FROM SITZT")))
        Dim dtb As New DataTable
        dtb.Columns.Add("COLOR_NM", GetType(String))
        Console.WriteLine("print rows: " & gobjSITZ.FncSQL_DataTable_EXEC(fncMakePrintSQL(1), dtb) & " " & gobjSITZ.FncSQL_DataTable_EXEC(fncMakePrintSQL(1), dtb))
        Console.WriteLine("jan list: " & gobjHACY.FncSQL_DataTable_EXEC("SELECT CD AS JAN FROM SYOHN", dtb))
        Console.WriteLine("DENPR: " & fncUpdatePrintFlg(mfrm.CntFP) & " " & CStr(TestEnv.Scalar("SELECT DENPR FROM SITZT")))
        genmMode = 処理Mode.変更
        Assert.True(fncCall("fncGet_1仕入伝票", True))
        fncCall("sub表示_1仕入伝票")
        Console.WriteLine("reloaded: LABELNO " & gudtMeisai(1).intLABELNO & " TAGKOSU " & gudtMeisai(1).decTAGKOSU & " name " & gudtMeisai(1).strNAME)
        Assert.True(fncCall("fnc実行処理", 処理Mode.変更))
        Console.WriteLine("TAGTR after update: " & CStr(TestEnv.Scalar("SELECT COUNT(*) || ' ' || MAX(GYO) FROM TAGTR")))
        Console.WriteLine("SYOHN count: " & CStr(TestEnv.Scalar("SELECT COUNT(*) FROM SYOHN")))
    End Sub
End Class
