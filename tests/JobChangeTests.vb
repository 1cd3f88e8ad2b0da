Option Strict Off
Option Explicit On
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' 変更・削除・印刷・印刷対象の解除を店員の操作どおりに：F キーは CntFP.cntFkey_Down_Chk、
''' 伝票番号は Enter、明細はグリッドの入力 TextBox へのキー。結果はデータベース（SITZT/SITZM）で見る。
''' </summary>
Public Class JobChangeTests
    Inherits FormTest

    '新規（起動時のモード）で seed の商品 2 個、伝票印刷ありの伝票を F12 で登録（タグ番号なしの問いには「いいえ」）
    Private Sub subSave(intDenp As Integer)
        subHead(intDenp.ToString)
        subType(mfrm.mrsMEISAI, "4901234567894")
        subType(mfrm.mrsMEISAI, "2")
        mfrm.chkPrint.Checked = True
        mdlgMsgAnswer = DialogResult.No
        mfrm.CntFP.cntFkey_Down_Chk(PF12)
        ' The tag question is the only message, and No lets the save continue.
        Assert.Equal({"1行目のタグ番号の入力がありません。 中止しますか？"}, mlstMsg)
        mlstMsg.Clear()
        ' This resets the answer so that a later question in the calling test is not answered No
        ' by the leftover value.
        mdlgMsgAnswer = DialogResult.Cancel
        ' TKOSU/DENPR reads 2 units, and DENPR 1 comes from chkPrint, marking the slip as waiting
        ' for print.
        Assert.Equal("2/1", CStr(TestEnv.Scalar(C_SITZT, intDenp)))
    End Sub

    ''' <summary>
    ''' DELDATE 0 keeps only slips that are not deleted, and the concatenation lets one scalar check
    ''' the count and the print flag together.
    ''' </summary>
    Private Const C_SITZT As String = "SELECT TKOSU || '/' || DENPR FROM SITZT WHERE DELDATE = 0 AND DENP = :DENP"

    <Fact>
    Public Sub 変更_F7で読んだ伝票の数量を直すとF12で同じSEQのまま置き換わる()
        subSave(101)
        Dim lngSEQ As Long = CLng(TestEnv.Scalar("SELECT SEQ FROM SITZT WHERE DENP = :DENP", 101))
        mfrm.CntFP.cntFkey_Down_Chk(PF7)
        subHead("101")
        Assert.Equal(4901234567894L, CLng(mfrm.mrsMEISAI.Item(0, "JAN").Value))
        mfrm.mrsMEISAI.ActiveMRowIndex = 0
        mfrm.mrsMEISAI.ActiveCellKey = "KOSU"
        subType(mfrm.mrsMEISAI, "5")
        mfrm.CntFP.cntFkey_Down_Chk(PF12)
        Assert.Empty(mlstMsg)
        Assert.Equal("5/1", CStr(TestEnv.Scalar(C_SITZT, 101)))
        ' Quantity 5 at cost 1500 gives DKEI 7500, and the line keeps the SEQ read before the
        ' change.
        Assert.Equal(lngSEQ & "/5/7500", CStr(TestEnv.Scalar("SELECT SEQ || '/' || KOSU || '/' || DKEI FROM SITZM WHERE DENP = :DENP AND GYO = :GYO", 101, 1)))
        ' There is still one header row, so the change replaced the slip instead of adding one.
        Assert.Equal(1L, CLng(TestEnv.Scalar("SELECT COUNT(*) FROM SITZT WHERE DENP = :DENP", 101)))
    End Sub

    <Fact>
    Public Sub 削除_F8で読んだ伝票はF12で削除され数えられない()
        subSave(102)
        mfrm.CntFP.cntFkey_Down_Chk(PF8)
        subHead("102")
        Assert.Equal(2D, CDec(mfrm.mrsMEISAI.Item(0, "KOSU").Value))
        mfrm.CntFP.cntFkey_Down_Chk(PF12)
        Assert.Empty(mlstMsg)
        ' Deletion sets DELDATE on the existing row rather than removing the row.
        Assert.NotEqual(0L, CLng(TestEnv.Scalar("SELECT DELDATE FROM SITZT WHERE DENP = :DENP", 102)))
        mfrm.txtSiire.Text = "1" : mfrm.txtDenp.Text = "102"
        Assert.Equal(0, fncCall("fncGetDenpCount", True))
    End Sub

    <Fact>
    Public Sub 印刷_新規のF9で印刷待ちの伝票がプレビューに出て_印刷するとPDFプリンタに出て対象外になる()
        subSave(103)
        Dim dtmStart As Date = Now
        Dim itmTitle As PageItem = Nothing
        subAnswer(Of frmView)(Sub(frm)
                                  itmTitle = frm.Viewer1.Document.Pages.Single.Items.Single(Function(x) x.Name = "txtTitle")
                                  frm.Controls.OfType(Of Panel).First.Controls.OfType(Of Button).First(Function(b) b.Text = "印刷(F9)").PerformClick()
                              End Sub)
        mfrm.CntFP.cntFkey_Down_Chk(PF9)
        Assert.Empty(mlstMsg)
        ' After printing, DENPR drops to 0 while TKOSU stays 2.
        Assert.Equal("2/0", CStr(TestEnv.Scalar(C_SITZT, 103)))

        'CUPS の PDF プリンタが $HOME/PDF に書いた頁を 50dpi の画像にし、表題の枠に文字の黒があること
        Dim strDir As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim strPDF As String = Nothing
        Dim lngSize As Long = -1
        ' This polls every 0.5 s for up to 60 s. A file is taken only when its size equals the
        ' size seen on the previous poll, so a PDF still being written is not read.
        For intTry As Integer = 1 To 120
            Threading.Thread.Sleep(500)
            If Not IO.Directory.Exists(strDir) Then Continue For
            ' Only PDFs written from one second before the start time count, and the newest of
            ' them wins.
            Dim fil As IO.FileInfo = New IO.DirectoryInfo(strDir).GetFiles("*.pdf") _
                .Where(Function(f) f.LastWriteTime >= dtmStart.AddSeconds(-1)).OrderBy(Function(f) f.LastWriteTime).LastOrDefault
            If fil IsNot Nothing AndAlso fil.Length = lngSize Then strPDF = fil.FullName : Exit For
            lngSize = If(fil Is Nothing, -1, fil.Length)
        Next
        Assert.NotNull(strPDF)
        Dim strPng As String = IO.Path.Combine(IO.Path.GetTempPath(), "MT0322_print")
        ' With -singlefile, pdftoppm writes only the first page, to strPng plus ".png", at 50 dpi.
        Process.Start("pdftoppm", "-png -r 50 -singlefile """ & strPDF & """ " & strPng).WaitForExit()
        Using bmp As New Bitmap(strPng & ".png")
            Dim intInk As Integer = 0
            ' ActiveReports places items in inches, so multiplying by 50 gives pixels at 50 dpi;
            ' for example, an item at Left 1.2 in starts at pixel 60.
            For x As Integer = CInt(itmTitle.Left * 50) To CInt((itmTitle.Left + itmTitle.Width) * 50)
                For y As Integer = CInt(itmTitle.Top * 50) To CInt((itmTitle.Top + itmTitle.Height) * 50)
                    ' Pixels darker than half brightness count as ink, and at least 20 of them are
                    ' required inside the title box.
                    If bmp.GetPixel(x, y).GetBrightness < 0.5 Then intInk += 1
                Next
            Next
            Assert.InRange(intInk, 20, Integer.MaxValue)
        End Using
    End Sub

    <Fact>
    Public Sub 印刷対象解除_F15の確認にはいで印刷待ちが外れる()
        subSave(104)
        mdlgMsgAnswer = DialogResult.Yes
        mfrm.CntFP.cntFkey_Down_Chk(PF15)
        Assert.Single(mlstMsg)
        Assert.Equal("2/0", CStr(TestEnv.Scalar(C_SITZT, 104)))
    End Sub
End Class
