' Drives the header of a purchase slip entry form: store, supplier, staff, processing and slip
' dates, slip and order numbers. A screen-definition XML is read into the gudt項目 table, indexed by
' KeyCtrl, and that table then sets each header control's visibility, caption, tab order, tab
' stop, initial value, initial focus and guide memo. Key, validation and click handlers fill name
' labels from lookup tables, open master searches and enforce the lock date. Enter on the slip
' number runs the required-field checks, locks the key fields and moves into the detail grid
' mrsMEISAI or loads an existing slip. mblnChk_Cancel is set while code changes controls, which
' stops the validation warnings and name checks from firing.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO

Imports GrapeCity.Win.MultiRow
Imports GrapeCity.Win.BaseGrid
Imports GrapeCity.Win.ElTabelle



Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

    ''' <summary>   ''' 画面項目定義の読込（subXml_画面定義_Read関数）</summary>
    ''' <creation>2014/07/14</creation>
    Private Sub subXml_画面定義_Read()
        'Xmlファイル から データセットへ読取り
        Dim strFile_画面定義 As String = gstrAPL_PATH & C_FILE_MyXML
        ' The serializer targets XmlData, and the reader decodes the file with the system's
        ' default ANSI code page, so the file must be saved in that encoding.
        Dim xs_画面定義 As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
        Dim sr As New System.IO.StreamReader(strFile_画面定義, System.Text.Encoding.Default)

        ' Order matters: gudt項目 must be filled by subXml_to_項目Data before sub画面項目セット処理 reads it to
        ' show and arrange the controls.
        Try
            'デシリアライズする（データセットへ読込）
            mXml画面定義 = xs_画面定義.Deserialize(sr)
            ' The reader is closed both here and in the Catch, so the file is released whether
            ' loading succeeds or fails.
            sr.Close()

            '画面項目定義に反映（index/tabstop/etc）
            subXml_to_項目Data()

            '==========================================    表示制御（画面項目定義を基点とする）
            '    画面項目定義を元に初期状態設定
            Call sub画面項目セット処理()

        Catch ex As Exception

            ' Reached on any failure while deserializing, while splitting an item definition (a
            ' bad number or too few fields) or while applying it to controls.
            sr.Close()

            Dim W_MSG As String
            W_MSG = "運用設定情報の取得エラー" & vbCrLf _
             & "プログラムを終了します"
            ' After the message, End stops the whole application at once, so no caller code after
            ' this method runs.
            MessageBox.Show(W_MSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End

        End Try

    End Sub
    ''' <summary>   ''' Xmlデータの項目管理表（gudt項目)へ格納（subXml_to_項目Data関数）</summary>
    ''' <creation>2014/07/14</creation>
    Private Sub subXml_to_項目Data()

        ' Entries 0 and 1 take only a name (the screen title and the printer). Every other entry
        ' is parsed from a full comma-separated record.
        With Me
            gudt項目(0).strName = mXml画面定義.XmlTitle

            gudt項目(1).strName = mXml画面定義.XmlMyPrinter

            ' Each XML field holds one record with nine fields in fixed order: name, level, init,
            ' tab index, tab stop, focus, new-value, memo1 and memo2.
            Dim sTAB() As String             'Xml読込用のtabInOut文字列をsplit

            Dim strSpl As String = ","      '区切り文字
            ' Example: a record "X,2,1,5,1,0,100,guide,note" splits into nine parts, and part 3
            ' ("5") becomes the control's TabIndex.
            sTAB = Split(mXml画面定義.Xml区分, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.区分)
            sTAB = Split(mXml画面定義.Xml委託仕入, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.委託仕入)
            sTAB = Split(mXml画面定義.Xml伝票印刷, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.伝票印刷)
            sTAB = Split(mXml画面定義.Xml店舗, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.店舗)
            sTAB = Split(mXml画面定義.Xml仕入先, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.仕入先)
            sTAB = Split(mXml画面定義.Xml備考, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.備考)
            sTAB = Split(mXml画面定義.Xml担当者, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.担当者)
            sTAB = Split(mXml画面定義.Xml処理日付, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.処理日付)
            sTAB = Split(mXml画面定義.Xml伝票日付, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.伝票日付)
            sTAB = Split(mXml画面定義.Xml伝票番号, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.伝票番号)
            sTAB = Split(mXml画面定義.Xml発注伝番, strSpl)
            Call sub各項目定義変換処理(sTAB, KeyCtrl.発注伝番)

        End With

    End Sub
    ''' <summary>   ''' Xmlデータ（sTAB())を項目管理表(gudt項目)へ格納（sub各項目定義変換処理関数）</summary>
    ''' <creation>2014/07/14</creation>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Parts 1 to 5 go into numeric fields through implicit conversion, because Option Strict
        ' is Off. A non-numeric part, or a record with fewer than nine parts, throws and ends in
        ' the Catch of subXml_画面定義_Read.
        gudt項目(intI).strName = strData(0)
        gudt項目(intI).intLevel = strData(1)
        gudt項目(intI).intInit = strData(2)
        gudt項目(intI).intIndex = strData(3)
        gudt項目(intI).intTabStop = strData(4)
        gudt項目(intI).intFocus = strData(5)
        ' The new-value is trimmed on both sides, memo1 likewise, and memo2 only at the end, so
        ' memo2 keeps any leading spaces.
        gudt項目(intI).strNewSet = strData(6).Trim
        gudt項目(intI).strMemo1 = strData(7).Trim.TrimEnd
        gudt項目(intI).strMemo2 = strData(8).TrimEnd

    End Sub

    ''' <summary>   ''' 画面項目セットの設定（sub画面項目セット処理）</summary>
    ''' <creation>2014/06/28</creation>
    ''' <remarks>   画面項目定義の設定事項を反映させる</remarks>
    Private Sub sub画面項目セット処理()

        '=========================================================  対象　Lvel=2
        With Me

            ' Each call pairs a KeyCtrl index with its caption label, its input control and,
            ' optionally, a name label. The two check boxes have no caption label, so Nothing is
            ' passed for it.
            Call subSet画面項目属性(KeyCtrl.区分, .lbl区分, .cboKUBUN)
            Call subSet画面項目属性(KeyCtrl.委託仕入, Nothing, .chkItaku)
            Call subSet画面項目属性(KeyCtrl.伝票印刷, Nothing, .chkPrint)
            Call subSet画面項目属性(KeyCtrl.店舗, .lblTenpoCD, .txtTenpo, .lblTenpoNM)
            Call subSet画面項目属性(KeyCtrl.仕入先, .lblSiireCD, .txtSiire, .lblSiireNM)
            Call subSet画面項目属性(KeyCtrl.備考, .lblBiko, .txtBiko)
            Call subSet画面項目属性(KeyCtrl.担当者, .lblTantoCD, .txtTanto, .lblTantoNM)
            Call subSet画面項目属性(KeyCtrl.処理日付, .lblSDate, .txtSDate)
            Call subSet画面項目属性(KeyCtrl.伝票日付, .lblDDate, .txtDDate)
            Call subSet画面項目属性(KeyCtrl.伝票番号, .lblDenp, .txtDenp)
            Call subSet画面項目属性(KeyCtrl.発注伝番, .lblH_Denp, .txtH_Denp)
        End With

    End Sub
    ''' <summary>   ''' フォーム項目セットの設定（subSet画面項目属性関数）</summary>
    ''' <creation>2014/06/28</creation>
    ''' <remarks>   画面項目定義の設定事項を反映させる</remarks>
    Private Sub subSet画面項目属性(ByVal intI As Integer, ByVal lbl項目名 As Label _
                                                , ByVal ctl項目 As Control _
                                                , Optional ByVal lblコメント As Label = Nothing)

        ' Everything starts hidden, so an item whose level is zero or negative stays fully hidden
        ' along with its labels.
        If lbl項目名 IsNot Nothing Then lbl項目名.Visible = False
        ctl項目.Visible = False              'Visible = False　(初期値）
        If lblコメント IsNot Nothing Then lblコメント.Visible = False

        '=============================================　Lvel>0のデータセットをプロパティセット

        If gudt項目(intI).intLevel > 0 Then

            ' Only items with a level above zero reach this point. Their controls are shown, and
            ' their caption, TabIndex and TabStop come from gudt項目. A tab-stop value of 0 makes
            ' Tab skip the control, and any other value keeps it in the tab order.
            If lbl項目名 IsNot Nothing Then lbl項目名.Visible = True
            ctl項目.Visible = True
            '        ラベルテキスト
            If lbl項目名 IsNot Nothing Then
                ' The caption comes from the definition's name and replaces whatever text the
                ' label had before.
                lbl項目名.Text = Trim(gudt項目(intI).strName)
            End If
            '        タブオーダー指定        カーソル移動順
            ctl項目.TabIndex = gudt項目(intI).intIndex
            '        カーソル移動停止        TabStop
            ctl項目.TabStop = (gudt項目(intI).intTabStop <> 0)

            If lblコメント IsNot Nothing Then
                lblコメント.Visible = True
            End If
            ' lblSOUGAKU is shown only together with the supplier item, because it displays that
            ' supplier's tax-included mark set in fncGetSiireInfo.
            If intI = KeyCtrl.仕入先 Then
                lblSOUGAKU.Visible = True
            End If

        End If

    End Sub

#Region "区分・売上・返品"

    ''' <summary>   ''' 区分 選択したら、（cboKUBUN_SelectedIndexChanged関数）</summary>
    ''' <creation>2014/07/14</creation>
    ''' <remarks>   [売上]or[返品] の色付け 委託仕入で全部返品は伝票番号は無し</remarks>
    Private Sub cboKUBUN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboKUBUN.SelectedIndexChanged

        ' Indexes 1 and 3 give white text on red and disable the order number. Index 0 enables it
        ' again. Index 2 changes only the colours and leaves txtH_Denp's Enabled state as it was.
        If (Me.cboKUBUN.SelectedIndex = 1) OrElse (Me.cboKUBUN.SelectedIndex = 3) Then
            Me.cboKUBUN.ForeColor = System.Drawing.Color.White
            Me.cboKUBUN.BackColor = System.Drawing.Color.Red
            Me.txtH_Denp.Enabled = False
        Else
            Me.cboKUBUN.ForeColor = System.Drawing.Color.Black
            Me.cboKUBUN.BackColor = System.Drawing.Color.White

            If (Me.cboKUBUN.SelectedIndex = 0) Then
                Me.txtH_Denp.Enabled = True
            End If

        End If

    End Sub

#End Region      '区分・売上・返品

    ''' <summary>   ''' Enter Key 入力時、次の対象項目へ Focus 移動（subNextCtrl_KeyDown関数）</summary>
    ''' <creation>2014/07/14</creation>
    Private Sub subNextCtrl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
                                                                        cboKUBUN.KeyDown _
                                                                        , chkItaku.KeyDown _
                                                                        , chkPrint.KeyDown
        ' Enter on the combo box or either check box behaves like Tab: it moves forward among
        ' tab-stop controls, including nested ones, and wraps at the end.
        If e.KeyCode = Keys.Enter Then
            SelectNextControl(Me.ActiveControl, True, True, True, True)
        End If

    End Sub
    ''' <summary>   ''' 発注伝票番号 キー入力（txtH_Denp_KeyDown関数）</summary>
    ''' <creation>2014/07/14</creation>
    Private Sub txtH_Denp_KeyDown _
                    (ByVal sender As System.Object _
                                    , ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtH_Denp.KeyDown

        Dim strMsg As String = ""
        ' intPrm stays 0 and is passed unchanged to the order-slip lookup.
        Dim intPrm As Integer = 0                '呼び出しパラメータセット

        ' Only Enter is handled here. Other keys pass through to the text box.
        If e.KeyCode <> Keys.Enter Then Exit Sub

        ' An empty or "0" order number means no order is linked, so focus goes back to the store
        ' field, or to the supplier when the store is disabled.
        If Me.txtH_Denp.Text = "" OrElse Me.txtH_Denp.Text = "0" Then
            '        前項目へ
            If Me.txtTenpo.Enabled = True Then
                Me.txtTenpo.Focus()
            Else
                Me.txtSiire.Focus()
            End If
        Else
            ' The order slip is displayed only when the lookup reports that it was found.
            If fncGet_1発注伝票(intPrm) = True Then
                Call subDisp_1発注伝票()
            End If

        End If

    End Sub
    ''' <summary>   ''' 伝票番号 キー入力（txtDenp_KeyDown関数）</summary>
    ''' <creation>2014/08/16</creation>
    Private Sub txtDenp_KeyDown _
                    (ByVal sender As System.Object _
                                    , ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDenp.KeyDown

        Dim strMsg As String = ""

        If e.KeyCode <> Keys.Enter Then Exit Sub
        ' An empty slip number gets the next value from gobjCommDB's sequence, and Refresh shows
        ' it before the checks below run.
        If Me.txtDenp.Text = "" Then        '　SEQ値を発番用項　をセット

            gobjCommDB.pfcGetSirtzSEQ_999()
            Me.txtDenp.Text = gobjCommDB.mintSirtzSEQ_999.ToString
            Me.txtDenp.Refresh()
        End If

        '========================================================================    チェック処理
        If fncCheck_HeddaKeyValue() = False Then        '　　未選択は処理中止
            ' fncCheck_HeddaKeyValue has already shown its message and moved focus when it returns
            ' False. A zero slip number returns False with no message.
            Exit Sub
        End If

        '===================================================================================　既に登録データ存在チェック、

        If genmMode = 処理Mode.新規 Then
            ' In new mode, a count above zero from fncGetDenpCount(True) means a slip with these
            ' keys already exists, so entry stops.
            If 0 < fncGetDenpCount(True) Then
                strMsg = "既にこの伝票はあります。 処理を中止します。"
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        '========================================================================    残り項目をセット
        Me.txtUnsou.Enabled = True
        '        消費税コントロールの操作
        If 0 < gintTAXKUBN And Me.lblSOUGAKU.Text = "" Then
            ' Tax entry is enabled only when the supplier's tax type is above zero and no
            ' tax-included mark is shown. This is the same rule fncGetSiireInfo applies.
            Me.txtTAX.Enabled = True
        Else
            Me.txtTAX.Enabled = False
        End If


        Select Case genmMode
            Case 処理Mode.新規

                ' The function-key assignments are set for the current mode before the grid takes
                ' focus.
                Call sub処理区分Fkey設定(genmMode)

                With Me

                    ' In new mode the key fields are locked once the header is accepted, so the
                    ' slip's identity cannot change while details are entered.
                    .cboKUBUN.Enabled = False
                    .txtTenpo.Enabled = False
                    .cboTenpo.Enabled = False
                    .txtSiire.Enabled = False
                    .cboSiire.Enabled = False
                    .chkItaku.Enabled = False

                End With

                ' An empty grid gets one row marked "*", so the grid has a cell to receive focus.
                If mrsMEISAI.MaxMRows = 0 Then
                    mrsMEISAI.MaxMRows = 1
                    mrsMEISAI.RowHeaders(0, 0, 0).Caption = "*"
                End If
                mrsMEISAI.Focus()
                ' The grid's current cell is moved right and then back left.
                mrsMEISAI.KeyAction(MKeyAction.MoveRight)
                mrsMEISAI.KeyAction(MKeyAction.MoveLeft)

            Case 処理Mode.変更, 処理Mode.削除          '        関連するデータへセット

                ' In change and delete modes, an empty grid means the slip is not loaded yet, so
                ' it is fetched by the header keys and shown. If rows already exist, focus simply
                ' moves to the grid.
                If mrsMEISAI.MaxMRows = 0 Then        '　明細行が任意の明細行にデータが存在しない場合　

                    '        関連する仕入データの　蓄積
                    If fncGet_1仕入伝票(False) = True Then        '　キーに合致するデータが存在
                        Call sub表示_1仕入伝票()        '　画面表示

                    End If
                Else

                    '        先頭明細行_への移動
                    Me.mrsMEISAI.Focus()
                End If

        End Select

    End Sub

    ''' <summary>   ''' lblTenpoNM 表示（txtTenpo_Validated関数）</summary>
    ''' <creation>2014/06/28</creation>
    ''' <remarks>   lblTenpoNM　の表示換え validated イベント</remarks>
    Private Sub txtTenpo_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                                                    Handles txtTenpo.Validated

        ' The code typed in the field is converted by fncCheck_CInt and looked up in gdtbTENPO,
        ' and the name label shows the result.
        Me.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(Me.txtTenpo.Text))
        lblTenpoNM.Refresh()
    End Sub
    ''' <summary>   ''' lblSiireNM 表示（txtSiire_Validated関数）</summary>
    ''' <creation>2014/06/28</creation>
    ''' <remarks>   lblSiireNM　の表示換え validated イベント</remarks>
    Private Sub txtSiire_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                                                    Handles txtSiire.Validated
        '        仕入先　コードから名称検索

        If fncGetSiireInfo(fncCheck_CInt(Me.txtSiire.Text)) = False Then
            ' On a miss the name shows "未登録" and the tax-included mark is cleared. On a hit,
            ' fncGetSiireInfo has already filled both labels.
            Me.lblSiireNM.Text = "未登録"
            Me.lblSOUGAKU.Text = ""
        End If

    End Sub
    ''' <summary>   ''' lblTantoNM 表示（txtTanto_Validated関数）</summary>
    ''' <creation>2014/06/28</creation>
    ''' <remarks>   lblTantoNM　の表示換え validated イベント</remarks>
    Private Sub txtTanto_Validated(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                                                    Handles txtTanto.Validated
        Me.lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(Me.txtTanto.Text))
        lblTantoNM.Refresh()
    End Sub

    ''' <summary>   ''' 処理日・伝票日付 ロックデータの日付後値有りチェック（txtSDate_Validated関数）</summary>
    ''' <creation>2014/06/11</creation>
    Private Sub txtSDate_Validated _
        (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSDate.Validated

        Dim strMsg As String
        ' The check runs only when locking is enabled for the processing date and a lock date is
        ' set. The lock date is an eight-digit number shown with slashes after the fourth and
        ' sixth digits.
        If gblnEnableLockDate_SDate = True Then
            If (gintLockDate > 0) Then
                If fncCheck_CInt(Me.txtSDate.Text) <= gintLockDate Then
                    ' While mblnChk_Cancel is set, a date on or before the lock date is accepted
                    ' silently. Otherwise a warning appears and focus returns to the field.
                    If mblnChk_Cancel = False Then
                        strMsg = "仕入ロック日 " & Format(gintLockDate, "0000/00/00") & " 以前は入力出来ません"
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.txtSDate.Focus()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>   ''' 処理日・伝票日付 ロックデータの日付後値有りチェック（txtDDate_Validated関数）</summary>
    ''' <creation>2014/06/11</creation>
    Private Sub txtDDate_Validated _
        (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDDate.Validated

        Dim strMsg As String
        ' Same rule as the processing date, but switched on by its own flag for the slip date.
        If gblnEnableLockDate_DDate = True Then             'gblnEnableLockDate_DDate 伝票日付に対してロックチェックするか
            If (gintLockDate > 0) Then
                If fncCheck_CInt(Me.txtDDate.Text) <= gintLockDate Then
                    ' As with the processing date, the warning and the refocus are suppressed
                    ' while code is setting values.
                    If mblnChk_Cancel = False Then
                        strMsg = "仕入ロック日 " & Format(gintLockDate, "0000/00/00") & " 以前は入力出来ません"
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.txtDDate.Focus()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>   ''' フォームのユーザーコントロールの操作</summary>
    ''' <creation>2014/06/13</creation>

#Region "ユーザーコントロール"
    ''' <summary>
    ''' Sends a one-element request holding the company and supplier code through gobjSiire. On a
    ''' hit, the name, the tax-included mark, the tax type, the tax computation and the order type
    ''' and method are copied into the label and the globals. On a miss the globals and lblSOUGAKU
    ''' keep their earlier values, so callers clear the labels themselves.
    ''' </summary>
    Private Function fncGetSiireInfo(ByVal intSiire As Integer) As Boolean
        Dim blnFind As Boolean = False
        Dim strLocMsg As String = ""
        Dim strMsg As String = ""

        gobjSiire.mudtSIIRE = New clsSIIRE.mclsSIIRE.Data(0) {}
        gobjSiire.mudtSIIRE(0).mintKAISYA = gintIni会社
        gobjSiire.mudtSIIRE(0).mintCD = intSiire
        blnFind = gobjSiire.fnc仕入先_get()
        If blnFind Then
            Me.lblSiireNM.Text = gobjSiire.mudtSIIRE(0).mstrNM.TrimEnd
            Me.lblSOUGAKU.Text = ""
            ' A value of 1 for mintSOUGAKU shows "内税". Any other value leaves the mark blank.
            If gobjSiire.mudtSIIRE(0).mintSOUGAKU = 1 Then
                Me.lblSOUGAKU.Text = "内税"
            End If
            gintTAXKUBN = gobjSiire.mudtSIIRE(0).mintTAXKUBN
            gintTAXCOMP = gobjSiire.mudtSIIRE(0).mintTAXCOMP
            gint発注区分 = gobjSiire.mudtSIIRE(0).mintHAKUBN
            gint発注方法 = gobjSiire.mudtSIIRE(0).mintHAHOU
        End If
        ' The tax field is editable only for a supplier with a tax type above zero and no
        ' tax-included mark. For example, tax type 1 with the mark shown disables it.
        If 0 < gintTAXKUBN And Me.lblSOUGAKU.Text = "" Then
            Me.txtTAX.Enabled = True
        Else
            Me.txtTAX.Enabled = False
        End If
        lblSiireNM.Refresh()
        lblSOUGAKU.Refresh()
        Return blnFind
    End Function

    '        Nnsコントロール参照後　NMテキスト・ラベル表示　⇒　完備の場合は、次入力項目へ（False)
    Private Function fncGetNM( _
                ByVal bln未登録_許可 As Boolean, _
                ByVal sender As System.Object, _
                ByRef strNM As String, _
                ByVal dtb As DataTable) As Integer

        ' Returns 1 when the code is registered and strNM is set, -1 when it is unregistered
        ' (strNM is left unchanged), and 0 when cancelled, empty or flagged as an error.
        ' mblnERR_On records whether the field still needs correction.
        Dim valueCode As Object
        Dim NnsTxt As NnsTextBox.NnsTextBox = CType(sender, NnsTextBox.NnsTextBox)
        Dim strLocMsg As String = ""
        fncGetNM = 0
        mblnERR_On = True
        ' A cancel, or an error value already flagged by the control, skips every check and
        ' returns 0, with mblnERR_On left True.
        If mblnChk_Cancel Or NnsTxt.NnsErrValue Then         '　ESCカンセルからは　素通りで入力確定

        ElseIf NnsTxt.Text = "" Then        '　未入力
            ' Empty input keeps focus in the field and returns 0.
            NnsTxt.Focus()
            mblnERR_On = True
        Else
            valueCode = NnsTxt.Text
            strLocMsg = fncGetNM_MyTable(dtb, valueCode)
            ' "未登録" is the marker fncGetNM_MyTable returns for an unknown code, so any other text
            ' is taken as the registered name.
            If strLocMsg <> "未登録" Then
                NnsTxt.Text = valueCode.ToString
                mblnERR_On = False
                strNM = strLocMsg
                fncGetNM = 1        '　登録有り
            Else        '　未登録または、デ－ターセット無し
                fncGetNM = -1        '　未登録
                ' When unregistered codes are allowed, -1 is still returned but no error is
                ' raised. Otherwise the text is selected for retyping.
                If bln未登録_許可 Then
                    mblnERR_On = False
                Else
                    NnsTxt.SelectAll()
                    NnsTxt.Focus()
                    mblnERR_On = True
                End If
            End If        '　name check if end
        End If        '　テキストが空白以外の場合End
        ' The cancel flag is cleared on every path, so it covers only one call.
        mblnChk_Cancel = False
    End Function

    '============================================================================================コントロール初期設定
    '
    Private Sub subInit_KeyControl(ByVal bln初期化 As Boolean)
        ' Walks the items from 区分 to C_MAX_項目 and sets each one whose init value is above zero, or
        ' every item when bln初期化 is True. mblnChk_Cancel is held True throughout so Validated
        ' handlers stay silent.
        Dim intI As Integer

        For intI = KeyCtrl.区分 To C_MAX_項目
            'コントロールの初期値
            If gudt項目(intI).intInit > 0 Or bln初期化 = True Then
                'コントロールの値　セット
                mblnChk_Cancel = True
                Select Case intI

                    Case Is = KeyCtrl.区分              '区分　ComboBox1

                        ' The definition's new-value is used as the combo box index, so "0"
                        ' selects the first entry.
                        cboKUBUN.SelectedIndex = CInt(gudt項目(intI).strNewSet)

                    Case Is = KeyCtrl.委託仕入              '委託　CheckBox1

                        Me.chkItaku.Checked = CBool(gudt項目(intI).strNewSet)

                    Case Is = KeyCtrl.伝票印刷               '伝票印刷　CheckBox2

                        Me.chkPrint.Checked = CBool(gudt項目(intI).strNewSet)

                    Case Is = KeyCtrl.店舗              '店舗　NnsTextBox1(.TextBox1)

                        ' The value 99999 means no processing store is configured, so the store
                        ' falls back to gintIni店舗.
                        If gintIni処理店舗 <> 99999 Then
                            mctrlKey(intI).Text = gintIni処理店舗.ToString

                            Me.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni処理店舗)        '　初期値の表示

                        Else
                            ' With no processing store, the store code and name come from gintIni店舗.
                            mctrlKey(intI).Text = gintIni店舗.ToString

                            Me.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, gintIni店舗)        '　初期値の表示
                        End If

                    Case Is = KeyCtrl.仕入先               '仕入先　NnsTextBox2(.TextBox2)

                        ' The supplier code comes from the definition. Its name and tax mark are
                        ' cleared so no earlier supplier's details remain visible.
                        mctrlKey(intI).Text = gudt項目(intI).strNewSet
                        lblSiireNM.Text = ""        '　名称クリア
                        lblSOUGAKU.Text = ""

                    Case Is = KeyCtrl.担当者             '担当者　NnsTextBox4(.TextBox3)

                        ' The staff code always comes from glngIni担当者, not from the definition.
                        mctrlKey(intI).Text = glngIni担当者.ToString

                        Me.lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, glngIni担当者)        '　初期値の表示

                    Case Is = KeyCtrl.処理日付, KeyCtrl.伝票日付             '　処理日付・伝票日付

                        ' A new-value that converts to 0 leaves the date blank. Any other value
                        ' fills in today's date, formatted yyyy/MM/dd.
                        If fncCheck_CInt(gudt項目(intI).strNewSet) = 0 Then
                            mctrlKey(intI).Text = ""
                        Else
                            mctrlKey(intI).Text = Format(Today, "yyyy/MM/dd")
                        End If

                    Case Else
                        ' Any other item in the range receives the definition's new-value text as
                        ' it stands.
                        mctrlKey(intI).Text = gudt項目(intI).strNewSet
                End Select

            End If
        Next intI
        mblnChk_Cancel = False
    End Sub


    ''' <summary>   ''' 制御コントロールのFocusセット</summary>
    ''' <creation>2014/06/13</creation>
    Private Sub subSetFocus_KeyControl()
        '        prm :　制御コントロール値（.intNo 1-)
        Dim intI As Integer
        ' The first item in KeyCtrl order with a focus value above zero gets focus. If that
        ' control is disabled, the supplier field gets it instead, and if no item is marked, 区分
        ' does.
        mblnChk_Cancel = True
        For intI = KeyCtrl.区分 To C_MAX_項目     '    全検索
            If gudt項目(intI).intFocus > 0 Then
                If mctrlKey(intI).Enabled Then
                    mctrlKey(intI).Focus()
                Else
                    '        他の対象項目
                    mctrlKey(KeyCtrl.仕入先).Focus()
                End If
                mblnChk_Cancel = False
                Exit Sub
            End If
        Next intI
        mctrlKey(KeyCtrl.区分).Focus()             '該当項目なしの場合　初期コントロールへ
        mblnChk_Cancel = False
    End Sub
    '        ヘッダーコントロール必須項目チェック　未入力項目の名称を表示して最初に抜けたコントロールへフォーカスを戻す（True)
    Private Function fncCheck_HeddaKeyValue() As Boolean
        ' Scans the items from 店舗 to C_MAX_項目, skipping 備考, and stops at the first empty control.
        ' An empty item with no case below, such as one outside the listed keys, leaves strNM
        ' blank, so the checks continue.
        Dim intI As Integer
        Dim strNM As String = ""

        For intI = KeyCtrl.店舗 To C_MAX_項目                 '必須項目
            If intI <> KeyCtrl.備考 Then
                If mctrlKey(intI).Text = "" Then
                    Select Case intI                     'エラー名称部分は選択のこと

                        Case Is = KeyCtrl.店舗                       '店舗
                            strNM = "店舗番号の入力がありません"
                        Case Is = KeyCtrl.仕入先                       '仕入先
                            strNM = "仕入先の入力がありません"
                        Case Is = KeyCtrl.担当者                       '担当者
                            strNM = "担当者の入力がありません"
                        Case Is = KeyCtrl.処理日付                       '処理日
                            strNM = "処理日の入力がありません"
                        Case Is = KeyCtrl.伝票日付                      '伝票日付
                            strNM = "伝票日付の入力がありません"
                        Case Is = KeyCtrl.伝票番号                     '伝票番号
                            strNM = "伝票番号の入力がありません"
                        Case KeyCtrl.備考                  '

                    End Select

                    ' Exit For leaves intI on the empty item, and the focus call below uses that
                    ' value.
                    Exit For
                End If
            End If
        Next intI

        If strNM <> "" Then             '名称がある　⇒　コントロールを移動制御

            MessageBox.Show(strNM, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Me.mctrlKey(intI).Focus()

            Return False
        End If
        '    Nnsコントロール関連の値チェック
        '店舗コードに　未登録は登録有りへ
        If "未登録" = fncGetNM_MyTable(gdtbTENPO, CInt(Me.txtTenpo.Text)) Then
            strNM = "店舗番号の登録がありません"
            intI = KeyCtrl.店舗
        End If
        If strNM = "" Then
            '仕入先コードに　未登録は登録有りへ
            If "未登録" = fncGetNM_MyTable(gdtbSIIRE, CInt(Me.txtSiire.Text)) Then
                strNM = "仕入先の登録がありません"
                intI = KeyCtrl.仕入先
            End If
        End If
        ' The three-digit rule is not guarded by strNM being blank, so it can replace a store
        ' message. For example, an unknown store with supplier 1000 reports the supplier limit and
        ' focuses the supplier field.
        If gintJan1Type = 1 Then                 '   1=３桁指定生時は
            If Val(txtSiire.Text) > 999 Then
                strNM = "仕入先は ３桁 までです"
                intI = KeyCtrl.仕入先
            End If
        End If

        If strNM = "" Then
            '担当者コードに　未登録は登録有りへ
            If "未登録" = fncGetNM_MyTable(gdtbTANTO, CInt(Me.txtTanto.Text)) Then
                strNM = "担当者番号の登録がありません"
                intI = KeyCtrl.担当者
            End If
        End If


        If strNM <> "" Then             '名称がある　⇒　コントロールを移動制御

            MessageBox.Show(strNM, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Me.mctrlKey(intI).Focus()

            Return False
        End If
        ''    伝票番号チェック
        If CInt(mctrlKey(KeyCtrl.伝票番号).Text.Trim) = 0 Then
            Return False
        Else

            Return True
        End If
    End Function
    ''' <summary>   ''' 色が赤の未登録はフォーカス移動控（fncCheckHeddaRed関数）</summary>
    ''' <creation>2014/08/16</creation>
    Private Function fncCheckHeddaRed(ByVal lbl As Label) As Boolean

        ' Returns False when the other name label, not the one passed in, is red. For example,
        ' passing lblSiireNM while lblTenpoNM is red gives False.
        If lbl.Name <> "lblTenpoNM" And Me.lblTenpoNM.BackColor = Color.Red Then
            Return False
        End If
        If lbl.Name <> "lblSiireNM" And Me.lblSiireNM.BackColor = Color.Red Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>   ''' Enter で次コントロールにフォーカスが来ると（HeddaControl_GotFocus関数）</summary>
    ''' <creation>2014/08/16</creation>
    ''' <remarks>   FPメモ表示 </remarks>
    Private Sub HeddaControl_GotFocus _
        (ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                            Handles _
                                                            txtH_Denp.GotFocus, _
                                                            cboKUBUN.GotFocus, _
                                                            chkItaku.GotFocus, _
                                                            chkPrint.GotFocus, _
                                                            txtTenpo.GotFocus, _
                                                            txtSiire.GotFocus, _
                                                            txtBiko.GotFocus, _
                                                            txtTanto.GotFocus, _
                                                            txtSDate.GotFocus, _
                                                            txtDDate.GotFocus, _
                                                            txtDenp.GotFocus
        Dim intI As Integer
        ' gblnFlgGuidMsg残す is a one-shot flag. When it is set, this focus change leaves the
        ' current guide text in place and clears the flag.
        If gblnFlgGuidMsg残す Then gblnFlgGuidMsg残す = False : Exit Sub
        ' Each header control's Tag holds its KeyCtrl index. That index selects the memo1 text
        ' shown by CntFP in mode 5, which displays the memo only.
        intI = CType(sender, Control).Tag

        CntFP.mcntFPstrMsg = gudt項目(intI).strMemo1
        CntFP.cntsubFP_Disp(5)        'メモ表示のみ(=5)

    End Sub
#End Region       'ユーザー定義部分

#Region "店舗・仕入先・担当者に付随するマスター参照等に関わる"

    ''' <summary>   ''' テンキーのホームキー入力したら 店舗の参照（txtTenpo_KeyDown関数）</summary>
    ''' <creation>2014/06/28</creation>
    Private Sub txtTenpo_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTenpo.KeyDown
        Dim intI As Integer        '検索用コントロール項目
        Dim valueCode As Long
        ' Home opens the master search for search item 3. A result of -1 or below means the search
        ' was cancelled, and the name is then re-read from the current code. The Refresh after the
        ' If runs for every key, not only Home.
        If e.KeyCode = Keys.Home Then
            '参照検索
            intI = 3
            '        共通検索参照（店舗）
            valueCode = fnc検索ByMasterGet(intI, Me.lblTenpoNM)

            If valueCode > -1 Then
                '    選択 True
                Me.txtTenpo.Text = valueCode.ToString
            Else
                Me.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            End If
        End If
        Me.lblTenpoNM.Refresh()
    End Sub
    ''' <summary>   ''' 店舗未入力でダブルクリックしたら 店舗の参照（txtTenpo_DoubleClick関数）</summary>
    ''' <creation>2014/06/28</creation>
    Private Sub txtTenpo_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
                                                                        txtTenpo.DoubleClick, lblTenpoCD.Click

        Dim intI As Integer        '検索項目
        Dim valueCode As Long

        '参照検索
        intI = 3        '検索項目 = 自コントロール名項目

        ' Double-clicking the field or clicking its caption does nothing while the store is
        ' disabled, for example after new mode has locked it.
        If Me.txtTenpo.Enabled = False Then Exit Sub            '数字項目　参照可能判定

        '        共通検索参照（店舗）    =>　検索後、仕入先へ
        valueCode = fnc検索ByMasterGet(intI, Me.lblTenpoNM)

        ' A selection moves focus on to the supplier. A cancel restores the name and keeps focus
        ' on the store.
        If valueCode > -1 Then
            '    選択 True
            Me.txtTenpo.Text = valueCode.ToString

            Me.txtSiire.Focus()                  'Next項目　
        Else
            Me.lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))
            Me.txtTenpo.Focus()
        End If
        Me.lblTenpoNM.Refresh()
    End Sub

    ''' <summary>   ''' テンキーのホームキー入力したら 仕入先の参照（txtSiire_KeyDown関数）</summary>
    ''' <creation>2014/06/18</creation>
    Private Sub txtSiire_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSiire.KeyDown
        Dim intI As Integer        '検索用コントロール項目
        Dim valueCode As Long
        If e.KeyCode = Keys.Home Then
            '参照検索
            intI = 8
            '        共通検索参照（仕入先）
            valueCode = fnc検索ByMasterGet(intI, Me.lblSiireNM)

            ' Whether or not something was selected, the supplier is looked up again from the
            ' current text, so the tax globals and the txtTAX state match the code shown.
            If valueCode > -1 Then
                '    選択 True
                Me.txtSiire.Text = valueCode.ToString
            End If        '
            '仕入先情報参照
            If fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) = False Then
                Me.lblSiireNM.Text = "未登録"
                Me.lblSOUGAKU.Text = ""
            End If

        End If
    End Sub

    ''' <summary>   ''' 仕入先未入力でダブルクリックしたら 仕入先の参照（txtSiire_DoubleClick関数）</summary>
    ''' <creation>2014/06/18</creation>
    ''' <remarks>   （複数検索結果の返し値の選択参照）</remarks>
    Private Sub txtSiire_DoubleClick _
                      (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSiire.DoubleClick, lblSiireCD.Click

        Dim intI As Integer        '検索項目        コントロール名項目
        Dim valueCode As Long
        '参照検索
        intI = 8        '検索項目        コントロール名項目
        If Me.txtSiire.Enabled = False Then
            Exit Sub           '数字項目　参照可能判定
        End If
        '        共通検索参照（仕入先)    '　検索後、次項目へ
        valueCode = fnc検索ByMasterGet(intI, Me.lblSiireNM)
        ' Search item 8 is the supplier search. After the lookup, a known supplier moves focus on
        ' to staff and an unknown one keeps focus in the supplier field.
        If valueCode > -1 Then
            '    選択 True
            Me.txtSiire.Text = valueCode.ToString

        End If
        If fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) = False Then
            Me.lblSiireNM.Text = "未登録"
            Me.lblSOUGAKU.Text = ""
            Me.txtSiire.Focus()
        Else
            Me.txtTanto.Focus()
        End If


    End Sub
    ''' <summary>   ''' テンキーのホームキー入力したら 担当者の参照（txtTanto_KeyDown関数）</summary>
    ''' <creation>2014/06/28</creation>
    Private Sub txtTanto_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTanto.KeyDown
        Dim intI As Integer        '検索用コントロール項目
        Dim valueCode As Long
        ' Search item 14 is the staff search. A cancel restores the name for the code already
        ' typed.
        If e.KeyCode = Keys.Home Then
            '参照検索
            intI = 14
            '        共通検索参照（担当者）
            valueCode = fnc検索ByMasterGet(intI, Me.lblTantoNM)

            If valueCode > -1 Then
                '    選択 True
                Me.txtTanto.Text = valueCode.ToString
            Else
                Me.lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(Me.txtTanto.Text))
            End If        '
            Me.lblTantoNM.Refresh()
        End If
    End Sub
    ''' <summary>   ''' 担当者未入力でダブルクリックしたら 担当者の参照（txtTanto_DoubleClick関数）</summary>
    ''' <creation>2014/06/28</creation>
    Private Sub txtTanto_DoubleClick _
                    (ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTanto.DoubleClick, lblTantoCD.Click

        Dim intI As Integer        '検索項目        コントロール名項目
        Dim valueCode As Long

        '参照検索
        intI = 14        '検索項目        コントロール名項目

        If Me.txtTanto.Enabled = False Then Exit Sub            '数字項目　参照可能判定

        '        共通検索参照（担当者）    =>　検索後、備考へ
        valueCode = fnc検索ByMasterGet(intI, Me.lblTantoNM)
        ' A selection moves focus on to the remarks field. A cancel restores the name and keeps
        ' focus on staff.
        If valueCode > -1 Then
            '    選択 True
            Me.txtTanto.Text = valueCode.ToString
            Me.txtBiko.Focus()
        Else
            Me.lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, fncCheck_CInt(Me.txtTanto.Text))
            Me.txtTanto.Focus()
        End If
        Me.lblTantoNM.Refresh()
    End Sub

#End Region   '店舗・仕入先・担当者

#Region "店舗・仕入先・担当者のコンボボックス選択）"

    ''' <summary>   ''' 店舗のコンボボックス（cboTenpo_DropDown関数）</summary>
    ''' <creation>2014/07/14</creation>
    Private Sub cboTenpo_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDown
        With Me.cboTenpo
            ' While the list is open, the combo box is widened by the name label's width.
            ' DropDownClosed subtracts the same amount, so each widening is undone only if the two
            ' events come in pairs.
            .Width = .Width + Me.lblTenpoNM.Width
        End With
    End Sub
    ''' <summary>   ''' 店舗のコンボボックス（cboTenpo_DropDownClosed関数）</summary>
    ''' <creation>2014/07/14</creation>
    Private Sub cboTenpo_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTenpo.DropDownClosed
        With Me.cboTenpo
            .Width = .Width - Me.lblTenpoNM.Width
        End With
        ' Closing the list moves focus on to the supplier, whether or not an entry was chosen.
        Me.txtSiire.Focus()
    End Sub
    ''' <summary>   ''' コンボボックス選択 ⇒店舗番号にセット（cboTenpo_SelectionChangeCommitted関数）</summary>
    ''' <creation>2014/07/14</creation>
    Private Sub cboTenpo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboTenpo.SelectionChangeCommitted
        ' SelectedIndex is used as a row index into gdtbTENPO, so the combo box items must be in
        ' the same order as the table rows. The row's CD and NM columns fill the code and the
        ' name.
        Me.txtTenpo.Text = gdtbTENPO.Rows(Me.cboTenpo.SelectedIndex).Item("CD").ToString
        Me.lblTenpoNM.Text = gdtbTENPO.Rows(Me.cboTenpo.SelectedIndex).Item("NM").ToString
        Me.txtSiire.Focus()
    End Sub


    ''' <summary>   ''' 仕入先のコンボボックス（cboSiire_DropDown関数）</summary>
    ''' <creation>2014/07/14</creation>
    Private Sub cboSiire_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSiire.DropDown
        With Me.cboSiire
            ' This widening works the same way as the store combo box, using the supplier name
            ' label's width.
            .Width = .Width + Me.lblSiireNM.Width
        End With
    End Sub
    ''' <summary>   ''' 仕入先のコンボボックス（cboSiire_DropDownClosed関数）</summary>
    ''' <creation>2014/07/14</creation>
    Private Sub cboSiire_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSiire.DropDownClosed
        With Me.cboSiire
            ' The width is restored and focus moves on to the staff field.
            .Width = .Width - Me.lblSiireNM.Width
        End With
        Me.txtTanto.Focus()
    End Sub

#End Region         '店舗・仕入先・担当者のコンボボックス選択）

End Class
