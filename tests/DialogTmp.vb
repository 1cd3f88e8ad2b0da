Option Strict Off
Imports System.Reflection
Public Class DialogTmp
    <Fact>
    Public Sub Tmp()
        TestEnv.Start()
        Dim mfrm As New frmMT0322
        mfrm.Show() : Application.DoEvents()
        TestEnv.Exec("INSERT INTO HACYT (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, TANTO, MEMO) VALUES (1, 20250401, 1, 1, 1, 77, 1, 'order')")
        TestEnv.Exec("INSERT INTO HACYM (KAISYA, S_DATE, TENPO, KUBN, SIIRE, DENP, GYO, JAN, KOSU) VALUES (1, 20250401, 1, 1, 1, 77, 1, 4901234567894, 3)")
        Dim tmr As New Timer With {.Interval = 300}
        Dim intStep As Integer = 0
        AddHandler tmr.Tick, Sub()
            For Each frm As Form In Application.OpenForms
                If frm IsNot mfrm AndAlso frm.Visible Then
                    tmr.Stop()
                    Diagnostics.Process.Start("import", "-window root /tmp/dlg_tmp" & intStep & ".png").WaitForExit()
                    Console.WriteLine("DIALOG " & frm.GetType.Name)
                    intStep += 1
                    Dim grd = frm.Controls.OfType(Of DataGridView).FirstOrDefault
                    If grd IsNot Nothing AndAlso grd.Rows.Count > 0 Then
                        grd.CurrentCell = grd.Rows(0).Cells(0)
                        grd.Rows(0).Selected = True
                    End If
                    For Each b In frm.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.OfType(Of Button))
                        If b.Text = "OK" Then b.PerformClick()
                    Next
                    If frm.Visible Then frm.Close()
                    tmr.Start()
                    Exit Sub
                End If
            Next
        End Sub
        tmr.Start()
        mfrm.txtTenpo.Text = "1" : mfrm.txtSiire.Text = "1"
        GetType(frmMT0322).GetMethod("CntFP_cntFkey_Down", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(mfrm, {11})
        Console.WriteLine("HDENP=" & mfrm.txtH_Denp.Text & " rows=" & mfrm.mrsMEISAI.MaxMRows & " jan1=" & gudtMeisai(1).lngJAN)
        With gFrmSyohn_Get
            .mintInKaisya = 1 : .mintInTenpo = 1 : .mbln初期表示 = True : .mblnMultiSelect = True
            .ShowDialog()
            Console.WriteLine("SYOHN flag=" & .mblnOutFlag & " cd=" & .mlngOutCD & " n=" & .mlstOutCD.Count)
        End With
        tmr.Stop()
        mfrm.Dispose()
    End Sub
End Class
