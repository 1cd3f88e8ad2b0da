' Builds a printed slip report on the ActiveReports engine. The constructor loads a layout from an
' embedded resource and binds each section and control to a field, by section name or by position
' in a section's Controls list. DataInitialize then sets five nested group breaks, per-slip page
' counts, number formats and column visibility from program-wide settings. During the run,
' GroupHeader1.Format picks the title from the KUBN value and Detail.Format numbers the rows and
' forces page breaks. The two row counters are the only state shared between events: Detail.Format
' advances them and GroupHeader5.AfterPrint clears them, so numbering restarts each time the DENP
' header prints.
Option Strict Off
Option Explicit On

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document

Public Class rptSITZ
    Inherits ActiveReport

    ''' <summary>
    ''' The section fields stay Nothing until InitializeReport assigns them. Because they are
    ''' declared WithEvents, the Handles clauses further down only take effect once that assignment
    ''' has happened.
    ''' </summary>
    Private WithEvents ReportHeader As DataDynamics.ActiveReports.ReportHeader = Nothing
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GroupHeader2 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GroupHeader3 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GroupHeader4 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GroupHeader5 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter5 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter4 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter3 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter2 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    Private WithEvents ReportFooter As DataDynamics.ActiveReports.ReportFooter = Nothing
    ''' <summary>
    ''' Each control field below is filled by position in its section's Controls collection, not by
    ''' name. If the .rpx layout adds, removes or reorders controls, a field gets the wrong control,
    ''' or CType throws when the type at that index differs.
    ''' </summary>
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtTitle As DataDynamics.ActiveReports.TextBox
    Private txtKUBN As DataDynamics.ActiveReports.TextBox
    Private txtITAK As DataDynamics.ActiveReports.TextBox
    Private txtSIIRE_NM As DataDynamics.ActiveReports.TextBox
    Private Label11 As DataDynamics.ActiveReports.Label
    Private Line17 As DataDynamics.ActiveReports.Line
    Private txtCompany As DataDynamics.ActiveReports.TextBox
    Private Line8 As DataDynamics.ActiveReports.Line
    Private Label2 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private Shape3 As DataDynamics.ActiveReports.Shape
    Private Shape7 As DataDynamics.ActiveReports.Shape
    Private Shape4 As DataDynamics.ActiveReports.Shape
    Private Shape6 As DataDynamics.ActiveReports.Shape
    Private txtTENPO_NM As DataDynamics.ActiveReports.TextBox
    Private txtMEMO As DataDynamics.ActiveReports.TextBox
    Private txtTANTO As DataDynamics.ActiveReports.TextBox
    Private txtDDATE As DataDynamics.ActiveReports.TextBox
    Private txtTENPO As DataDynamics.ActiveReports.TextBox
    Private txtDENP As DataDynamics.ActiveReports.TextBox
    Private Label As DataDynamics.ActiveReports.Label
    Private Line As DataDynamics.ActiveReports.Line
    Private txtTANTO_NM As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    Private Line3 As DataDynamics.ActiveReports.Line
    Private Line4 As DataDynamics.ActiveReports.Line
    Private Label10 As DataDynamics.ActiveReports.Label
    Private txtPageTotal As DataDynamics.ActiveReports.TextBox
    Private txtPageNum As DataDynamics.ActiveReports.TextBox
    Private lblHifun As DataDynamics.ActiveReports.Label
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label13 As DataDynamics.ActiveReports.Label
    Private Label12 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label14 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Label15 As DataDynamics.ActiveReports.Label
    Private Label16 As DataDynamics.ActiveReports.Label
    Private Label17 As DataDynamics.ActiveReports.Label
    Private Label18 As DataDynamics.ActiveReports.Label
    Private Label19 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Line18 As DataDynamics.ActiveReports.Line
    Private Line19 As DataDynamics.ActiveReports.Line
    Private Line20 As DataDynamics.ActiveReports.Line
    Private Line21 As DataDynamics.ActiveReports.Line
    Private Line22 As DataDynamics.ActiveReports.Line
    Private Line23 As DataDynamics.ActiveReports.Line
    Private Line24 As DataDynamics.ActiveReports.Line
    Private Line25 As DataDynamics.ActiveReports.Line
    Private Line26 As DataDynamics.ActiveReports.Line
    Private Line27 As DataDynamics.ActiveReports.Line
    Private Line28 As DataDynamics.ActiveReports.Line
    Private Line29 As DataDynamics.ActiveReports.Line
    Private Line30 As DataDynamics.ActiveReports.Line
    Private Line31 As DataDynamics.ActiveReports.Line
    Private txtSIZE_NM As DataDynamics.ActiveReports.TextBox
    Private txtCOLOR_NM As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_NM As DataDynamics.ActiveReports.TextBox
    Private txtUKEIN As DataDynamics.ActiveReports.TextBox
    Private txtJAN_NM As DataDynamics.ActiveReports.TextBox
    Private txtBIKO As DataDynamics.ActiveReports.TextBox
    Private txtLINE As DataDynamics.ActiveReports.TextBox
    Private txtHINBAN As DataDynamics.ActiveReports.TextBox
    Private txtDKINN As DataDynamics.ActiveReports.TextBox
    Private txtJAN As DataDynamics.ActiveReports.TextBox
    Private txtKOSU As DataDynamics.ActiveReports.TextBox
    Private Line64 As DataDynamics.ActiveReports.Line
    Private Line65 As DataDynamics.ActiveReports.Line
    Private Line66 As DataDynamics.ActiveReports.Line
    Private Line67 As DataDynamics.ActiveReports.Line
    Private Line69 As DataDynamics.ActiveReports.Line
    Private Line70 As DataDynamics.ActiveReports.Line
    Private Line71 As DataDynamics.ActiveReports.Line
    Private Line72 As DataDynamics.ActiveReports.Line
    Private Line73 As DataDynamics.ActiveReports.Line
    Private Line74 As DataDynamics.ActiveReports.Line
    Private Line75 As DataDynamics.ActiveReports.Line
    Private Line76 As DataDynamics.ActiveReports.Line
    Private txtDKEIN As DataDynamics.ActiveReports.TextBox
    Private txtUKINN As DataDynamics.ActiveReports.TextBox
    Private Line16 As DataDynamics.ActiveReports.Line
    Private Line32 As DataDynamics.ActiveReports.Line
    Private Line33 As DataDynamics.ActiveReports.Line
    Private Line5 As DataDynamics.ActiveReports.Line
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Label8 As DataDynamics.ActiveReports.Label
    Private Label9 As DataDynamics.ActiveReports.Label
    Private txtTKOSU As DataDynamics.ActiveReports.TextBox
    Private Line6 As DataDynamics.ActiveReports.Line
    Private Line7 As DataDynamics.ActiveReports.Line
    Private Line9 As DataDynamics.ActiveReports.Line
    Private Line10 As DataDynamics.ActiveReports.Line
    Private Line11 As DataDynamics.ActiveReports.Line
    Private Line12 As DataDynamics.ActiveReports.Line
    Private Line13 As DataDynamics.ActiveReports.Line
    Private Line14 As DataDynamics.ActiveReports.Line
    Private Line15 As DataDynamics.ActiveReports.Line
    Private txtTDKEI As DataDynamics.ActiveReports.TextBox
    Private txtTUKEI As DataDynamics.ActiveReports.TextBox

    ''' <summary>
    ''' Counts rows on the current page of the current slip. Detail_Format sets it back to 1 when it
    ''' forces a page break.
    ''' </summary>
    Dim mintLineCnt As Integer = 0
    ''' <summary>
    ''' Counts rows in the current slip. Page breaks do not reset it, so it keeps climbing across
    ''' pages and feeds the printed row number.
    ''' </summary>
    Dim mintLineGyo As Integer = 0

    ''' <summary>
    ''' Must run before the report starts, because every event handler reads fields that are Nothing
    ''' until this method sets them. The layout is loaded first so that the named sections and their
    ''' control lists exist for the lookups that follow.
    ''' </summary>
    Public Sub InitializeReport()
        '----------------------------------------------------------------------------------
        ' 機能：レポートモデルを取り込み、各コントロールとの紐付けを行う。
        '----------------------------------------------------------------------------------
        Me.LoadLayout(Me.GetType, "MT0322.rptSITZ.rpx")

        '----- Section Bind -----
        Me.ReportHeader = CType(Me.Sections("ReportHeader"), DataDynamics.ActiveReports.ReportHeader)
        ' Each lookup uses the section name stored in the layout file, so a renamed section in the
        ' .rpx breaks the matching line here.
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader2 = CType(Me.Sections("GroupHeader2"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader3 = CType(Me.Sections("GroupHeader3"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader4 = CType(Me.Sections("GroupHeader4"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader5 = CType(Me.Sections("GroupHeader5"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter5 = CType(Me.Sections("GroupFooter5"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter4 = CType(Me.Sections("GroupFooter4"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter3 = CType(Me.Sections("GroupFooter3"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter2 = CType(Me.Sections("GroupFooter2"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.ReportFooter = CType(Me.Sections("ReportFooter"), DataDynamics.ActiveReports.ReportFooter)

        '----- PageHeaderObject -----
        Me.lblDATE = CType(Me.PageHeader.Controls.Item(0), DataDynamics.ActiveReports.Label)

        '----- GroupHeader1Object -----
        Me.txtTitle = CType(Me.GroupHeader1.Controls.Item(0), DataDynamics.ActiveReports.TextBox)
        ' KUBN and ITAK hold the group's bound values, and GroupHeader1_Format reads both to build
        ' the title text. GroupHeader2 has no bound controls, so no lines for it follow.
        Me.txtKUBN = CType(Me.GroupHeader1.Controls.Item(1), DataDynamics.ActiveReports.TextBox)
        Me.txtITAK = CType(Me.GroupHeader1.Controls.Item(2), DataDynamics.ActiveReports.TextBox)

        '----- GroupHeader3Object -----
        Me.txtSIIRE_NM = CType(Me.GroupHeader3.Controls.Item(0), DataDynamics.ActiveReports.TextBox)
        Me.Label11 = CType(Me.GroupHeader3.Controls.Item(1), DataDynamics.ActiveReports.Label)
        Me.Line17 = CType(Me.GroupHeader3.Controls.Item(2), DataDynamics.ActiveReports.Line)
        Me.txtCompany = CType(Me.GroupHeader3.Controls.Item(3), DataDynamics.ActiveReports.TextBox)

        '----- GroupHeader4 -----
        Me.Line8 = CType(Me.GroupHeader4.Controls.Item(0), DataDynamics.ActiveReports.Line)

        '----- GroupHeader5 -----
        Me.Label2 = CType(Me.GroupHeader5.Controls.Item(0), DataDynamics.ActiveReports.Label)
        ' GroupHeader5 is the per-slip header. txtMEMO is copied into the first detail row, and
        ' txtPageTotal, txtPageNum and lblHifun drive the page numbering shown in
        ' GroupHeader5_BeforePrint.
        Me.lblH6 = CType(Me.GroupHeader5.Controls.Item(1), DataDynamics.ActiveReports.Label)
        Me.lblH5 = CType(Me.GroupHeader5.Controls.Item(2), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(Me.GroupHeader5.Controls.Item(3), DataDynamics.ActiveReports.Label)
        Me.Shape3 = CType(Me.GroupHeader5.Controls.Item(4), DataDynamics.ActiveReports.Shape)
        Me.Shape7 = CType(Me.GroupHeader5.Controls.Item(5), DataDynamics.ActiveReports.Shape)
        Me.Shape4 = CType(Me.GroupHeader5.Controls.Item(6), DataDynamics.ActiveReports.Shape)
        Me.Shape6 = CType(Me.GroupHeader5.Controls.Item(7), DataDynamics.ActiveReports.Shape)
        Me.txtTENPO_NM = CType(Me.GroupHeader5.Controls.Item(8), DataDynamics.ActiveReports.TextBox)
        Me.txtMEMO = CType(Me.GroupHeader5.Controls.Item(9), DataDynamics.ActiveReports.TextBox)
        Me.txtTANTO = CType(Me.GroupHeader5.Controls.Item(10), DataDynamics.ActiveReports.TextBox)
        Me.txtDDATE = CType(Me.GroupHeader5.Controls.Item(11), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO = CType(Me.GroupHeader5.Controls.Item(12), DataDynamics.ActiveReports.TextBox)
        Me.txtDENP = CType(Me.GroupHeader5.Controls.Item(13), DataDynamics.ActiveReports.TextBox)
        Me.Label = CType(Me.GroupHeader5.Controls.Item(14), DataDynamics.ActiveReports.Label)
        Me.Line = CType(Me.GroupHeader5.Controls.Item(15), DataDynamics.ActiveReports.Line)
        Me.txtTANTO_NM = CType(Me.GroupHeader5.Controls.Item(16), DataDynamics.ActiveReports.TextBox)
        Me.Line2 = CType(Me.GroupHeader5.Controls.Item(17), DataDynamics.ActiveReports.Line)
        Me.Line3 = CType(Me.GroupHeader5.Controls.Item(18), DataDynamics.ActiveReports.Line)
        Me.Line4 = CType(Me.GroupHeader5.Controls.Item(19), DataDynamics.ActiveReports.Line)
        Me.Label10 = CType(Me.GroupHeader5.Controls.Item(20), DataDynamics.ActiveReports.Label)
        Me.txtPageTotal = CType(Me.GroupHeader5.Controls.Item(21), DataDynamics.ActiveReports.TextBox)
        Me.txtPageNum = CType(Me.GroupHeader5.Controls.Item(22), DataDynamics.ActiveReports.TextBox)
        Me.lblHifun = CType(Me.GroupHeader5.Controls.Item(23), DataDynamics.ActiveReports.Label)
        Me.Label1 = CType(Me.GroupHeader5.Controls.Item(24), DataDynamics.ActiveReports.Label)
        Me.Label13 = CType(Me.GroupHeader5.Controls.Item(25), DataDynamics.ActiveReports.Label)
        Me.Label12 = CType(Me.GroupHeader5.Controls.Item(26), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.GroupHeader5.Controls.Item(27), DataDynamics.ActiveReports.Label)
        Me.Label14 = CType(Me.GroupHeader5.Controls.Item(28), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.GroupHeader5.Controls.Item(29), DataDynamics.ActiveReports.Label)
        Me.Label5 = CType(Me.GroupHeader5.Controls.Item(30), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.GroupHeader5.Controls.Item(31), DataDynamics.ActiveReports.Label)
        Me.Label15 = CType(Me.GroupHeader5.Controls.Item(32), DataDynamics.ActiveReports.Label)
        Me.Label16 = CType(Me.GroupHeader5.Controls.Item(33), DataDynamics.ActiveReports.Label)
        Me.Label17 = CType(Me.GroupHeader5.Controls.Item(34), DataDynamics.ActiveReports.Label)
        Me.Label18 = CType(Me.GroupHeader5.Controls.Item(35), DataDynamics.ActiveReports.Label)
        Me.Label19 = CType(Me.GroupHeader5.Controls.Item(36), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(Me.GroupHeader5.Controls.Item(37), DataDynamics.ActiveReports.Line)
        Me.Line18 = CType(Me.GroupHeader5.Controls.Item(38), DataDynamics.ActiveReports.Line)
        Me.Line19 = CType(Me.GroupHeader5.Controls.Item(39), DataDynamics.ActiveReports.Line)
        Me.Line20 = CType(Me.GroupHeader5.Controls.Item(40), DataDynamics.ActiveReports.Line)
        Me.Line21 = CType(Me.GroupHeader5.Controls.Item(41), DataDynamics.ActiveReports.Line)
        Me.Line22 = CType(Me.GroupHeader5.Controls.Item(42), DataDynamics.ActiveReports.Line)
        Me.Line23 = CType(Me.GroupHeader5.Controls.Item(43), DataDynamics.ActiveReports.Line)
        Me.Line24 = CType(Me.GroupHeader5.Controls.Item(44), DataDynamics.ActiveReports.Line)
        Me.Line25 = CType(Me.GroupHeader5.Controls.Item(45), DataDynamics.ActiveReports.Line)
        Me.Line26 = CType(Me.GroupHeader5.Controls.Item(46), DataDynamics.ActiveReports.Line)
        Me.Line27 = CType(Me.GroupHeader5.Controls.Item(47), DataDynamics.ActiveReports.Line)
        Me.Line28 = CType(Me.GroupHeader5.Controls.Item(48), DataDynamics.ActiveReports.Line)
        Me.Line29 = CType(Me.GroupHeader5.Controls.Item(49), DataDynamics.ActiveReports.Line)
        Me.Line30 = CType(Me.GroupHeader5.Controls.Item(50), DataDynamics.ActiveReports.Line)
        Me.Line31 = CType(Me.GroupHeader5.Controls.Item(51), DataDynamics.ActiveReports.Line)

        '----- DetailObject -----
        Me.txtSIZE_NM = CType(Me.Detail.Controls.Item(0), DataDynamics.ActiveReports.TextBox)
        Me.txtCOLOR_NM = CType(Me.Detail.Controls.Item(1), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_NM = CType(Me.Detail.Controls.Item(2), DataDynamics.ActiveReports.TextBox)
        Me.txtUKEIN = CType(Me.Detail.Controls.Item(3), DataDynamics.ActiveReports.TextBox)
        Me.txtJAN_NM = CType(Me.Detail.Controls.Item(4), DataDynamics.ActiveReports.TextBox)
        Me.txtBIKO = CType(Me.Detail.Controls.Item(5), DataDynamics.ActiveReports.TextBox)
        Me.txtLINE = CType(Me.Detail.Controls.Item(6), DataDynamics.ActiveReports.TextBox)
        Me.txtHINBAN = CType(Me.Detail.Controls.Item(7), DataDynamics.ActiveReports.TextBox)
        Me.txtDKINN = CType(Me.Detail.Controls.Item(8), DataDynamics.ActiveReports.TextBox)
        Me.txtJAN = CType(Me.Detail.Controls.Item(9), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU = CType(Me.Detail.Controls.Item(10), DataDynamics.ActiveReports.TextBox)
        Me.Line64 = CType(Me.Detail.Controls.Item(11), DataDynamics.ActiveReports.Line)
        Me.Line65 = CType(Me.Detail.Controls.Item(12), DataDynamics.ActiveReports.Line)
        Me.Line66 = CType(Me.Detail.Controls.Item(13), DataDynamics.ActiveReports.Line)
        Me.Line67 = CType(Me.Detail.Controls.Item(14), DataDynamics.ActiveReports.Line)
        Me.Line69 = CType(Me.Detail.Controls.Item(15), DataDynamics.ActiveReports.Line)
        Me.Line70 = CType(Me.Detail.Controls.Item(16), DataDynamics.ActiveReports.Line)
        Me.Line71 = CType(Me.Detail.Controls.Item(17), DataDynamics.ActiveReports.Line)
        Me.Line72 = CType(Me.Detail.Controls.Item(18), DataDynamics.ActiveReports.Line)
        Me.Line73 = CType(Me.Detail.Controls.Item(19), DataDynamics.ActiveReports.Line)
        Me.Line74 = CType(Me.Detail.Controls.Item(20), DataDynamics.ActiveReports.Line)
        Me.Line75 = CType(Me.Detail.Controls.Item(21), DataDynamics.ActiveReports.Line)
        Me.Line76 = CType(Me.Detail.Controls.Item(22), DataDynamics.ActiveReports.Line)
        ' These two boxes sit at index 23 and 24, after the lines, so the price columns are not
        ' contiguous in the control list.
        Me.txtDKEIN = CType(Me.Detail.Controls.Item(23), DataDynamics.ActiveReports.TextBox)
        Me.txtUKINN = CType(Me.Detail.Controls.Item(24), DataDynamics.ActiveReports.TextBox)
        Me.Line16 = CType(Me.Detail.Controls.Item(25), DataDynamics.ActiveReports.Line)
        Me.Line32 = CType(Me.Detail.Controls.Item(26), DataDynamics.ActiveReports.Line)
        Me.Line33 = CType(Me.Detail.Controls.Item(27), DataDynamics.ActiveReports.Line)

        '----- GroupFooter5 Object -----
        Me.Line5 = CType(Me.GroupFooter5.Controls.Item(0), DataDynamics.ActiveReports.Line)
        Me.Label7 = CType(Me.GroupFooter5.Controls.Item(1), DataDynamics.ActiveReports.Label)
        Me.Label8 = CType(Me.GroupFooter5.Controls.Item(2), DataDynamics.ActiveReports.Label)
        Me.Label9 = CType(Me.GroupFooter5.Controls.Item(3), DataDynamics.ActiveReports.Label)
        Me.txtTKOSU = CType(Me.GroupFooter5.Controls.Item(4), DataDynamics.ActiveReports.TextBox)
        Me.Line6 = CType(Me.GroupFooter5.Controls.Item(5), DataDynamics.ActiveReports.Line)
        Me.Line7 = CType(Me.GroupFooter5.Controls.Item(6), DataDynamics.ActiveReports.Line)
        Me.Line9 = CType(Me.GroupFooter5.Controls.Item(7), DataDynamics.ActiveReports.Line)
        Me.Line10 = CType(Me.GroupFooter5.Controls.Item(8), DataDynamics.ActiveReports.Line)
        Me.Line11 = CType(Me.GroupFooter5.Controls.Item(9), DataDynamics.ActiveReports.Line)
        Me.Line12 = CType(Me.GroupFooter5.Controls.Item(10), DataDynamics.ActiveReports.Line)
        Me.Line13 = CType(Me.GroupFooter5.Controls.Item(11), DataDynamics.ActiveReports.Line)
        Me.Line14 = CType(Me.GroupFooter5.Controls.Item(12), DataDynamics.ActiveReports.Line)
        Me.Line15 = CType(Me.GroupFooter5.Controls.Item(13), DataDynamics.ActiveReports.Line)
        Me.txtTDKEI = CType(Me.GroupFooter5.Controls.Item(14), DataDynamics.ActiveReports.TextBox)
        Me.txtTUKEI = CType(Me.GroupFooter5.Controls.Item(15), DataDynamics.ActiveReports.TextBox)
    End Sub

    ''' <summary>
    ''' Binding happens here so that a caller can set the data source and run the report immediately
    ''' after construction.
    ''' </summary>
    Public Sub New()
        InitializeReport()
    End Sub

    ''' <summary>
    ''' Runs once before any data is read, so every setting here applies to the whole run. The
    ''' groups nest in the order KUBN, TENPO, SIIRE_NM, DDATE, DENP. ActiveReports starts a group
    ''' whenever a field's value changes between consecutive records, so the data must arrive sorted
    ''' on those keys in that order, or one slip splits into several.
    ''' </summary>
    Private Sub rptSITZ_DataInitialize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DataInitialize
        With Me.GroupHeader1
            .DataField = "KUBN"
            .GroupKeepTogether = GroupKeepTogether.All
            .KeepTogether = True
            .NewPage = NewPage.None
            .RepeatStyle = RepeatStyle.All
        End With

        ' GroupHeader2 breaks on TENPO but has no bound controls; it only separates groups.
        With Me.GroupHeader2
            .DataField = "TENPO"
            .GroupKeepTogether = GroupKeepTogether.All
            .KeepTogether = True
            .NewPage = NewPage.None
            .RepeatStyle = RepeatStyle.All
        End With

        With Me.GroupHeader3
            .DataField = "SIIRE_NM"
            .GroupKeepTogether = GroupKeepTogether.All
            .KeepTogether = True
            .NewPage = NewPage.None
            .RepeatStyle = RepeatStyle.All
        End With

        ' OnPageIncludeNoDetail reprints this header on every page that the DDATE group spans,
        ' including pages that carry no detail rows.
        With Me.GroupHeader4
            .DataField = "DDATE"
            .GroupKeepTogether = GroupKeepTogether.All
            .KeepTogether = True
            .NewPage = NewPage.None
            .RepeatStyle = RepeatStyle.OnPageIncludeNoDetail
        End With

        ' DENP is the innermost group, and NewPage.Before starts each slip on a fresh page.
        ' KeepTogether is False so that a long slip header is allowed to split across pages, and
        ' the repeat style reprints the header at the top of each continuation page.
        With Me.GroupHeader5
            .DataField = "DENP"
            .GroupKeepTogether = GroupKeepTogether.All
            .KeepTogether = False
            .NewPage = NewPage.Before
            .RepeatStyle = RepeatStyle.OnPageIncludeNoDetail
        End With

        ' SummaryRunning.Group makes this a running page count that restarts at each DENP group.
        ' For a three-page slip it shows 1, 2 and 3 on its pages.
        With Me.txtPageNum
            .SummaryGroup = "GroupHeader5"
            .SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.Group
            .SummaryType = DataDynamics.ActiveReports.SummaryType.PageCount
        End With

        ' With SummaryRunning.None, the count is the slip's total pages rather than a running
        ' count. The same three-page slip yields 3 on every page, which GroupHeader5_BeforePrint
        ' compares against 2.
        With txtPageTotal
            .SummaryGroup = "GroupHeader5"
            .SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.None
            .SummaryType = DataDynamics.ActiveReports.SummaryType.PageCount
        End With

        ' Now is read once here, so every page of the run carries the same timestamp rather than
        ' the time each page was rendered.
        lblDATE.Text = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        '表示桁数制御
        If gbln数量小数桁 Then
            ' With the setting off, the layout's own format from the .rpx stays in effect. With it
            ' on, the detail quantity and the footer total switch together, so both show two
            ' decimals.
            txtKOSU.OutputFormat = "###,##0.00"
            txtTKOSU.OutputFormat = "###,##0.00"
        End If

        ' Only the unit-cost box is reformatted here. The amount box and the footer total keep the
        ' layout's format.
        If gbln原価小数桁 Then
            txtDKINN.OutputFormat = "###,##0.00"
            txtDKINN.OutputFormat = "###,##0.00"
        End If

        '備考の欄をクリア
        txtBIKO.Text = ""

        '単価の印字
        If gintPricePrint > 0 Then
            ' The two checks stack. With gintPricePrint at 0 all price columns show, at 1 only the
            ' DKINN, DKEIN and TDKEI set is hidden, and at 2 or more the UKINN, UKEIN and TUKEI
            ' set is hidden as well. Detail and footer boxes are hidden together so that no total
            ' appears without its column.
            txtDKINN.Visible = False
            txtDKEIN.Visible = False
            txtTDKEI.Visible = False
        End If

        '請求単価の印字
        If gintPricePrint > 1 Then
            ' This block is reached only when the first block has already hidden the other price
            ' set, since any value above 1 is also above 0.
            txtUKINN.Visible = False
            txtUKEIN.Visible = False
            txtTUKEI.Visible = False
        End If

        ' With CanGrow off, each detail row keeps its layout height whatever the length of its
        ' text. The fixed twelve-row break in Detail_Format counts rows, not height, so rows of
        ' equal height keep each page the same size.
        txtCOLOR_NM.CanGrow = False
        txtSIZE_NM.CanGrow = False
        txtBUMON_NM.CanGrow = False
        txtHINBAN.CanGrow = False
        txtBIKO.CanGrow = False

        ' Filled once here; the value shows wherever GroupHeader3 prints.
        txtCompany.Text = gstrCompany

    End Sub

    ''' <summary>
    ''' The title is picked from the KUBN value in the bound text
    ''' box, so that box must already hold the group's value when Format fires.
    ''' </summary>
    Private Sub GroupHeader1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader1.Format
        ' fncCheck_CInt turns the bound text into a number. Any code other than 1, 2, 3, 4, 11 or
        ' 12, such as 5 or 10, falls through to the Case Else title.
        Select Case fncCheck_CInt(txtKUBN.Text)
            Case 1
                txtTitle.Text = "仕 入 伝 票"
            Case 2
                txtTitle.Text = "返 品 伝 票"
            Case 3
                txtTitle.Text = "値 引 伝 票"
            Case 4
                txtTitle.Text = "売価変更 伝 票"

            Case 11
                txtTitle.Text = "現金仕入 伝 票"
            Case 12
                txtTitle.Text = "現金返品 伝 票"
            Case Else
                txtTitle.Text = "区分不明 伝 票"
        End Select

        ' The suffix is appended to whichever title was chosen above. For example, KUBN 2 with
        ' ITAK 1 prints the Case 2 title followed by the suffix, while any other ITAK value leaves
        ' the title unchanged.
        If fncCheck_CInt(txtITAK.Text) = 1 Then
            txtTitle.Text += "（委 託）"
        End If
    End Sub

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' Both counters are advanced before they are read, so the first row of a slip sees 1 in
        ' each.
        mintLineCnt = mintLineCnt + 1
        mintLineGyo = mintLineGyo + 1

        ' Shows the slip-wide row number rather than the per-page count. The thirteenth row prints
        ' 13 at the top of page 2, not 1.
        txtLINE.Value = mintLineGyo

        ' Sets a break before the thirteenth row and restarts the page count. For example, rows 1–12
        ' print on page 1, row 13 opens page 2 and its count starts at 1 again, and row 25 opens
        ' page 3, so a slip of exactly twelve rows keeps its totals on page 1. NewPage must go back
        ' to None on other rows, because the setting stays on the section.
        If mintLineCnt > 12 Then
            Me.Detail.NewPage = NewPage.Before
            mintLineCnt = 1
        Else
            Me.Detail.NewPage = NewPage.None
        End If

        ' The memo appears only on a slip's first row, because mintLineGyo is 1 only right after
        ' GroupHeader5_AfterPrint has cleared it. The explicit blank on every other row is needed,
        ' because a Text value set during one Format call stays on the control for later rows.
        If mintLineGyo = 1 Then
            txtBIKO.Text = txtMEMO.Text
        Else
            txtBIKO.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Clearing both counters after the slip header prints makes the next detail row number 1 and
    ''' begins a fresh twelve-row page count.
    ''' </summary>
    Private Sub GroupHeader5_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader5.AfterPrint
        mintLineCnt = 0
        mintLineGyo = 0
    End Sub

    ''' <summary>
    ''' The page total comes from the PageCount summary set in DataInitialize. For a one-page slip,
    ''' the page number and lblHifun are hidden so that no numbering prints. For a slip of two or
    ''' more pages, for example three, txtPageNum and lblHifun print on each of its pages.
    ''' </summary>
    Private Sub GroupHeader5_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader5.BeforePrint
        If CInt(txtPageTotal.Text) < 2 Then
            txtPageTotal.Visible = False
            txtPageNum.Visible = False
            lblHifun.Visible = False
        Else
            txtPageTotal.Visible = False
            txtPageNum.Visible = True
            lblHifun.Visible = True
        End If
    End Sub

    Private Sub GroupFooter5_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupFooter5.BeforePrint
    End Sub

    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format

    End Sub
End Class
