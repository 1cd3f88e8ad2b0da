' Stand-in for DataDynamics ActiveReports, only the members MT0322 calls: a plain report walker that draws its pages
' (lines, boxes and text) in the preview and to the printer.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Xml
Imports ARDoc = DataDynamics.ActiveReports.Document
Imports WF = System.Windows.Forms

Namespace Global.DataDynamics.ActiveReports
    Public Enum GroupKeepTogether
        All
    End Enum
    Public Enum NewPage
        None
        Before
        After
    End Enum
    Public Enum RepeatStyle
        None
        All
        OnPageIncludeNoDetail
    End Enum
    ''' <summary>
    ''' SummaryRunning has no All member in this stub; ActiveReports also offers All.
    ''' </summary>
    Public Enum SummaryRunning
        None
        Group
    End Enum
    ''' <summary>
    ''' Only PageCount is filled in by this stub. ActiveReports also computes totals such as
    ''' SubTotal and GrandTotal, which have no member here.
    ''' </summary>
    Public Enum SummaryType
        None
        PageCount
    End Enum

    ''' <summary>
    ''' レポート本体。LoadLayout で自前の XML レイアウトを読み、Run でデータを group 毎に流して
    ''' Document に頁を並べる(文字と罫線の位置だけを持つ簡易な頁)。
    ''' </summary>
    Public Class ActiveReport
        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Property DataSource As Object
        Public ReadOnly Property Document As New ARDoc.Document
        Public ReadOnly Property Sections As New SectionCollection

        Private Const P_HEAD As Integer = 0    '頁・レポートのヘッダ、フッタ
        Private Const P_FRESH As Integer = 1   'group の開始で印字したヘッダ(後続と同じ頁に送る)
        Private Const P_REPEAT As Integer = 2  '頁替りで繰り返したヘッダ
        Private Const P_BODY As Integer = 3    '明細・フッタ

        Private msngMargin As Single = 0.4F
        Private mlstHead As List(Of GroupHeader)
        Private mlstFoot As List(Of GroupFooter)
        Private mintOrd() As Integer            'group 毎の通番(何件目の group か)
        Private mblnOpen() As Boolean
        Private mlstPages As List(Of ARDoc.Page)
        Private mpage As ARDoc.Page
        Private msngY As Single
        Private mblnBreak As Boolean            'NewPage.After の改頁待ち
        Private mdicTotal As New Dictionary(Of String, Integer)  'group 通番毎の頁数(前回の流し)

        Public Sub LoadLayout(ByVal type As Type, ByVal strResourceName As String)
            Dim xdc As New XmlDocument
            Using stm As IO.Stream = type.Assembly.GetManifestResourceStream(strResourceName)
                xdc.Load(stm)
            End Using
            Dim xRoot As XmlElement = xdc.DocumentElement
            Document.sngPageWidth = fncSng(xRoot, "PageWidth", 11.69F)
            Document.sngPageHeight = fncSng(xRoot, "PageHeight", 8.27F)
            msngMargin = fncSng(xRoot, "Margin", 0.4F)
            Sections.mlst.Clear()
            For Each xSec As XmlElement In xRoot.SelectNodes("Section")
                Dim sec As Section
                Select Case xSec.GetAttribute("Type")
                    Case "ReportHeader" : sec = New ReportHeader
                    Case "PageHeader" : sec = New PageHeader
                    Case "GroupHeader" : sec = New GroupHeader With {.DataField = xSec.GetAttribute("DataField")}
                    Case "Detail" : sec = New Detail
                    Case "GroupFooter" : sec = New GroupFooter
                    Case "PageFooter" : sec = New PageFooter
                    Case Else : sec = New ReportFooter
                End Select
                sec.strName = xSec.GetAttribute("Name")
                sec.sngHeight = fncSng(xSec, "Height", 0)
                For Each xCtl As XmlElement In xSec.SelectNodes("*")
                    Dim ctl As ARControl
                    Select Case xCtl.Name
                        Case "TextBox"
                            ctl = New TextBox With {.DataField = xCtl.GetAttribute("DataField"),
                                .OutputFormat = xCtl.GetAttribute("OutputFormat"), .Text = xCtl.GetAttribute("Text")}
                        Case "Label" : ctl = New Label With {.Text = xCtl.GetAttribute("Text")}
                        Case "Line" : ctl = New Line
                        Case Else : ctl = New Shape
                    End Select
                    With ctl
                        .strName = xCtl.GetAttribute("Name")
                        .sngLeft = fncSng(xCtl, "Left", 0) : .sngTop = fncSng(xCtl, "Top", 0)
                        .sngWidth = fncSng(xCtl, "Width", 0) : .sngHeight = fncSng(xCtl, "Height", 0)
                        .Visible = (xCtl.GetAttribute("Visible") <> "False")
                        .sngSize = fncSng(xCtl, "FontSize", 9)
                        .blnBold = (xCtl.GetAttribute("Bold") = "True")
                        ' In this stub every control takes its font name from the layout root, or
                        ' IPAGothic. ActiveReports keeps a font per control.
                        If xRoot.HasAttribute("FontName") Then .strFont = xRoot.GetAttribute("FontName")
                        Select Case xCtl.GetAttribute("Align")
                            Case "Center" : .enmAlign = StringAlignment.Center
                            Case "Right" : .enmAlign = StringAlignment.Far
                        End Select
                    End With
                    sec.Controls.mlst.Add(ctl)
                Next
                Sections.mlst.Add(sec)
            Next
        End Sub

        Private Shared Function fncSng(ByVal x As XmlElement, ByVal strName As String, ByVal sngDef As Single) As Single
            If Not x.HasAttribute(strName) Then Return sngDef
            Return Single.Parse(x.GetAttribute(strName), Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' DataSource(DataTable)を流して頁を作る。group の頁数(PageCount 集計)は先に知る必要がある
        ''' (GroupHeader の BeforePrint で読まれる)ので、二度流して二度目に一度目の頁数を使う。
        ''' </summary>
        Public Sub Run()
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            mlstHead = Sections.mlst.OfType(Of GroupHeader).ToList()
            mlstFoot = Sections.mlst.OfType(Of GroupFooter).Reverse().ToList()   'フッタは内側から並ぶ
            mdicTotal.Clear()
            ' Each pass raises every section's Format, BeforePrint and AfterPrint, so handlers run
            ' twice per Run in this stub. ActiveReports runs the data once.
            subRunPass()
            subRunPass()
            Document.Pages = mlstPages
        End Sub

        Private Sub subRunPass()
            Dim dtb As DataTable = CType(DataSource, DataTable)
            Dim n As Integer = mlstHead.Count
            Dim drwPrev As DataRow = Nothing
            ReDim mintOrd(n - 1)
            ReDim mblnOpen(n - 1)
            mlstPages = New List(Of ARDoc.Page)
            mpage = Nothing
            mblnBreak = False

            subPlace(fncSection(Of ReportHeader)(), P_HEAD)
            For Each drw As DataRow In dtb.Rows
                Dim intLv As Integer = 0
                If drwPrev IsNot Nothing Then
                    '値の変わった一番外側の group から閉じて開き直す
                    intLv = n
                    For k As Integer = 0 To n - 1
                        If Not Object.Equals(fncField(drwPrev, mlstHead(k).DataField), fncField(drw, mlstHead(k).DataField)) Then
                            intLv = k
                            Exit For
                        End If
                    Next
                    For k As Integer = n - 1 To intLv Step -1
                        subCloseGroup(k, drwPrev)
                    Next
                End If
                For k As Integer = intLv To n - 1
                    mintOrd(k) += 1
                    mblnOpen(k) = True
                Next
                For k As Integer = intLv To n - 1
                    subBind(mlstHead(k), drw)
                    subPlace(mlstHead(k), P_FRESH)
                Next
                Dim secDetail As Detail = fncSection(Of Detail)()
                subBind(secDetail, drw)
                subPlace(secDetail, P_BODY)
                drwPrev = drw
            Next
            If drwPrev IsNot Nothing Then
                For k As Integer = n - 1 To 0 Step -1
                    subCloseGroup(k, drwPrev)
                Next
            End If
            subPlace(fncSection(Of ReportFooter)(), P_HEAD)
            If mpage IsNot Nothing Then subEndPage()
            subCountPages()
        End Sub

        Private Function fncSection(Of T As Section)() As T
            Return Sections.mlst.OfType(Of T).FirstOrDefault()
        End Function

        Private Shared Function fncField(ByVal drw As DataRow, ByVal strField As String) As Object
            If String.IsNullOrEmpty(strField) OrElse Not drw.Table.Columns.Contains(strField) Then Return Nothing
            If IsDBNull(drw(strField)) Then Return Nothing
            Return drw(strField)
        End Function

        'フッタは group の最終行の値で印字する
        Private Sub subCloseGroup(ByVal k As Integer, ByVal drw As DataRow)
            If k < mlstFoot.Count Then
                subBind(mlstFoot(k), drw)
                subPlace(mlstFoot(k), P_BODY)
            End If
            mblnOpen(k) = False
        End Sub

        Private Sub subBind(ByVal sec As Section, ByVal drw As DataRow)
            If sec Is Nothing Then Return
            For Each txt As TextBox In sec.Controls.mlst.OfType(Of TextBox)
                If txt.DataField <> "" Then txt.Value = fncField(drw, txt.DataField)
            Next
        End Sub

        ''' <summary>
        ''' Format を起こしてから置き場所を決める(Format で NewPage が変わる)。改頁は NewPage.Before
        ''' (頁に明細等がある時)、前の NewPage.After、頁の残りが足りない時。
        ''' </summary>
        Private Sub subPlace(ByVal sec As Section, ByVal intKind As Integer)
            If sec Is Nothing Then Return
            sec.subRaise(0)
            Dim enmNew As NewPage = NewPage.None
            If TypeOf sec Is GroupHeader Then enmNew = CType(sec, GroupHeader).NewPage
            If TypeOf sec Is Detail Then enmNew = CType(sec, Detail).NewPage
            Dim intLimit As Integer = If(intKind = P_FRESH, mlstHead.IndexOf(CType(sec, GroupHeader)), mlstHead.Count)
            If mpage Is Nothing Then
                subStartPage(New List(Of PlacedSection), intLimit)
            ElseIf mblnBreak OrElse
                   (enmNew = NewPage.Before AndAlso mpage.mlst.Exists(Function(p) p.intKind = P_BODY)) OrElse
                   msngY + sec.sngHeight > fncBodyBottom() Then
                subBreak(intLimit)
            End If
            mblnBreak = False
            subAdd(sec, intKind, True)
            If enmNew = NewPage.After Then mblnBreak = True
        End Sub

        Private Function fncBodyBottom() As Single
            Dim secFoot As PageFooter = fncSection(Of PageFooter)()
            Return Document.sngPageHeight - msngMargin - If(secFoot Is Nothing, 0, secFoot.sngHeight)
        End Function

        '頁末に残った開始ヘッダは次頁へ送る(ヘッダだけが頁末に残らない)
        Private Sub subBreak(ByVal intLimit As Integer)
            Dim lstMove As New List(Of PlacedSection)
            Do While mpage.mlst.Count > 0 AndAlso mpage.mlst(mpage.mlst.Count - 1).intKind = P_FRESH
                lstMove.Insert(0, mpage.mlst(mpage.mlst.Count - 1))
                mpage.mlst.RemoveAt(mpage.mlst.Count - 1)
            Loop
            If lstMove.Count > 0 Then intLimit = Math.Min(intLimit, mlstHead.IndexOf(CType(lstMove(0).sec, GroupHeader)))
            subEndPage()
            subStartPage(lstMove, intLimit)
        End Sub

        '新しい頁: 頁ヘッダ、続いている group のヘッダ(RepeatStyle 指定のもの、イベント無し)、送られたヘッダ
        Private Sub subStartPage(ByVal lstMove As List(Of PlacedSection), ByVal intLimit As Integer)
            mpage = New ARDoc.Page
            mlstPages.Add(mpage)
            msngY = msngMargin
            Dim secHead As PageHeader = fncSection(Of PageHeader)()
            If secHead IsNot Nothing Then
                secHead.subRaise(0)
                subAdd(secHead, P_HEAD, True)
            End If
            For j As Integer = 0 To intLimit - 1
                If mblnOpen(j) AndAlso mlstHead(j).RepeatStyle <> RepeatStyle.None Then subAdd(mlstHead(j), P_REPEAT, False)
            Next
            For Each plc As PlacedSection In lstMove
                plc.sngY = msngY
                mpage.mlst.Add(plc)
                msngY += plc.sec.sngHeight
            Next
        End Sub

        Private Sub subEndPage()
            Dim secFoot As PageFooter = fncSection(Of PageFooter)()
            If secFoot Is Nothing Then Return
            secFoot.subRaise(0)
            msngY = fncBodyBottom()
            subAdd(secFoot, P_HEAD, True)
        End Sub

        '頁に置く: BeforePrint → 各コントロールの状態を写す → AfterPrint
        Private Sub subAdd(ByVal sec As Section, ByVal intKind As Integer, ByVal blnEvents As Boolean)
            Dim plc As New PlacedSection With {.sec = sec, .intKind = intKind, .sngY = msngY, .intOrd = CType(mintOrd.Clone(), Integer())}
            For Each txt As TextBox In sec.Controls.mlst.OfType(Of TextBox)
                Dim intLv As Integer = fncSummaryLevel(txt)
                If intLv >= 0 AndAlso txt.SummaryRunning = SummaryRunning.None Then
                    Dim intTotal As Integer = 1
                    mdicTotal.TryGetValue(intLv & "|" & mintOrd(intLv), intTotal)
                    txt.Value = Math.Max(intTotal, 1)
                End If
            Next
            If blnEvents Then sec.subRaise(1)
            For Each ctl As ARControl In sec.Controls.mlst
                If Not ctl.Visible Then Continue For
                Dim strText As String = ""
                If TypeOf ctl Is TextBox Then strText = CType(ctl, TextBox).Text
                If TypeOf ctl Is Label Then strText = CType(ctl, Label).Text
                plc.lstItems.Add(New ARDoc.PageItem(ctl, strText, msngMargin))
            Next
            mpage.mlst.Add(plc)
            msngY += sec.sngHeight
            If blnEvents Then sec.subRaise(2)
        End Sub

        Private Function fncSummaryLevel(ByVal txt As TextBox) As Integer
            If txt.SummaryType <> SummaryType.PageCount OrElse String.IsNullOrEmpty(txt.SummaryGroup) Then Return -1
            Return mlstHead.FindIndex(Function(h) h.strName = txt.SummaryGroup)
        End Function

        '流し終えたら group 毎の頁数を数え、PageCount 集計の文字(頁番号・頁数)を入れる
        Private Sub subCountPages()
            Dim dicFirst As New Dictionary(Of String, Integer)
            mdicTotal.Clear()
            For p As Integer = 0 To mlstPages.Count - 1
                For Each plc As PlacedSection In mlstPages(p).mlst.Where(Function(x) x.intKind <> P_HEAD)
                    For k As Integer = 0 To plc.intOrd.Length - 1
                        Dim strKey As String = k & "|" & plc.intOrd(k)
                        If Not dicFirst.ContainsKey(strKey) Then dicFirst(strKey) = p
                        mdicTotal(strKey) = p - dicFirst(strKey) + 1
                    Next
                Next
            Next
            For p As Integer = 0 To mlstPages.Count - 1
                For Each plc As PlacedSection In mlstPages(p).mlst
                    For Each itm As ARDoc.PageItem In plc.lstItems
                        Dim txt As TextBox = TryCast(itm.ctlSource, TextBox)
                        Dim intLv As Integer = If(txt Is Nothing, -1, fncSummaryLevel(txt))
                        If intLv < 0 Then Continue For
                        Dim strKey As String = intLv & "|" & plc.intOrd(intLv)
                        itm.Text = TextBox.fncFormat(If(txt.SummaryRunning = SummaryRunning.Group, p - dicFirst(strKey) + 1, mdicTotal(strKey)), txt.OutputFormat)
                    Next
                    For Each itm As ARDoc.PageItem In plc.lstItems
                        itm.Top = plc.sngY + itm.ctlSource.sngTop
                    Next
                Next
                mlstPages(p).Items = mlstPages(p).mlst.SelectMany(Function(x) x.lstItems).ToList()
            Next
        End Sub
    End Class

    Friend Class PlacedSection                              '頁に置いたセクション1つ分
        Friend sec As Section
        Friend intKind As Integer
        Friend sngY As Single
        Friend intOrd() As Integer
        Friend lstItems As New List(Of ARDoc.PageItem)
    End Class

    Public Class SectionCollection                          ' (invented) type of ActiveReport.Sections
        Friend ReadOnly mlst As New List(Of Section)
        Default Public ReadOnly Property Item(ByVal strName As String) As Section
            Get
                Return mlst.Find(Function(s) s.strName = strName)
            End Get
        End Property
    End Class

    Public Class Section                                    ' (invented name) common base of the section classes
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Public Event BeforePrint(ByVal sender As Object, ByVal e As EventArgs)
        Public Event AfterPrint(ByVal sender As Object, ByVal e As EventArgs)
        Public ReadOnly Property Controls As New ARControlCollection
        Friend strName As String = ""
        Friend sngHeight As Single

        Friend Sub subRaise(ByVal intEvent As Integer)
            Select Case intEvent
                Case 0 : RaiseEvent Format(Me, EventArgs.Empty)
                Case 1 : RaiseEvent BeforePrint(Me, EventArgs.Empty)
                Case Else : RaiseEvent AfterPrint(Me, EventArgs.Empty)
            End Select
        End Sub
    End Class
    Public Class ReportHeader
        Inherits Section
    End Class
    Public Class ReportFooter
        Inherits Section
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
        Public Property DataField As String
        Public Property GroupKeepTogether As GroupKeepTogether   '開始ヘッダは常に後続と同じ頁に送る
        Public Property KeepTogether As Boolean                  'セクションの高さは固定なので分割は起きない
        Public Property NewPage As NewPage
        Public Property RepeatStyle As RepeatStyle
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
        Public Property NewPage As NewPage
    End Class

    Public Class ARControlCollection                        ' (invented) type of Section.Controls
        Friend ReadOnly mlst As New List(Of ARControl)
        Public ReadOnly Property Item(ByVal intIndex As Integer) As ARControl
            Get
                Return mlst(intIndex)
            End Get
        End Property
    End Class

    Public Class ARControl                                  ' (invented) common base of report controls
        Public Property Visible As Boolean = True
        Friend strName As String = ""
        Friend sngLeft, sngTop, sngWidth, sngHeight As Single   'インチ(Line は始点と終点までの幅・高さ)
        Friend strFont As String = "IPAGothic"
        Friend sngSize As Single = 9
        Friend blnBold As Boolean
        Friend enmAlign As StringAlignment = StringAlignment.Near
    End Class
    Public Class TextBox
        Inherits ARControl
        Private mstrText As String = ""
        Private mobjValue As Object
        Public Property DataField As String = ""
        Public Property OutputFormat As String = ""
        ''' <summary>
        ''' Setting CanGrow has no effect in this stub, unlike ActiveReports, where it lets the
        ''' control and its section grow to fit the text.
        ''' </summary>
        Public Property CanGrow As Boolean                   '高さは固定、はみ出した文字は切る
        Public Property SummaryGroup As String
        Public Property SummaryRunning As SummaryRunning
        Public Property SummaryType As SummaryType

        Public Property Text As String
            Get
                Return mstrText
            End Get
            Set(ByVal value As String)
                mstrText = If(value, "")
                mobjValue = value
            End Set
        End Property

        'Value を入れると OutputFormat で書式化した文字になる
        Public Property Value As Object
            Get
                Return mobjValue
            End Get
            Set(ByVal value As Object)
                mobjValue = value
                mstrText = fncFormat(value, OutputFormat)
            End Set
        End Property

        Friend Shared Function fncFormat(ByVal objValue As Object, ByVal strFormat As String) As String
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return ""
            If strFormat <> "" AndAlso IsNumeric(objValue) Then Return Strings.Format(CDec(objValue), strFormat)
            Return objValue.ToString()
        End Function
    End Class
    Public Class Label
        Inherits ARControl
        Public Property Text As String = ""
    End Class
    Public Class Line
        Inherits ARControl
    End Class
    Public Class Shape
        Inherits ARControl
    End Class
End Namespace

Namespace Global.DataDynamics.ActiveReports.Document
    Public Class Document
        Public ReadOnly Property Printer As New Printer
        Public Property Pages As New List(Of Page)              ' (invented) the laid-out pages
        Friend sngPageWidth As Single = 11.69F
        Friend sngPageHeight As Single = 8.27F

        ''' <summary>頁を順にプリンタへ出す(通常使うプリンタ)。</summary>
        Public Sub Print()
            Dim intPage As Integer = 0
            Using pdc As New System.Drawing.Printing.PrintDocument
                pdc.DefaultPageSettings.Landscape = Printer.Landscape
                AddHandler pdc.PrintPage,
                    Sub(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
                        'Mono の印刷は DrawString の文字を落とすので、プレビューと同じ絵を画像にして頁に置く(位置は 1/100 インチ)
                        Using bmp As New Bitmap(CInt(sngPageWidth * 200), CInt(sngPageHeight * 200)), g As Graphics = Graphics.FromImage(bmp)
                            g.Clear(Color.White)
                            Pages(intPage).subDraw(g, 200, 0, 0)
                            e.Graphics.DrawImage(bmp, -e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY, sngPageWidth * 100, sngPageHeight * 100)
                        End Using
                        intPage += 1
                        e.HasMorePages = intPage < Pages.Count
                    End Sub
                If Pages.Count > 0 Then pdc.Print()
            End Using
        End Sub
    End Class
    Public Class Printer                                    ' (invented name/namespace) type of Document.Printer
        Public Property Landscape As Boolean
    End Class

    Public Class Page                                       ' (invented) one laid-out page
        Public Property Items As New List(Of PageItem)
        Friend ReadOnly mlst As New List(Of Global.DataDynamics.ActiveReports.PlacedSection)

        '頁を描く(位置はインチ、sngDpi は 1 インチの画素数)
        Friend Sub subDraw(ByVal g As Graphics, ByVal sngDpi As Single, ByVal sngX As Single, ByVal sngY As Single)
            Using pen As New Pen(Color.Black, Math.Max(1.0F, sngDpi / 96)), sf As New StringFormat(StringFormatFlags.NoWrap)
                sf.LineAlignment = StringAlignment.Center
                For Each itm As PageItem In Items
                    Dim rct As New RectangleF(sngX + itm.Left * sngDpi, sngY + itm.Top * sngDpi, itm.Width * sngDpi, itm.Height * sngDpi)
                    Select Case itm.Kind
                        Case "Line" : g.DrawLine(pen, rct.Left, rct.Top, rct.Right, rct.Bottom)
                        Case "Shape" : g.DrawRectangle(pen, rct.X, rct.Y, rct.Width, rct.Height)
                        Case Else
                            Dim ctl As Global.DataDynamics.ActiveReports.ARControl = itm.ctlSource
                            Using fnt As New Font(ctl.strFont, ctl.sngSize * sngDpi / 72, If(ctl.blnBold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel)
                                sf.Alignment = ctl.enmAlign
                                g.DrawString(itm.Text, fnt, Brushes.Black, rct, sf)
                            End Using
                    End Select
                Next
            End Using
        End Sub
    End Class

    Public Class PageItem                                   ' (invented) a control as printed on a page
        Public Property Name As String
        Public Property Kind As String                      'TextBox / Label / Line / Shape
        Public Property Text As String
        Public Property Left As Single                      'インチ(用紙の左上から)
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Friend ctlSource As Global.DataDynamics.ActiveReports.ARControl

        Friend Sub New(ByVal ctl As Global.DataDynamics.ActiveReports.ARControl, ByVal strText As String, ByVal sngMargin As Single)
            ctlSource = ctl
            Name = ctl.strName
            Kind = ctl.GetType().Name
            Text = strText
            Left = sngMargin + ctl.sngLeft
            Width = ctl.sngWidth
            Height = ctl.sngHeight
        End Sub
    End Class
End Namespace

Namespace Global.DataDynamics.ActiveReports.Viewer
    ''' <summary>Document の頁を1頁ずつ表示する(前頁・次頁ボタン付き)。</summary>
    Public Class Viewer                                     ' (invented name/namespace) type of frmView.Viewer1
        Inherits WF.UserControl
        Private mdoc As ARDoc.Document
        Private mintPage As Integer
        Private ReadOnly mpnlScroll As New WF.Panel With {.Dock = WF.DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
        Private WithEvents mctlPage As New PageView
        Private ReadOnly mpnlBar As New WF.Panel With {.Dock = WF.DockStyle.Top, .Height = 30}
        Private WithEvents mbtnPrev As New WF.Button With {.Text = "前頁", .Left = 4, .Top = 3, .Width = 64}
        Private WithEvents mbtnNext As New WF.Button With {.Text = "次頁", .Left = 72, .Top = 3, .Width = 64}
        Private ReadOnly mlblPage As New WF.Label With {.Left = 144, .Top = 8, .AutoSize = True}

        Public Sub New()
            mpnlScroll.Controls.Add(mctlPage)
            mpnlBar.Controls.AddRange({mbtnPrev, mbtnNext, mlblPage})
            Controls.Add(mpnlScroll)
            Controls.Add(mpnlBar)
        End Sub

        Public Property Document As ARDoc.Document
            Get
                Return mdoc
            End Get
            Set(ByVal value As ARDoc.Document)
                mdoc = value
                subShow(0)
            End Set
        End Property

        'Run は Document を渡した後なので、表示される時に頁数を読み直す
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Visible Then subShow(mintPage)
        End Sub

        Private Sub subShow(ByVal intPage As Integer)
            Dim intCnt As Integer = If(mdoc Is Nothing, 0, mdoc.Pages.Count)
            mintPage = Math.Max(0, Math.Min(intPage, intCnt - 1))
            mlblPage.Text = If(intCnt = 0, "", (mintPage + 1) & " / " & intCnt)
            If mdoc IsNot Nothing Then mctlPage.Size = New Size(CInt(mdoc.sngPageWidth * 96), CInt(mdoc.sngPageHeight * 96))
            mctlPage.Invalidate()
        End Sub

        Private Sub mbtnPrev_Click(sender As Object, e As EventArgs) Handles mbtnPrev.Click
            subShow(mintPage - 1)
        End Sub

        Private Sub mbtnNext_Click(sender As Object, e As EventArgs) Handles mbtnNext.Click
            subShow(mintPage + 1)
        End Sub

        Private Sub mctlPage_Paint(sender As Object, e As WF.PaintEventArgs) Handles mctlPage.Paint
            e.Graphics.Clear(Color.White)
            If mdoc Is Nothing OrElse mintPage >= mdoc.Pages.Count Then Return
            mdoc.Pages(mintPage).subDraw(e.Graphics, 96, 0, 0)
        End Sub

        Private Class PageView
            Inherits WF.Control
            Public Sub New()
                SetStyle(WF.ControlStyles.OptimizedDoubleBuffer Or WF.ControlStyles.AllPaintingInWmPaint Or
                         WF.ControlStyles.UserPaint, True)
            End Sub
        End Class
    End Class
End Namespace
