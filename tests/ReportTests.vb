Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Reflection
Imports DataDynamics.ActiveReports.Document

''' <summary>
''' 伝票印刷(rptSITZ)。fncPrint の手順どおり、印刷 SQL の結果の形の表を subSetColorSizeNM に通し、
''' rptSITZ に渡して Run した頁を見る。
''' </summary>
Public Class ReportTests

    ''' <summary>
    ''' Holds rows in the shape of the print query result. Each test fills it through subAddLine,
    ''' and fncRun binds it to the report.
    ''' </summary>
    Private mdtb As DataTable

    Public Sub New()
        ' A new instance is made for each test, so these name and digit settings start the same in
        ' every test. The decimal test turns one of them on again.
        gblnColorNameType = True
        gblnSizeNameType = True
        gintPricePrint = 0
        gbln数量小数桁 = False
        gbln原価小数桁 = False
        gstrCompany = "テスト商事"
        mdtb = New DataTable
        ' The two name columns come first so that the positional Rows.Add in subAddLine puts the
        ' colour and size names into them.
        mdtb.Columns.Add("COLOR_NM", GetType(String))
        mdtb.Columns.Add("SIZE_NM", GetType(String))
        For Each strCol As String In Split("KUBN TENPO TENPO_NM SIIRE_NM DDATE DENP MEMO GYO TANTO TANTO_NM JAN BUMON JAN_NM BUMON_NM " &
                                           "KOSU DKINN UKINN DKEIN UKEIN HINBAN COLONO SIZENO TKOSU TDKEIN TUKEIN ITAK")
            ' Names ending in _NM, as well as MEMO and HINBAN, are text. Every other column,
            ' including dates and codes, is Decimal.
            mdtb.Columns.Add(strCol, If(strCol.EndsWith("_NM") OrElse strCol = "MEMO" OrElse strCol = "HINBAN", GetType(String), GetType(Decimal)))
        Next
    End Sub

    '伝票1行分(数量 3、原単価 100、売単価 150 で金額はその3倍)
    Private Sub subAddLine(intKUBN As Integer, lngDENP As Long, intGYO As Integer, intITAK As Integer, intLines As Integer)
        ' Values follow the column order built in New. The totals are the per-line values times
        ' intLines, so a 13-line slip carries TKOSU 39, TDKEIN 3900 and TUKEIN 5850 on every row.
        mdtb.Rows.Add("赤", "M", intKUBN, 1, "本店", "山田商店", 20261215, lngDENP, "至急", intGYO, 5, "佐藤", 4900000000011, 10, "シャツ", "衣料",
                      3, 100, 150, 300, 450, "H-1", 1, 2, 3 * intLines, 300 * intLines, 450 * intLines, intITAK)
    End Sub

    Private Function fncRun() As List(Of Page)
        ' The private shared routine runs on the table first, in the order fncPrint uses, before
        ' the table is bound and the report is run.
        GetType(modMT0322).GetMethod("subSetColorSizeNM", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, {mdtb})
        Dim rpt As New rptSITZ()
        rpt.DataSource = mdtb
        rpt.Document.Printer.Landscape = True
        rpt.Run()
        Return rpt.Document.Pages
    End Function

    ''' <summary>
    ''' Returns the text of every item with that name on the page. An empty array means the field is
    ''' not printed on that page.
    ''' </summary>
    Private Shared Function fncTexts(pag As Page, strName As String) As String()
        Return pag.Items.Where(Function(x) x.Name = strName).Select(Function(x) x.Text).ToArray()
    End Function

    <Fact>
    Public Sub 伝票毎に頁_区分で表題_返品は符号反転()
        ' Three slips give three pages: kind 1 with the consignment flag, kind 2 and kind 11, each
        ' with its own title. The kind 2 page shows the signs flipped, 3 to -3 and 450 to -450.
        subAddLine(1, 101, 1, 1, 1)
        subAddLine(2, 201, 1, 0, 1)
        subAddLine(11, 301, 1, 0, 1)
        Dim lstPages As List(Of Page) = fncRun()

        Assert.Equal(3, lstPages.Count)
        Assert.Equal({"仕 入 伝 票（委 託）"}, fncTexts(lstPages(0), "txtTitle"))
        Assert.Equal({"返 品 伝 票"}, fncTexts(lstPages(1), "txtTitle"))
        Assert.Equal({"現金仕入 伝 票"}, fncTexts(lstPages(2), "txtTitle"))
        Assert.Equal({"101"}, fncTexts(lstPages(0), "txtDENP"))
        Assert.Equal({"3"}, fncTexts(lstPages(0), "txtKOSU"))
        Assert.Equal({"-3"}, fncTexts(lstPages(1), "txtKOSU"))
        Assert.Equal({"-300"}, fncTexts(lstPages(1), "txtDKEIN"))
        Assert.Equal({"-450"}, fncTexts(lstPages(1), "txtTUKEI"))
        Assert.Equal({"至急"}, fncTexts(lstPages(1), "txtBIKO"))
        '1頁の伝票には頁番号を出さない
        Assert.Empty(fncTexts(lstPages(0), "txtPageNum"))
    End Sub

    <Fact>
    Public Sub 数量小数桁の返品は数量を丸めずに符号反転()
        ' With the quantity-decimal flag on, 1.5 prints as -1.50 on both the line and the total,
        ' with no rounding.
        gbln数量小数桁 = True
        subAddLine(2, 201, 1, 0, 1)
        mdtb.Rows(0)!KOSU = 1.5D
        mdtb.Rows(0)!TKOSU = 1.5D
        Dim lstPages As List(Of Page) = fncRun()

        Assert.Equal({"-1.50"}, fncTexts(lstPages(0), "txtKOSU"))
        Assert.Equal({"-1.50"}, fncTexts(lstPages(0), "txtTKOSU"))
    End Sub

    <Fact>
    Public Sub 十三行の伝票は十二行で改頁し行番号は続き_十二行の伝票は合計まで一頁()
        ' Slip 500 has 13 lines and needs two pages, 12 lines then 1. Slip 600 has 12 lines and
        ' fits on one page with its total, giving three pages in all.
        For intGyo As Integer = 1 To 13
            subAddLine(1, 500, intGyo, 0, 13)
        Next
        For intGyo As Integer = 1 To 12
            subAddLine(1, 600, intGyo, 0, 12)
        Next
        Dim lstPages As List(Of Page) = fncRun()

        Assert.Equal(3, lstPages.Count)
        Assert.Equal({"36"}, fncTexts(lstPages(2), "txtTKOSU"))
        Assert.Empty(fncTexts(lstPages(2), "txtPageNum"))
        Assert.Equal(Enumerable.Range(1, 12).Select(Function(i) i.ToString()).ToArray(), fncTexts(lstPages(0), "txtLINE"))
        Assert.Equal({"13"}, fncTexts(lstPages(1), "txtLINE"))
        '表題・伝票番号は各頁に、頁番号は「500 - 2」の形、合計は最終頁だけ
        Assert.Equal({"仕 入 伝 票"}, fncTexts(lstPages(1), "txtTitle"))
        Assert.Equal({"1"}, fncTexts(lstPages(0), "txtPageNum"))
        Assert.Equal({"2"}, fncTexts(lstPages(1), "txtPageNum"))
        Assert.Equal({"-"}, fncTexts(lstPages(1), "lblHifun"))
        Assert.Empty(fncTexts(lstPages(0), "txtTKOSU"))
        Assert.Equal({"39"}, fncTexts(lstPages(1), "txtTKOSU"))
        ' The memo field is printed blank on the continuation page.
        Assert.Equal({""}, fncTexts(lstPages(1), "txtBIKO"))
    End Sub
End Class
