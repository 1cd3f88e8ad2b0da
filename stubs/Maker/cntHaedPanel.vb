' Stand-in for the maker's header panel control cntHaedPanel.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing

Namespace Global.cntHaedPanel
    ''' <summary>画面ヘッダー（0:タイトル 1:会社 2:バージョン 3～9:店舗・端末・担当者）</summary>
    Public Class cntHeadPanel
        Inherits UserControl

        Public mcntHP_NAME() As String
        Private mlblName(9) As Label

        Public Sub New()
            Dim intI As Integer
            Me.Size = New Size(1012, 96)
            For intI = 0 To 9
                mlblName(intI) = New Label
                mlblName(intI).AutoSize = False
                mlblName(intI).TextAlign = ContentAlignment.MiddleLeft
                Me.Controls.Add(mlblName(intI))
            Next
            mlblName(0).SetBounds(256, 10, 500, 40)
            mlblName(0).TextAlign = ContentAlignment.MiddleCenter
            mlblName(0).Font = New Font(Me.Font.FontFamily, 18.0!, FontStyle.Bold)
            mlblName(1).SetBounds(8, 10, 240, 20)
            mlblName(2).SetBounds(764, 10, 240, 20)
            mlblName(2).TextAlign = ContentAlignment.MiddleRight
            '見出し・値の組（店舗 3-4、端末 5-6、担当者 7-8-9）　左下は画面側のプリンター表示
            Dim intX() As Integer = {0, 0, 0, 272, 336, 400, 464, 520, 576, 644}
            Dim intW() As Integer = {0, 0, 0, 64, 56, 64, 48, 56, 64, 220}
            For intI = 3 To 9
                mlblName(intI).SetBounds(intX(intI), 56, intW(intI), 22)
                If intI = 4 OrElse intI = 6 OrElse intI >= 8 Then mlblName(intI).BorderStyle = BorderStyle.Fixed3D
            Next
            mcntHP_Init()
        End Sub

        ''' <summary>表示文字 0～9 を初期化</summary>
        Public Sub mcntHP_Init()
            ReDim mcntHP_NAME(9)
            For intI As Integer = 0 To 9
                mcntHP_NAME(intI) = ""
            Next
        End Sub

        ''' <summary>mcntHP_NAME を表示</summary>
        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 9
                mlblName(intI).Text = mcntHP_NAME(intI)
            Next
            Me.Refresh()
        End Sub
    End Class
End Namespace
