' Stand-in for GrapeCity El Tabelle: the sheet template (TemplateData from the resx, cells, headers, rows) and the editors, only the members MT0322 calls.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports GrapeCity.Win.ElTabelle.Editors

Namespace Global.GrapeCity.Win.ElTabelle

    '***************************************************
    '* テンプレートの文字列 (frmMT0322.resx "mrsMEISAI.Data")
    '*   W|列幅|列幅|...
    '*   キー|列|段|列数|種別|見出し   (記述順 = タブ順)
    '*   種別: T桁(バイト長の文字) N書式(数値) R書式(計算・入力不可) B(ボタン) K(チェック)
    '***************************************************
    <TypeConverter(GetType(TemplateDataConverter))>
    Public Class TemplateData
        Friend mstrText As String
    End Class

    Public Class TemplateDataConverter                      ' resx の文字列から TemplateData を作る
        Inherits TypeConverter
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function
        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then Return New TemplateData With {.mstrText = CStr(value)}
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class

    Public Class Template
        Friend Const mcintRH As Integer = 18                ' 1段の高さ
        Friend mintWidth() As Integer                       ' 列幅
        Friend mlstCell As New List(Of MCell)               ' セル(タブ順)
        Private mobjCells As New MTemplateCells(Me)
        Private mobjHead As New MColumnHeaders

        Friend Sub New(ByVal strText As String)
            For Each strLine As String In strText.Split(ControlChars.Lf)
                Dim strItem() As String = strLine.Trim.Split("|"c)
                If strItem(0) = "W" Then
                    mintWidth = strItem.Skip(1).Select(Function(s) CInt(s)).ToArray
                ElseIf strItem.Length >= 6 Then
                    Dim cel As New MCell With {.mstrKey = strItem(0), .mintCol = CInt(strItem(1)), .mintRow = CInt(strItem(2)), .mintSpan = CInt(strItem(3))}
                    Dim strArg As String = strItem(4).Substring(1)
                    Select Case strItem(4)(0)
                        Case "T"c
                            cel.Editor = New TextEditor With {.LengthAsByte = True, .MaxLength = CInt(strArg)}
                        Case "N"c, "R"c
                            cel.Editor = New NumberEditor With {.Format = New NumberFormat(strArg), .DisplayFormat = New NumberFormat(strArg)}
                            cel.mblnRO = (strItem(4)(0) = "R"c)
                        Case "B"c
                            cel.Editor = New ButtonEditor
                        Case "K"c
                            cel.Editor = New CheckBoxEditor
                    End Select
                    mlstCell.Add(cel)
                    mobjHead.mdicCell((cel.mintCol, cel.mintRow)) = New MHeaderCell With {.Value = strItem(5)}
                End If
            Next
            ' 見出しは全ての (列, 段) にあり、幅はその列の幅
            For intCol As Integer = 0 To mintWidth.Length - 1
                For intRow As Integer = 0 To 1
                    If Not mobjHead.mdicCell.ContainsKey((intCol, intRow)) Then mobjHead.mdicCell((intCol, intRow)) = New MHeaderCell
                    mobjHead.mdicCell((intCol, intRow)).Size = New Size(mintWidth(intCol), mcintRH)
                Next
            Next
        End Sub

        Public ReadOnly Property Cells As MTemplateCells
            Get
                Return mobjCells
            End Get
        End Property
        Public ReadOnly Property ColumnHeaders As MColumnHeaders
            Get
                Return mobjHead
            End Get
        End Property

        Friend Function fncIndex(ByVal strKey As String) As Integer
            Return mlstCell.FindIndex(Function(c) c.mstrKey = strKey)
        End Function

        '列の左端 (行ヘッダーの右から)
        Friend Function fncLeft(ByVal intCol As Integer) As Integer
            Return mintWidth.Take(intCol).Sum()
        End Function
    End Class

    Public Class MTemplateCells                             ' (invented) type of Template.Cells
        Private mobjTpl As Template
        Friend Sub New(ByVal objTpl As Template)
            mobjTpl = objTpl
        End Sub
        ' 結合セルはその範囲のどの列でも引ける
        Default Public ReadOnly Property Item(ByVal intColumn As Integer, ByVal intRow As Integer) As MCell
            Get
                Return mobjTpl.mlstCell.Find(Function(c) c.mintRow = intRow AndAlso c.mintCol <= intColumn AndAlso intColumn < c.mintCol + c.mintSpan)
            End Get
        End Property
    End Class

    Public Class MCell                                      ' (invented) cell object
        Friend mstrKey As String
        Friend mintCol, mintRow, mintSpan As Integer
        Friend mblnRO As Boolean                            ' 計算項目 (入力不可)
        Friend mobjTpl As MCell                             ' 明細セルのときのテンプレートセル
        Friend mobjSheet As MultiRowSheet
        Private mobjEditor As Editor
        Private mobjValue As Object
        Private mblnEnabled As Boolean = True

        Friend Function fncNew(ByVal objSheet As MultiRowSheet) As MCell
            Return New MCell With {.mobjTpl = Me, .mstrKey = mstrKey, .mobjSheet = objSheet}
        End Function

        Public Property Editor As Editor
            Get
                If mobjTpl IsNot Nothing Then Return mobjTpl.Editor
                Return mobjEditor
            End Get
            Set(ByVal value As Editor)
                mobjEditor = value
            End Set
        End Property

        ' 数値セルは Decimal (未入力は 0)、チェックは 0/1、他は文字列
        Public Property Value As Object
            Get
                If TypeOf Editor Is NumberEditor Then Return If(IsNumeric(mobjValue), CDec(mobjValue), 0D)
                If TypeOf Editor Is CheckBoxEditor Then Return If(IsNumeric(mobjValue), CInt(mobjValue), 0)
                Return If(mobjValue Is Nothing, "", CStr(mobjValue))
            End Get
            Set(ByVal value As Object)
                mobjValue = value
                If mobjSheet IsNot Nothing Then mobjSheet.subCellChanged(Me)
            End Set
        End Property

        ' 数値は表示書式で編集した文字列
        Public Property Text As String
            Get
                Return fncFormat(False)
            End Get
            Set(ByVal value As String)
                Me.Value = value
            End Set
        End Property

        Friend Function fncFormat(ByVal blnEdit As Boolean) As String
            Dim ed As NumberEditor = TryCast(Editor, NumberEditor)
            If ed Is Nothing Then Return CStr(Value)
            Dim fmt As NumberFormat = If(blnEdit, ed.Format, ed.DisplayFormat)
            Return CDec(Value).ToString(If(fmt Is Nothing, "0.##", fmt.mstrFormat))
        End Function

        Public Property Enabled As Boolean
            Get
                Return mblnEnabled
            End Get
            Set(ByVal value As Boolean)
                mblnEnabled = value
                If mobjSheet IsNot Nothing Then mobjSheet.subCellChanged(Me)
            End Set
        End Property
    End Class

    Public Class MColumnHeaders                             ' (invented) type of ColumnHeaders
        Friend mdicCell As New Dictionary(Of (Integer, Integer), MHeaderCell)
        Default Public ReadOnly Property Item(ByVal intColumn As Integer, ByVal intRow As Integer) As MHeaderCell
            Get
                Return mdicCell((intColumn, intRow))
            End Get
        End Property
    End Class

    Public Class MHeaderCell                                ' (invented) header cell
        Public Property Size As Size
        Public Property Value As Object
        Friend mobjSheet As Control
        Private mstrCaption As String = ""
        Public Property Caption As String
            Get
                Return mstrCaption
            End Get
            Set(ByVal value As String)
                mstrCaption = value
                If mobjSheet IsNot Nothing Then mobjSheet.Invalidate()
            End Set
        End Property
    End Class

    Public Class MRowHeaders                                ' (invented) type of RowHeaders
        Friend mobjSheet As MultiRowSheet
        Public Property MaxMHeaders As Integer
        Public Function GetColumnWidth(ByVal intColumn As Integer) As Integer
            Return MultiRowSheet.mcintHW
        End Function
        Default Public ReadOnly Property Item(ByVal intMRow As Integer, ByVal intRow As Integer, ByVal intColumn As Integer) As MHeaderCell
            Get
                Return mobjSheet.mlstRow(intMRow).mobjHead
            End Get
        End Property
    End Class

    Public Class MRowFooters                                ' (invented) type of RowFooters
        Public Property MaxMFooters As Integer
    End Class

    Public Class MRowCollection                             ' (invented) type of MRows
        Friend mobjSheet As MultiRowSheet
        Default Public ReadOnly Property Item(ByVal intMRow As Integer) As MRow
            Get
                Return mobjSheet.mlstRow(intMRow)
            End Get
        End Property
    End Class

    Public Class MRow                                       ' (invented) one multi-row
        Friend mlstCell As New List(Of MCell)               ' テンプレートと同じ並び
        Friend mobjHead As New MHeaderCell
        Friend mobjSheet As MultiRowSheet
        Private mcolBack As Color = Color.Empty
        Private mblnEnabled As Boolean = True
        Public Property BackColor As Color
            Get
                Return mcolBack
            End Get
            Set(ByVal value As Color)
                mcolBack = value
                mobjSheet.Invalidate()
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return mblnEnabled
            End Get
            Set(ByVal value As Boolean)
                mblnEnabled = value
                mobjSheet.subCellChanged(Nothing)
            End Set
        End Property
    End Class

    Public Class MShortcuts                                 ' (invented) type of Shortcuts
        Friend mdicKey As New Dictionary(Of Keys, MKeyAction())
        ' The F4 call passes an Integer() (KeyEventActions values); under Option Strict Off that
        ' narrows to MKeyAction(), so one overload is enough for the compiler.
        Public Sub Add(ByVal key As Keys, ByVal actions As MKeyAction())
            mdicKey(key) = actions
        End Sub
    End Class

    Public Class MPosition
        Friend mintMRow, mintColumn, mintRow As Integer
        Public Sub New(ByVal intMRow As Integer, ByVal intColumn As Integer, ByVal intRow As Integer)
            mintMRow = intMRow
            mintColumn = intColumn
            mintRow = intRow
        End Sub
    End Class

    Public Class MCellNotifyEventArgs
        Inherits EventArgs
        Public Property Name As CellNotifyEvents
    End Class
    Public Class MEnterEditEventArgs
        Inherits EventArgs
    End Class
    Public Class MLeaveCellEventArgs
        Inherits EventArgs
        Public Property MoveStatus As MoveStatus
        Public Property Cancel As Boolean
    End Class
