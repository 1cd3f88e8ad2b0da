' Runs the lifecycle and the function-key commands of a screen that has a header key panel and a
' detail grid (mrsMEISAI). Load prepares the shared DB object, the settings and the layout. Shown
' then fills the master lookups and resets the screen through subInitDB, and FormClosed writes
' settings back and shuts the shared object down. Keys pressed on the keyboard, through KeyDown,
' or on the CntFP panel reach CntFP_cntFkey_Down, which switches among new, change and delete
' modes, prints, searches, runs the main action or edits settings. mblnFkeyUse holds which keys
' are active, and each change made to it here is pushed to CntFP by subFkey_Function.
Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexed by the PF constants. Element 0 is never copied to the panel because subFkey_Function
    ''' starts at 1.
    ''' </summary>
    Private mblnFkeyUse(C_MAX_Fkey) As Boolean
    Private mctrlKey(C_MAX_項目) As System.Windows.Forms.Control
    Private mint総合計額 As Integer = 0
    ''' <summary>
    ''' True only when the clsCommDB.dll version check in Load passes and the system type is 1. It
    ''' switches the label layout folder and skips the printer check in subInitDB.
    ''' </summary>
    Private mblnModeASP As Boolean = False
    Private mobjComboBoxEditor_ALLCOLOR As New GrapeCity.Win.ElTabelle.Editors.ComboBoxEditor
    ''' <summary>
    ''' Cleared on every screen reset.
    ''' </summary>
    Private mstrNextFocus As String = ""
    ''' <summary>
    ''' Reset to 0 whenever the screen is reset with blnKeyInit False.
    ''' </summary>
    Private mdecOldTax As Decimal = 0
    ''' <summary>
    ''' True while the F12 action is running, and set back to False after it finishes, whatever the
    ''' result.
    ''' </summary>
    Private mblnAction実行 As Boolean = False

    Public Sub New()

        InitializeComponent()

        ' The popup flat style is applied when the OS full name contains any of these substrings
        ' at a position above 0. A match at index 0 returns 0 and does not count.
        If 0 < My.Computer.Info.OSFullName.IndexOf("Vista") Or 0 < My.Computer.Info.OSFullName.IndexOf("2008") Or 0 < My.Computer.Info.OSFullName.IndexOf("7") Then
            cboKUBUN.FlatStyle = FlatStyle.Popup
        End If

    End Sub

    ''' <summary>
    ''' 不正解釈回避用・・・
    ''' </summary>
    ''' <param name="strArg"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal strArg As String)
        ' The string argument is ignored, so this behaves exactly like the parameterless
        ' constructor.
        Me.New()
    End Sub

    ''' <summary>
    ''' サブ２０の場合の引数付コンストラクタ生成
    ''' </summary>
    ''' <param name="objCommDB"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB)
        Me.New()
        ' Setting the shared gobjCommDB here stops Load from creating its own instance, so the
        ' caller's DB object and connection are reused.
        gobjCommDB = objCommDB
    End Sub
    ''' <summary>
    ''' サブ２０の場合の引数付コンストラクタ生成
    ''' </summary>
    ''' <param name="objCommDB"></param>
    ''' <param name="strArg"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal objCommDB As clsCommDB.mclsCommDB, ByVal strArg As String)
        Me.New()
        gobjCommDB = objCommDB
    End Sub


#Region " 変数宣言・・・等 "

    Private Sub frmMT0322_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        gstrVER = "Ver " & Me.ProductVersion

        If gobjCommDB Is Nothing Then
            ' Only created when no constructor supplied one.
            gobjCommDB = New clsCommDB.mclsCommDB
        End If
        ' The connection state at load is remembered so that FormClosed closes the connection only
        ' if it was closed at this point.
        mIniCnnState = gobjCommDB.mcnnMate.State

        genmMode = 処理Mode.新規

        '起動メイン処理
        If Not fncStartMain() Then
            End
        End If
        'XML 読込
        subXml_画面定義_Read()

        'Panelの初期化・・・
        subInit_HeadPanel()

        'Fkeyの初期化・・・
        subInit_FuncPanel(mblnFkeyUse)

        'MrsのPropaty設定・・・
        subSet_MrsPropaty()


        'TextBox 制御処理・・・
        If gintIni合計検証 <> 0 Then txtGoukei.ReadOnly = False

        ' The True argument resets the key controls but skips re-enabling controls and clearing
        ' the grid, because the master data is not loaded yet. subInitDB repeats the reset with
        ' False.
        sub画面初期化(True)

        mblnModeASP = False
        Dim ASPver As System.Diagnostics.FileVersionInfo
        ASPver = System.Diagnostics.FileVersionInfo.GetVersionInfo(gstrAPL_PATH & "\" & "clsCommDB.dll")
        If Val(ASPver.ProductVersion.Replace(".", "")) >= 2050 Then
            If gobjCommDB.gintSYS_TYPE = 1 Then
                mblnModeASP = True
            End If
        End If

    End Sub

    Private Sub frmMT0322_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Pushes the key states prepared during Load to the panel before the panel is drawn.
        Call subFkey_Function()
        'ｽﾃｰﾀｽﾊﾞｰ・スプラッシュ等の表示
        CntHP.mcntHP_Disp()
        Me.Refresh()
        ' Runs only after the form has been shown and repainted, so the waiting message set inside
        ' subInitDB appears over a drawn form.
        Call subInitDB()

    End Sub

    Private Sub frmMT0322_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        gobjCommDB.Xml初期設定.Xml担当者 = glngIni担当者.ToString
        ' The level is stored as a plain integer string, for example 3 becomes "3".
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        gobjCommDB.psb共通終了()

        ' Closes the connection only if it was closed when the form loaded. A connection that was
        ' already open, such as one passed in by a caller, is left open.
        If mIniCnnState = ConnectionState.Closed Then
            gobjCommDB.mcnnMate.Close()
        End If

    End Sub

    Private Sub subInitDB()
        '  まず DB 関連のデータを取得する

        ''''外形 文字列
        Dim strPath As String = Application.StartupPath & "\" & "Label"


        CntFP.mcntFPstrMsg = " 初期情報を取得中・・・  しばらくお待ち下さい"
        CntFP.cntsubFP_Disp(5)
        ' ''''フォームの再表示
        CntFP.Refresh()

        ''マスターINDEXテーブルデータ取得・・・
        Dim strERR As String
        ' An empty string means success. Any other text is shown as a warning and the form closes
        ' without loading the rest.
        strERR = fncInitDB()
        If strERR <> "" Then
            MessageBox.Show(strERR, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Close()
            Exit Sub
        End If

        If gintJan1Type = 1 Then
            ' With type 1, the supplier code accepts at most three digits, up to 999.
            txtSiire.MaxLength = 3 'Maxbit入力長
            txtSiire.NnsMaxValue = 999
        End If

        subMF_Index_Get_Tenpo(Me.cboTenpo)      '店舗
        subMF_Index_Get_Siire(Me.cboSiire)      '仕入先
        subMF_Index_Get_Tanto(Me.cboTanto)      '担当者

        subMF_Index_Get_Bumon(Nothing)          '部門(その他名)

        subMF_Index_Get_Maker(Nothing)          'ﾒｰｶｰグループ(会社名帳票)

        subMF_Index_Get_その他名(gdtb季節, 3, Nothing)
        ' Colour and size names are loaded from this lookup only when their name-type flags are
        ' False.
        If gblnColorNameType = False Then subMF_Index_Get_その他名(gdtbColor, 8, Nothing)
        If gblnSizeNameType = False Then subMF_Index_Get_その他名(gdtbSIZE, 6, Nothing)
        subMF_Index_Get_その他名(gdtbCM, 98, Nothing)

        'LastUpDate 07/04/23 ASP版対応前のチェックが有ったが機能しない為、削除
        If mblnModeASP Then strPath = "\\tsclient\c\MATE\Label"
        glstLayOut.Clear()
        SetLayoutFiles(strPath, glstLayOut)

        'IniFileで指定されているPrinterの存在を確認
        If mblnModeASP = False Then
            ' The printer check runs only outside ASP mode, and the label shows its result.
            lblPrinter.Text = fncCheckPrinter(mXml画面定義.XmlMyPrinter.Trim)
        End If

        subTANTO_Get(False)

        CntHP.mcntHP_NAME(8) = glngIni担当者.ToString

        ' Keeps calling subTANTO_Get. The loop ends only once CntHP.mcntHP_NAME(8) converts to a
        ' number greater than 0.
        Do While CLng(CntHP.mcntHP_NAME(8)) <= 0
            subTANTO_Get(False)
        Loop

        CntHP.mcntHP_Disp()

        ' The second reset, now with False, enables the key controls and function keys and clears
        ' the grid once the lookups exist.
        sub画面初期化(False)

        pnlKey.Enabled = True


        ' 99999 means no fixed store, and the default store is shown. Any other value locks the store
        ' controls to that store.
        If gintIni処理店舗 <> 99999 Then
            ' Because sub画面初期化 re-enables the store controls only when the setting is 99999, this
            ' lock survives later screen resets.
            txtTenpo.Text = gintIni処理店舗.ToString
            txtTenpo.Enabled = False
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)
            cboTenpo.Enabled = False
            lblTenpoCD.Enabled = False
        Else
            '処理日付を初期化・・・
            txtTenpo.Text = gintIni店舗.ToString
            lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)
        End If

        If gbln数量小数桁 = True Then
            ' The template is read, its quantity column editor is replaced, and the template is
            ' assigned back. With two decimals, 1234.5 displays as "1,234.50".
            Dim tmpMrsT As GrapeCity.Win.ElTabelle.Template = mrsMEISAI.Template
            Dim objEm As New GrapeCity.Win.ElTabelle.Editors.NumberEditor
            objEm.SpinOnKeys = False
            objEm.Format = New GrapeCity.Win.ElTabelle.Editors.NumberFormat("###,###,##0.00")
            objEm.DisplayFormat = New GrapeCity.Win.ElTabelle.Editors.NumberFormat("###,###,##0.00")
            tmpMrsT.Cells(6, 0).Editor = objEm
            mrsMEISAI.Template = tmpMrsT
        End If

        If gbln原価小数桁 = True Then
            Dim tmpMrsT As GrapeCity.Win.ElTabelle.Template = mrsMEISAI.Template
            Dim objEm As New GrapeCity.Win.ElTabelle.Editors.NumberEditor
            objEm.SpinOnKeys = False
            objEm.Format = New GrapeCity.Win.ElTabelle.Editors.NumberFormat("###,###,##0.00")
            objEm.DisplayFormat = New GrapeCity.Win.ElTabelle.Editors.NumberFormat("###,###,##0.00")
            ' Same pattern as the quantity column, applied to column 7 for cost.
            tmpMrsT.Cells(7, 0).Editor = objEm
            mrsMEISAI.Template = tmpMrsT
        End If

        cboKUBUN.Focus()

        ' Cleared last, so checks stay suppressed during the whole initial setup.
        mblnChk_Cancel = False
        Me.Refresh()
    End Sub

    Private Sub subFkey_Function()

        Dim i As Integer
        For i = 1 To C_MAX_Fkey
            ' Copies each key's enabled flag to the panel, and display mode 1 redraws it.
            CntFP.mcntFPintF_FUNC(i) = mblnFkeyUse(i)
        Next i

        CntFP.cntsubFP_Disp(1)

    End Sub
    ''' <summary>
    ''' 画面の上のCheckBoxは初期化していない・・・
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub sub画面初期化(ByVal blnKeyInit As Boolean)

        'Mode・・・
        mblnChk_Cancel = True

        ' mblnChk_Cancel is True from here until the end of the method, so controls changed during
        ' the reset do not run their checks.
        Call subInit_KeyControl(blnKeyInit)

        '計算項目 関連
        With Me
            .txtUnsou.Text = "0"
            .txtUnsou.Enabled = False
            .lblTkosu.Text = "0"
            .txtGoukei.Text = "0"
            .lblTDkei.Text = "0"
            .lblTUkei.Text = "0"
            .txtTAX.Text = "0"
            .txtTAX.Enabled = False
        End With

        sub処理区分画面設定(genmMode)

        ' With True, only the key controls and totals are reset. Control enabling, key states, the
        ' grid and the detail arrays are left as they are.
        If blnKeyInit = False Then
            With Me
                If .pnlKey.Enabled = False Then .pnlKey.Enabled = True
                If gintIni処理店舗 = 99999 Then
                    If .txtTenpo.Enabled = False Then .txtTenpo.Enabled = True
                    If .cboTenpo.Enabled = False Then .cboTenpo.Enabled = True
                End If
                If .cboKUBUN.Enabled = False Then .cboKUBUN.Enabled = True
                If .txtSiire.Enabled = False Then .txtSiire.Enabled = True
                If .cboSiire.Enabled = False Then .cboSiire.Enabled = True
                If .chkItaku.Enabled = False Then .chkItaku.Enabled = True
                If .txtSDate.Enabled = False Then .txtSDate.Enabled = True
                If .txtDDate.Enabled = False Then .txtDDate.Enabled = True
                If .txtDenp.Enabled = False Then .txtDenp.Enabled = True
                .lblTenpoNM.BackColor = Color.FromArgb(192, 255, 255)
                .lblSiireNM.BackColor = Color.FromArgb(192, 255, 255)
                .lblTantoNM.BackColor = Color.FromArgb(192, 255, 255)
            End With

            mblnFkeyUse(PF1) = True
            mblnFkeyUse(PF3) = True
            mblnFkeyUse(PF6) = True
            mblnFkeyUse(PF7) = True
            mblnFkeyUse(PF8) = True
            mblnFkeyUse(PF9) = True

            mblnFkeyUse(PF11) = True
            mblnFkeyUse(PF12) = False
            mblnFkeyUse(PF13) = True
            mblnFkeyUse(PF17) = True
            mblnFkeyUse(PF5) = False  '2013/12/12

            subFkey_Function()

            ' Rows are cleared only when there are any. The template is then re-applied in every
            ' case.
            If mrsMEISAI.MaxMRows > 0 Then
                'MRSの値の初期
                mrsMEISAI.Clear()
                mrsMEISAI.MaxMRows = 0
            End If
            subSet_MrsTemplate()

            '構造体の初期化・・・
            ReDim gudtMeisai(5)

            ' ReDim without Preserve discards the previous values and leaves six empty elements, 0
            ' to 5.
            ReDim gudtIniValue(5)

            mdecOldTax = 0

        End If

        ' When gblnUse is False, the total label's text is turned white. The F12 handler turns it
        ' black again.
        If gblnUse = False Then
            Me.lblTDkei.ForeColor = Color.White        '白文字
            Me.lblTDkei.Refresh()                      '再表示
        End If

        mstrNextFocus = ""

        mblnChk_Cancel = False

    End Sub

    Private Sub frmMT0322_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode

            Case Keys.ShiftKey        'SHIFT

                ' Display mode 2 shows the shifted key captions while Shift is held. KeyUp
                ' restores mode 1.
                CntFP.cntsubFP_Disp(2)

            Case Keys.F1 To Keys.F24        'F1～F24
                ' Keys.F1 is 112, so subtracting 111 maps F1 to 1 and F24 to 24.
                CntFP.cntFkey_Down_Chk(e.KeyCode - 111)

            Case Keys.Up    '↑

                If Me.ActiveControl IsNot mrsMEISAI AndAlso Me.ActiveControl IsNot cboKUBUN Then

                    ' Set only while the focus moves backward, so handlers that run during
                    ' SelectNextControl can tell the move is upward. It is cleared afterwards in
                    ' every case.
                    mblnFlgUpKey = True

                    Me.SelectNextControl(Me.ActiveControl, False, True, True, True)

                End If

                mblnFlgUpKey = False

            Case Keys.Down    '↓

                ' The Down arrow also stops at txtDenp, unlike the Up arrow.
                If Me.ActiveControl IsNot mrsMEISAI AndAlso Me.ActiveControl IsNot cboKUBUN AndAlso Me.ActiveControl IsNot txtDenp Then
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If

            Case Keys.PageUp  'PAGEUP

            Case Keys.PageDown 'PAGEDOWN

        End Select

    End Sub

    Private Sub frmMT0322_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp

        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)
        End If

    End Sub

    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse

        ' A False argument restores the normal exit check and clears the cancel and action flags.
        If e = False Then
            mblnChk_Cancel = False

            NnsTextBox.NnsTextBox.NnsExitCheckSh = True
            mblnAction実行 = False
        Else
            ' For F1, F3 and F13, the exit check and the field checks are suppressed, so leaving
            ' the current field for these commands does not trigger validation.
            If intI = PF1 Or intI = PF3 Or intI = PF13 Then

                NnsTextBox.NnsTextBox.NnsExitCheckSh = False

                mblnChk_Cancel = True
                'Shift押下時・・・
                'かどうかの判断
                If intI = PF12 Then
                    mblnAction実行 = True
                End If
            End If
        End If
    End Sub

    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Select Case e

            Case PF1    '1:F1   =終了

                Me.Close()

            Case PF3    'F3

                ' A full reset with False clears the grid, totals and key states, then the status
                ' message is blanked.
                sub画面初期化(False)
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
                subSetFocus_KeyControl()

            Case PF5   'F5

            Case PF6    'F6  新規　

                ' Unlike F3, only the key controls are reset. The grid and totals are left as they
                ' are before switching to new mode.
                subInit_KeyControl(True)

                genmMode = 処理Mode.新規

                sub処理区分画面設定(genmMode)

                txtDenp.Text = ""

                mblnFkeyUse(PF11) = True

                subFkey_Function()

                subSetFocus_KeyControl()

            Case PF7    'F7 変更　

                Dim frmPassW As FrmPassWard.frmPassW = Nothing
                ' The password dialog appears only when the setting is above 0.
                If 0 < gintIni伝票変更Pass Then
                    frmPassW = New FrmPassWard.frmPassW
                    frmPassW.ShowDialog()
                End If

                ' When the setting is 0, OrElse stops before reading frmPassW, which is still
                ' Nothing.
                If 0 = gintIni伝票変更Pass OrElse frmPassW.DialogResult = Windows.Forms.DialogResult.Yes Then

                    genmMode = 処理Mode.変更

                    sub処理区分画面設定(genmMode)

                    mblnFkeyUse(PF11) = True

                    subFkey_Function()

                    subSetFocus_KeyControl()

                End If

            Case PF8    '8: F8 削除　

                Dim frmPassW As FrmPassWard.frmPassW = Nothing
                If 0 < gintIni伝票削除Pass Then
                    frmPassW = New FrmPassWard.frmPassW
                    frmPassW.ShowDialog()
                End If

                If 0 = gintIni伝票削除Pass OrElse frmPassW.DialogResult = Windows.Forms.DialogResult.Yes Then

                    genmMode = 処理Mode.削除

                    sub処理区分画面設定(genmMode)

                    mblnFkeyUse(PF11) = True

                    subFkey_Function()

                    subSetFocus_KeyControl()

                End If

            Case PF9    '9: F9 印刷    

                '印刷は必要な場合別に行なう・・・・
                Dim strSQL As String
                '新規時の印刷SQL文字列作成処理・・・
                If genmMode = 処理Mode.新規 Then
                    ' In new mode the print query is built from the store code alone. In the other
                    ' modes a slip must already be shown in the grid.
                    strSQL = fncMakePrintSQL(fncCheck_CInt(txtTenpo.Text))
                ElseIf mrsMEISAI.MaxMRows < 1 Then
                    Dim strWork As String
                    strWork = "印刷する伝票データを検索、選択し、 表示してから行います。"
                    MessageBox.Show(strWork, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    'SQL文字列作成処理・・・
                    strSQL = fncMakeNowSQL()
                End If

                'プリンターの存在チェックは起動時に行っているので行わない・・・
                Me.Cursor = Cursors.WaitCursor
                ' The print flag is updated only after fncPrint reports success.
                If fncPrint(CntFP, strSQL) Then
                    Me.Refresh()
                    '印刷済フラグを立てる処理・・・（伝票発行済フラグ）
                    fncUpdatePrintFlg(CntFP)
                End If
                Me.Refresh()
                Me.Cursor = Cursors.Default

                ' Resets the progress bar to 0 and clears the message whether or not printing
                ' succeeded.
                CntFP.mcntFPintPbar(0) = 0
                CntFP.cntsubFP_Disp(6)
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
                subSetFocus_KeyControl()

            Case PF11    '11: F11　伝票検索
                Dim intS_DATE As Integer
                ' In new mode, a successful search loads an order slip for the date returned.
                ' Otherwise the selected slip is fetched through gobjSITZ and displayed.
                If fnc検索_FrmDENP_GET(genmMode, intS_DATE) Then

                    If genmMode = 処理Mode.新規 Then
                        'Key項目をセットし、必用なDataを取得し、表示する・・・

                        If fncGet_1発注伝票(intS_DATE) Then

                            subDisp_1発注伝票()

                        End If

                    Else
                        'Data取得後・・・
                        If Not gobjSITZ.FncSITZ_DATA_Get() Then
                            'クラスDBより・・・
                        Else

                            sub表示_1仕入伝票()

                        End If

                    End If
                End If

            Case PF12    'F12

                ' F12 stays disabled while the action runs. It is enabled again only when fnc実行処理
                ' returns False.
                mblnFkeyUse(PF12) = False

                subFkey_Function()

                mblnAction実行 = True

                CntFP.Focus()
                'FkeyのControl

                Me.lblTDkei.ForeColor = Color.Black          '黒文字
                Me.lblTDkei.Refresh()                        '再表示

                ' On success, new mode also clears the slip number before the full reset, and the
                ' guide message is kept.
                If fnc実行処理(genmMode) Then

                    If genmMode = 処理Mode.新規 Then
                        'ｸﾘｱ
                        txtDenp.Text = ""
                        txtDenp.Refresh()
                    End If

                    sub画面初期化(False)

                    gblnFlgGuidMsg残す = True

                    subSetFocus_KeyControl()

                Else
                    mblnFkeyUse(PF12) = True
                    subFkey_Function()
                End If

                mblnAction実行 = False

            Case PF13    'F13  条件指定

                'Enter時にSetされる・・・
                mblnChk_Cancel = False

                ' Clears the cancel flag first so the master search runs with normal checks.
                Call fnc検索ByMasterGet(-14, Nothing)

                CntFP.cntsubFP_Disp(1)
                subSetFocus_KeyControl()

            Case PF15    'F15 RePrint設定
                Dim Result As DialogResult
                ' The default button is No, so pressing Enter by accident does not change the
                ' print flags.
                Result = MessageBox.Show("伝票印刷対象となっているデータを" & vbCrLf & _
                "　　印刷対象外に変更します。よろしいですか？", "確認", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                MessageBoxDefaultButton.Button2)

                If Result = DialogResult.Yes Then
                    If fncUpdatePrintFlg(CntFP) Then
                        CntFP.mcntFPstrMsg = " 伝票印刷対象データを対象外に変更しました"
                    Else
                        CntFP.mcntFPstrMsg = " 印刷済フラグの更新処理に失敗しました"
                    End If
                    CntFP.cntsubFP_Disp(5)
                    CntFP.Refresh()
                End If
                CntFP.cntsubFP_Disp(1)

            Case PF17    'F17
                Dim frmSet As New frmMT0322_設定
                frmSet.ShowDialog()
                ' Only a Yes result saves the settings, reloads them into the item data,
                ' re-applies the screen items and resets the key controls.
                If frmSet.DialogResult = Windows.Forms.DialogResult.Yes Then

                    subSaveMyXML()

                    subXml_画面定義_Read()

                    subXml_to_項目Data()

                    sub画面項目セット処理()

                    sub画面初期化(True)

                End If
                frmSet = Nothing
                CntFP.cntsubFP_Disp(1)
                subSetFocus_KeyControl()

            Case PF24    'F24
                ' Re-enables F12 without running anything.
                mblnFkeyUse(PF12) = True
                subFkey_Function()

        End Select

    End Sub

    Private Sub subSaveMyXML()

        Dim stwW As System.IO.StreamWriter
        Dim xsn As System.Xml.Serialization.XmlSerializer

        Dim strSaveFile As String = gstrAPL_PATH & C_FILE_MyXML

        ' False overwrites any existing file. The text uses the system default encoding.
        stwW = New System.IO.StreamWriter(strSaveFile, False, System.Text.Encoding.Default)

        xsn = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

        ' Each key-control item is flattened into one line by fncMake1Line before the whole
        ' definition is serialized.
        mXml画面定義.Xml区分 = fncMake1Line(gudt項目(KeyCtrl.区分))
        mXml画面定義.Xml委託仕入 = fncMake1Line(gudt項目(KeyCtrl.委託仕入))
        mXml画面定義.Xml伝票印刷 = fncMake1Line(gudt項目(KeyCtrl.伝票印刷))
        mXml画面定義.Xml店舗 = fncMake1Line(gudt項目(KeyCtrl.店舗))
        mXml画面定義.Xml仕入先 = fncMake1Line(gudt項目(KeyCtrl.仕入先))
        mXml画面定義.Xml備考 = fncMake1Line(gudt項目(KeyCtrl.備考))
        mXml画面定義.Xml担当者 = fncMake1Line(gudt項目(KeyCtrl.担当者))
        mXml画面定義.Xml処理日付 = fncMake1Line(gudt項目(KeyCtrl.処理日付))
        mXml画面定義.Xml伝票日付 = fncMake1Line(gudt項目(KeyCtrl.伝票日付))
        mXml画面定義.Xml伝票番号 = fncMake1Line(gudt項目(KeyCtrl.伝票番号))
        mXml画面定義.Xml発注伝番 = fncMake1Line(gudt項目(KeyCtrl.発注伝番))

        xsn.Serialize(stwW, mXml画面定義)

        ' The writer is closed only after Serialize returns.
        stwW.Close()
    End Sub

#End Region

End Class
