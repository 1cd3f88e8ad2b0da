' Option Strict On blocks implicit narrowing conversions and late binding, and Option Explicit On
' requires every variable to be declared, for all code in this file. This part of frmMT0322 holds
' the designer-managed side of the form: its Dispose override, the control fields the designer
' creates and private fields for form-level state. Controls are declared Friend WithEvents, so
' handlers with Handles clauses in the class's other parts bind to them, and rebind automatically
' if a field is reassigned. Every state field starts at its type default (False, 0 or Nothing)
' when the form is constructed.
Option Strict On
Option Explicit On

Imports System.Math
Imports System.Data.OleDb
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only when disposing is True, meaning an explicit Dispose
        ' call rather than finalization; components stays Nothing when the designer added no
        ' non-visual components, which is why it is checked first.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in both cases, so the form's window handle and child controls are
        ' still released even when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' CntFP and CntHP come from custom control libraries rather than Windows Forms, and WithEvents
    ''' lets their events be handled like those of the standard controls.
    ''' </summary>
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents lbl処理区分 As System.Windows.Forms.Label
    Friend WithEvents pnlKey As System.Windows.Forms.Panel
    Friend WithEvents lblTenpoCD As System.Windows.Forms.Label
    Friend WithEvents lblTenpoNM As System.Windows.Forms.Label
    Friend WithEvents lblTantoCD As System.Windows.Forms.Label
    Friend WithEvents lblSiireCD As System.Windows.Forms.Label
    Friend WithEvents lblTantoNM As System.Windows.Forms.Label
    Friend WithEvents lblSiireNM As System.Windows.Forms.Label
    Friend WithEvents lblDDate As System.Windows.Forms.Label
    Friend WithEvents lblSDate As System.Windows.Forms.Label
    Friend WithEvents lblBiko As System.Windows.Forms.Label
    Friend WithEvents txtBiko As NnsTextBox.NnsTextBox
    Friend WithEvents lblDenp As System.Windows.Forms.Label
    Friend WithEvents txtSDate As NnsTextBox.NnsTextBox
    Friend WithEvents txtDenp As NnsTextBox.NnsTextBox
    Friend WithEvents txtDDate As NnsTextBox.NnsTextBox
    Friend WithEvents lblSOUGAKU As System.Windows.Forms.Label
    Friend WithEvents lbl区分 As System.Windows.Forms.Label
    Friend WithEvents txtTenpo As NnsTextBox.NnsTextBox
    Friend WithEvents txtTanto As NnsTextBox.NnsTextBox
    Friend WithEvents chkItaku As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrint As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The grid is a GrapeCity ElTabelle MultiRowSheet, so its cell access and events follow that
    ''' library's model rather than DataGridView.
    ''' </summary>
    Friend WithEvents mrsMEISAI As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents lblKOSU As System.Windows.Forms.Label
    Friend WithEvents lblDKEI As System.Windows.Forms.Label
    Friend WithEvents lblUKEI As System.Windows.Forms.Label
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents lblTAX As System.Windows.Forms.Label
    Friend WithEvents txtTAX As NnsTextBox.NnsTextBox
    Friend WithEvents cboKUBUN As System.Windows.Forms.ComboBox
    Friend WithEvents pnlTAIL As System.Windows.Forms.Panel
    Friend WithEvents lblTkosu As System.Windows.Forms.Label
    Friend WithEvents lblTUkei As System.Windows.Forms.Label
    Friend WithEvents lblTDkei As System.Windows.Forms.Label
    Friend WithEvents cboTenpo As System.Windows.Forms.ComboBox
    Friend WithEvents cboTanto As System.Windows.Forms.ComboBox
    Friend WithEvents cboSiire As System.Windows.Forms.ComboBox
    Friend WithEvents txtGoukei As NnsTextBox.NnsTextBox
    Friend WithEvents lblPrinter As System.Windows.Forms.Label
    Friend WithEvents lblPrnTitle As System.Windows.Forms.Label
    Friend WithEvents txtH_Denp As NnsTextBox.NnsTextBox
    Friend WithEvents lblH_Denp As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblPanel As System.Windows.Forms.Label
    Friend WithEvents txtSiire As NnsTextBox.NnsTextBox
    Friend WithEvents txtDummy As System.Windows.Forms.TextBox
    Friend WithEvents lblUNSOU As System.Windows.Forms.Label
    Friend WithEvents txtUnsou As NnsTextBox.NnsTextBox

#Region "モジュール定数配列"

    Private mblnChk_Cancel As Boolean    'Cancel butonに対する値　初期値ではfalse
    Private mblnERR_On As Boolean        '検証中エラー発生した場合のフラグ
    Private mblnFlgUpKey As Boolean      '上のキーをおしたかどうかのフラグ

#End Region
#Region "変数宣言"

#Region "ReadOnly変数"
    'myXMLファイル名
    Private Const C_FILE_MyXML As String = "\INI\MT0322_仕入入力.xml"

#End Region

    ''' <summary>
    ''' The field is only declared, not created, so it is Nothing until another part of the class
    ''' assigns it.
    ''' </summary>
    Private mXml画面定義 As XmlData

    '総合計額

    '前処理可能かを判別
    Dim mIniCnnState As ConnectionState

    'Web-DB切替

    ''検索キーの格納場所
    Private mudtReadKey As clsSITZ.ClsSITZ.Data_Key

    ''原価掛率欄にてENTER押された時の０件処理状況
    '0件時:True  取得時：False
    Private mblnFlgMrsNG As Boolean

    '消費税率を保持

    'アクション実行中かを判別する

    'マウスX幅
    Private mintMouseX As Integer

    'マウスX幅
    Private mintPosX1_mrsMAKER As Integer
    Private mintPosX2_mrsMAKER As Integer

    ''' <summary>
    ''' Like the MAKER pair above, each of the following mrs names has an X1 and an X2 Integer,
    ''' seven pairs in all; none is initialized here, so each reads 0 until assigned elsewhere in
    ''' the class.
    ''' </summary>
    Private mintPosX1_mrsHINBAN As Integer
    Private mintPosX2_mrsHINBAN As Integer

    Private mintPosX1_mrsBUMON As Integer
    Private mintPosX2_mrsBUMON As Integer

    Private mintPosX1_mrsCOLOR As Integer
    Private mintPosX2_mrsCOLOR As Integer

    Private mintPosX1_mrsSIZE As Integer
    Private mintPosX2_mrsSIZE As Integer

    Private mintPosX1_mrsKISETU As Integer
    Private mintPosX2_mrsKISETU As Integer

    Private mintPosX1_mrsTAG As Integer
    Private mintPosX2_mrsTAG As Integer

#End Region

End Class