End Namespace

Namespace Global.GrapeCity.Win.ElTabelle.Editors
    Public MustInherit Class Editor                         ' (invented) common base of the editors
    End Class
    Public Class ComboBoxEditor                             ' 文字入力 + Shift+↑↓ で項目選択
        Inherits Editor
        Private mlstItems As New ArrayList
        Public ReadOnly Property Items As System.Collections.IList
            Get
                Return mlstItems
            End Get
        End Property
    End Class
    Public Class NumberEditor
        Inherits Editor
        Public Property SpinOnKeys As Boolean
        Public Property Format As NumberFormat              ' 編集中の書式
        Public Property DisplayFormat As NumberFormat       ' 表示の書式
    End Class
    Public Class TextEditor
        Inherits Editor
        Public Property LengthAsByte As Boolean
        Public Property MaxLength As Integer
    End Class
    Public Class ButtonEditor                               ' クリック/Space で CellNotify ButtonClick
        Inherits Editor
    End Class
    Public Class CheckBoxEditor                             ' (invented) 0/1、クリック/Space で CellNotify CheckBoxClick
        Inherits Editor
    End Class
    Public Class NumberFormat
        Friend mstrFormat As String
        Public Sub New(ByVal strFormat As String)
            mstrFormat = strFormat
        End Sub
    End Class
End Namespace
