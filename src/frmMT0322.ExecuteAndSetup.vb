' Handles the slip-entry form's mode switching, its F12 execute step, staff lookup and the setup
' of its header panel, function-key panel and multi-row detail sheet. The mode setters recolour
' the screen and set the mblnFkeyUse flags, and subFkey_Function is then called to act on those
' flags. fnc実行処理 runs a chain of checks over the sheet (mrsMEISAI), the header fields and the
' entered total. It then loads gobjSITZ with terminal, staff, company and row counts and calls one
' of its insert, update or delete routines. Staff lookup reads and writes header slots 8 and 9 and
' keeps mblnERR_On raised until a staff member is accepted.
Imports System.IO
Imports System.Data.OracleClient
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors

Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

#Region "Method"
    '---------------------------------------------------------------------------
    ' <メォド名>  sub処理区分設定画面設定
    ' <機能説明>  処理モードにより画面を変更する
    ' <備  考>
    '---------------------------------------------------------------------------
    Private Sub sub処理区分画面設定(ByVal enmMode As 処理Mode)

        ' Colours the form and both panels with the mode's background and sets the mode label.
        ' Only new mode leaves the order slip number field editable. Delete mode makes the detail
        ' sheet read-only. A mode value that matches no Case leaves the screen unchanged.
        Select Case enmMode
            Case 処理Mode.新規
                BackColor = gcolB新規
                pnlKey.BackColor = gcolB新規
                pnlTAIL.BackColor = gcolB新規
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF新規
                lbl処理区分.Text = gstr新規処理
                mrsMEISAI.EditType = EditType.EditMode
                txtH_Denp.Enabled = True

            Case 処理Mode.変更
                BackColor = gcolB変更
                pnlKey.BackColor = gcolB変更
                pnlTAIL.BackColor = gcolB変更
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF変更
                lbl処理区分.Text = gstr変更処理
                mrsMEISAI.EditType = EditType.EditMode
                txtH_Denp.Enabled = False

            Case 処理Mode.削除
                BackColor = gcolB削除
                pnlKey.BackColor = gcolB削除
                pnlTAIL.BackColor = gcolB削除
                lbl処理区分.Text = gstr新規処理
                lbl処理区分.ForeColor = gcolF削除
                lbl処理区分.Text = gstr削除処理
                ' Read-only in delete mode, so the rows shown are the ones that get deleted and
                ' cannot be altered first.
                mrsMEISAI.EditType = EditType.ReadOnly
                txtH_Denp.Enabled = False
        End Select

    End Sub

    '---------------------------------------------------------------------------
    ' <メォド名>  sub処理区分Fkey設定
    ' <機能説明>  処理モードにより画面を変更する
    ' <備  考>
    '---------------------------------------------------------------------------
    Private Sub sub処理区分Fkey設定(ByVal enmMode As 処理Mode)

        ' Change and delete share one branch and differ from new mode only in PF9 (labelled 印刷 in
        ' the function panel), which is turned on. PF3 and PF12 are on in every mode. PF15 and
        ' PF24 are not touched here and keep their earlier values.
        Select Case enmMode
            Case 処理Mode.新規
                mblnFkeyUse(PF1) = False
                mblnFkeyUse(PF3) = True
                mblnFkeyUse(PF5) = False

                mblnFkeyUse(PF6) = False
                mblnFkeyUse(PF7) = False
                mblnFkeyUse(PF8) = False
                mblnFkeyUse(PF9) = False

                mblnFkeyUse(PF11) = False
                mblnFkeyUse(PF12) = True
                mblnFkeyUse(PF13) = False

                mblnFkeyUse(PF17) = False

            Case 処理Mode.変更, 処理Mode.削除
                mblnFkeyUse(PF1) = False
                mblnFkeyUse(PF3) = True
                mblnFkeyUse(PF5) = False

                mblnFkeyUse(PF6) = False
                mblnFkeyUse(PF7) = False
                mblnFkeyUse(PF8) = False
                mblnFkeyUse(PF9) = True

                mblnFkeyUse(PF11) = False
                mblnFkeyUse(PF12) = True
                mblnFkeyUse(PF13) = False

                mblnFkeyUse(PF17) = False
        End Select
        ' Called after the Select for any mode value, including one that matches no Case, so it
        ' always sees the flags as they stand after this method.
        subFkey_Function()

    End Sub
    '---------------------------------------------------------------------------
    ' <メォド名>  subTANTO_Get
    ' <機能説明>  担当者取得
    ' <備  考>
    '---------------------------------------------------------------------------
    Private Sub subTANTO_Get(ByVal blnCheck As Boolean)
        ' Reads the staff code from header slot 8 and checks it through gobjTanto. When blnCheck
        ' is True, a password is also required if the staff record has a nonzero one.
        Dim lngTanto As Long

        ' Raised up front so that every path except subTANTO_OK, including the cancel jump, leaves
        ' the error flag set.
        mblnERR_On = True
        ' A cancel skips the lookup but still reaches JUMP_END, so the header is redrawn and the
        ' cancel flag is reset.
        If mblnChk_Cancel = True Then
            GoTo JUMP_END
        End If

        ' Slot 8 holds the code as displayed and is converted to Long here.
        lngTanto = CntHP.mcntHP_NAME(8)

        gobjTanto.mintKAISYA = gintIni会社
        gobjTanto.mlngCD = lngTanto

        ' With blnCheck False, any registered staff member is accepted; with True, a stored
        ' password of 0 means no password is needed.
        If gobjTanto.fncTANTO_Check = True Then
            If blnCheck = False Then
                subTANTO_OK(lngTanto)
            Else
                If gobjTanto.mintPassWord = 0 Then
                    subTANTO_OK(lngTanto)
                Else
                    gobjPassWord.ShowDialog()
                    ' The dialog's entered value must equal the staff record's password. On a
                    ' mismatch a warning is shown and the error flag stays up.
                    If gobjTanto.mintPassWord = gobjPassWord.mintPassWord Then
                        subTANTO_OK(lngTanto)
                    Else
                        Dim strMsg As String = "パスワードが違います。担当者入力できません"
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        mblnERR_On = True
                        ' The same fnc検索ByMasterGet(-14, Nothing) call is made on both failure
                        ' paths, the wrong password and the unregistered code.
                        Call fnc検索ByMasterGet(-14, Nothing)
                    End If
                End If
            End If
        Else
            ' An unregistered code is reported by putting the not-registered text into the name
            ' slot instead of a staff name.
            CntHP.mcntHP_NAME(9) = "担当者未登録"
            mblnERR_On = True
            Call fnc検索ByMasterGet(-14, Nothing)
        End If

' Reached on every path, so the header is always redisplayed and the cancel flag is always cleared
' before the next call.
JUMP_END:
        CntHP.mcntHP_Disp()
        mblnChk_Cancel = False
    End Sub

    ''' <summary>
    ''' Accepts the staff member: the code is written back zero-padded to five digits (42 becomes
    ''' "00042") with the staff name. The global staff code and level are updated, and only here is
    ''' mblnERR_On cleared.
    ''' </summary>
    Private Sub subTANTO_OK(ByVal lngTANTO As Long)
        CntHP.mcntHP_NAME(8) = Format(lngTANTO, "00000")
        CntHP.mcntHP_NAME(9) = gobjTanto.mstrTANTO_Name
        glngIni担当者 = lngTANTO
        gintIni担当Level = gobjTanto.mintLevel

        mblnERR_On = False
    End Sub

    '---------------------------------------------------------------------------
    ' <メォド名>  fnc実行処理 
    ' <機能説明>  F12実行処理
    ' <備  考>  
    '---------------------------------------------------------------------------
    Private Function fnc実行処理(ByVal enmMode As 処理Mode) As Boolean
        ' Returns True only when the database write for the mode succeeded. Each check below shows
        ' a message (or lets its callee do so) and exits with the False set at the start. The
        ' order is: sheet input errors, row count, header, tag and character checks (not for
        ' delete), total check, duplicate slip for new, optional confirmation, and data build. The
        ' write itself comes last.
        Dim blnRC As Boolean
        Dim dlgAns As DialogResult
        Dim intERR As Integer
        Dim lngNewSEQ As Integer
        Dim udtKey As clsSITZ.ClsSITZ.Data_Key
        Dim strMsg As String = ""
        Dim intGoukei As Integer

        ' Parsed through fncCheck_CInt; it is only compared when gintIni合計検証 is nonzero.
        intGoukei = fncCheck_CInt(txtGoukei.Text)

        fnc実行処理 = False
        If mblnFlgMrsNG = True Then
            strMsg = "正しくない入力値があります。 処理を中止します。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Function
        End If

        ' A MaxMRows of 1 is treated as no detail data. The detail count passed on later is
        ' MaxMRows - 1, so 4 sheet rows give 3 details.
        If mrsMEISAI.MaxMRows = 1 Then
            strMsg = "データが完全に入力されていません。 処理を中止します。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Function
        End If

        ' Delete writes no new data, so the header key, tag and character checks run only for new
        ' and change.
        If enmMode <> 処理Mode.削除 Then 'SUB新規処理 SUB変更処理

            If fncCheck_HeddaKeyValue() = False Then
                Exit Function
            End If

            ' CheckTagValue gives a row number with a missing tag, or 0. For example, 3 asks
            ' whether to stop for row 3. Yes aborts, and No carries on, so a missing tag is only a
            ' warning.
            intERR = CheckTagValue()
            If 0 < intERR Then
                strMsg = intERR.ToString & "行目のタグ番号の入力がありません。 中止しますか？"
                dlgAns = MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If dlgAns = DialogResult.Yes Then
                    Exit Function
                End If
            End If

            ' A positive result aborts with no message from this method.
            intERR = CheckErrChar()
            If 0 < intERR Then Exit Function

        End If

        ' Active only when gintIni合計検証 is nonzero. A typed total of 10800 against a computed
        ' mint総合計額 of 10000 aborts and puts focus back on the total field.
        If gintIni合計検証 <> 0 Then
            If intGoukei <> mint総合計額 Then
                strMsg = "伝票合計額が計算額と異なります。" & vbCrLf
                strMsg = strMsg & "      処理を中止します。"
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txtGoukei.Focus()
                Exit Function
            End If
        End If

        If enmMode = 処理Mode.新規 Then
            ' In new mode, any existing slip counted by fncGetDenpCount(True) blocks the insert.
            If 0 < fncGetDenpCount(True) Then
                strMsg = "既にこの伝票はあります。 処理を中止します。"
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Function
            End If
        End If

        '-----------------------------------------------
        Dim strMode As String = ""
        ' The confirmation runs only when gblnIni実行chk is True. Otherwise strMode stays empty and
        ' the progress text is just " 実行中・・・".
        If gblnIni実行chk = True Then
            Select Case enmMode
                Case 処理Mode.新規
                    strMode = "　新規登録処理　"
                Case 処理Mode.変更
                    strMode = "　変更登録処理　"
                Case 処理Mode.削除
                    strMode = "　削除処理　"
            End Select

            strMsg = strMode & "を実行してもいよろしいですか？　"
            dlgAns = MessageBox.Show(strMsg, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If dlgAns = DialogResult.No Then

                Exit Function
            End If
        End If


        '------------------------------------------------

        CntFP.mcntFPstrMsg = strMode & " 実行中・・・"
        CntFP.cntsubFP_Disp(5)
        ' Forces the status panel to repaint before the database work, so the progress text is
        ' visible during it.
        CntFP.Refresh()

        ' A negative result aborts before anything is written and clears the status text.
        If fncMake仕入Data(genmMode) < 0 Then
            strMsg = "実行時のデータチェックで失敗しました。 処理を中止します。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)
            Exit Function
        End If

        'メインsubsub処理処理
        With gobjSITZ
            ' All of these must be set on gobjSITZ before any of its Fnc routines is called below.
            .mintTNMTNO = gintIni端末
            .mlngTANTO = txtTanto.Text
            .mintKaisya = gintIni会社
            .mstrPGMID = gstrPGMID

            ''''''2009.03.23
            .mintM_udt_Max = mrsMEISAI.MaxMRows - 1
            .mintMB_udt_Max = 0
            .mintM_Raed_Max = gintReadMax

            .mudtT = gudtGoukei
        End With

        Select Case enmMode
            Case 処理Mode.新規
                blnRC = gobjSITZ.FncSITZ_Insert_Syori
                strMsg = "伝票番号 :   " & txtDenp.Text & " を新規登録しました。"

            Case 処理Mode.変更
                ' When the header may be updated and ChangeKeyValue reports a changed key, the old
                ' slip is deleted under its read key and re-inserted under the new key. In every
                ' other change case a plain update is done.
                If gblnUpdateHedda = True Then
                    If ChangeKeyValue() = True Then
                        ' Saves the new key before mudtKey is switched to the read key, so it can
                        ' be restored for the insert.
                        udtKey = gobjSITZ.mudtKey

                        ' The new key must not collide with a slip that already exists.
                        If 0 < fncGetDenpCount(True) Then
                            strMsg = "主要項目(画面上部の内容）が変更されていますが、既にこの伝票は在ります。" & vbCrLf
                            strMsg = strMsg & "                         処理を中止します。"
                            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            CntFP.mcntFPstrMsg = ""
                            CntFP.cntsubFP_Disp(5)
                            Exit Function
                        Else
                            ' A positive result is a row whose product or department code is not
                            ' in the master. It fails the run without writing.
                            intERR = Check_JanBumon()
                            If intERR > 0 Then
                                blnRC = False
                                strMsg = intERR.ToString & " 行目の 商品コード 又は 部門コードが マスターに在りません。"
                                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Else
                                ' The new sequence number is fetched before the delete and passed
                                ' to the insert.
                                gobjCommDB.pfcGetSirtzSEQ_999()
                                lngNewSEQ = gobjCommDB.mintSirtzSEQ_999

                                gobjSITZ.mudtKey = mudtReadKey
                                gobjSITZ.mintM_udt_Max = gintReadMax
                                ' The delete is called with False and the insert is the
                                ' non-committing variant. The shared transaction is committed only
                                ' when both returned True.
                                blnRC = gobjSITZ.FncSITZ_Delete_Syori(False)
                                If blnRC = True Then
                                    gobjSITZ.mudtKey = udtKey
                                    ' Restores the new key and the current detail count for the
                                    ' insert.
                                    gobjSITZ.mintM_udt_Max = mrsMEISAI.MaxMRows - 1
                                    blnRC = gobjSITZ.FncSITZ_Insert_NonCmmit(lngNewSEQ)
                                End If

                                If blnRC = True Then
                                    gobjSITZ.mtrnOracle.Commit()
                                End If
                            End If
                        End If
                    Else
                        blnRC = gobjSITZ.FncSITZ_Update_Syori()
                    End If
                Else
                    blnRC = gobjSITZ.FncSITZ_Update_Syori()
                End If
                ' The success text is set on every change path but is shown only if blnRC is True.
                strMsg = "伝票番号 :   " & txtDenp.Text & " を変更登録しました。"

            Case 処理Mode.削除
                blnRC = gobjSITZ.FncSITZ_Delete_Syori()
                strMsg = "伝票番号 :   " & txtDenp.Text & " を削除しました。"
        End Select

        ' Success leaves the result in the status panel. Failure shows a dialog and clears the
        ' status.
        If blnRC = True Then
            CntFP.mcntFPstrMsg = strMsg
            CntFP.cntsubFP_Disp(5)
        Else
            strMsg = "伝票番号 :   " & txtDenp.Text & " の登録(削除)に失敗しました。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            CntFP.mcntFPstrMsg = ""
            CntFP.cntsubFP_Disp(5)

        End If

        fnc実行処理 = blnRC

    End Function

#End Region

#Region "<< NnsTextBox Events >>"
    '---------------------------------------------------------------------------
    ' <処理名>    主項目入力Valid処理
    ' <処理説明>  
    ' <戻り値>    
    ' <機能種別>  
    ' <備考>      
    '---------------------------------------------------------------------------
    Private Sub subTAX_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTAX.Validated, txtUnsou.Validated
        ' After the tax or freight amount is validated, all totals are recalculated.
        subTotal_ALL()
    End Sub

    Private Sub txtGoukei_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtGoukei.KeyDown
        ' Enter in an editable total field moves focus to the F12 execute key, so the slip can be
        ' submitted next.
        If txtGoukei.ReadOnly = False Then
            If e.KeyCode = Keys.Enter Then
                Call CntFP.cntsubFP_Focus(PF12)
            End If
        End If
    End Sub

    Private Sub txtGoukei_GotFocus(sender As Object, e As System.EventArgs) Handles txtGoukei.GotFocus
        ' The guidance text depends on whether the total field is read-only.
        If txtGoukei.ReadOnly = True Then
            CntFP.mcntFPstrMsg = "伝票合計額の入力は出来ません"
        Else
            CntFP.mcntFPstrMsg = "伝票合計額を入力してください"
        End If
        Call CntFP.cntsubFP_Disp(5)
    End Sub

    Private Sub txtTAX_GotFocus(sender As Object, e As System.EventArgs) Handles txtTAX.GotFocus
        CntFP.mcntFPstrMsg = "消費税額を入力してください"
        Call CntFP.cntsubFP_Disp(5)
    End Sub
    Private Sub txtUnsou_GotFocus(sender As Object, e As System.EventArgs) Handles txtUnsou.GotFocus
        CntFP.mcntFPstrMsg = "運送費を入力してください"
        Call CntFP.cntsubFP_Disp(5)
    End Sub
#End Region

#Region "< メニュー補助関数 >" '2009.10.08
    '***************************************************
    '* 機能   : 1行分のレイアウト定義を作成
    '* 返り値 : 定義情報
    '***************************************************
    Private Function fncMake1Line(ByVal udt項目Data As 項目) As String
        ' Builds one comma-separated layout line. Level, init, index and tab stop are padded to 4
        ' digits, focus to 5, and strNewSet is right-aligned in 8 characters. For example, name X,
        ' 3, 0, 12, 1, 7 and "AB" give "X,0003,0000,0012,0001,00007,      AB" followed by the two
        ' memos as they are.
        Dim strMake As String

        strMake = udt項目Data.strName
        strMake = strMake & "," & Format(udt項目Data.intLevel, "0000")
        strMake = strMake & "," & Format(udt項目Data.intInit, "0000")
        strMake = strMake & "," & Format(udt項目Data.intIndex, "0000")
        strMake = strMake & "," & Format(udt項目Data.intTabStop, "0000")
        strMake = strMake & "," & Format(udt項目Data.intFocus, "00000")
        strMake = strMake & "," & udt項目Data.strNewSet.PadLeft(8)
        strMake = strMake & "," & udt項目Data.strMemo1
        strMake = strMake & "," & udt項目Data.strMemo2

        fncMake1Line = strMake
    End Function
    '***************************************************
    '* 機能   : レイアウトファインル名を取得
    '***************************************************
    Private Sub SetLayoutFiles(ByVal strDirLabel As String, ByVal lst As List(Of String))
        ' A missing directory leaves the list unchanged. Each top-level *.mllay file is added by
        ' file name only, with two leading spaces.
        Dim strFileName As String
        Dim objFileInfo As System.IO.FileInfo

        If My.Computer.FileSystem.DirectoryExists(strDirLabel) = False Then
            Exit Sub
        End If
        Dim strAry() As String = {"*.mllay"}
        For Each strFileName In My.Computer.FileSystem.GetFiles(strDirLabel, FileIO.SearchOption.SearchTopLevelOnly, strAry)
            objFileInfo = My.Computer.FileSystem.GetFileInfo(strFileName)
            lst.Add("  " & objFileInfo.Name)
        Next
    End Sub
#End Region
#Region "< メルシート設定 >" '2009.10.08
    '***************************************************
    '* 機能   : メインシートテンプレートを設定 
    '* 説明   : カラム＊＊＊にコードコンボボックス及び
    '*        : 名称コンボボックス追加
    '***************************************************
    Private Sub subSet_MrsTemplate()
        ' Columns 4 (colour) and 5 (size) get either a free-text editor or a code-and-name combo.
        ' The free-text editor takes up to 20 bytes because its length is counted in bytes. Combo
        ' items are the code padded to 4 plus " : " and the name, so code 7 with name RED gives "
        ' 7 : RED". In combo mode the header is marked with "*".
        Dim objComboBoxEditor As GrapeCity.Win.ElTabelle.Editors.ComboBoxEditor
        Dim tpl As Template = mrsMEISAI.Template                         'シートテンプレート取得
        objComboBoxEditor = New ComboBoxEditor

        ' One text editor instance is shared by both columns when both use free text.
        Dim txtCDtype As New TextEditor
        txtCDtype.LengthAsByte = True
        txtCDtype.MaxLength = 20

        'カラー設定
        Dim strName As String
        If gblnColorNameType = True Then
            tpl.Cells(4, 0).Editor = txtCDtype
        Else
            ' The colour combo is a field and is cleared before refilling, so repeated calls do
            ' not duplicate items. The size combo is newly created on each call.
            mobjComboBoxEditor_ALLCOLOR.Items.Clear()

            For Each dtbColor As DataRow In gdtbColor.Rows
                strName = dtbColor("CD").ToString.PadLeft(4) & " : "
                mobjComboBoxEditor_ALLCOLOR.Items.Add(strName & dtbColor("NM").ToString)
            Next
            tpl.Cells(4, 0).Editor = mobjComboBoxEditor_ALLCOLOR
            tpl.ColumnHeaders(4, 0).Value = "カラー*"
        End If

        'サイズ設定
        If gblnSizeNameType = True Then
            tpl.Cells(5, 0).Editor = txtCDtype
        Else
            For Each dtbSIZE As DataRow In gdtbSIZE.Rows
                strName = dtbSIZE("CD").ToString.PadLeft(4) & " : "
                objComboBoxEditor.Items.Add(strName & dtbSIZE("NM").ToString)
            Next
            tpl.Cells(5, 0).Editor = objComboBoxEditor
            tpl.ColumnHeaders(5, 0).Value = "サイズ*"
        End If

        ' The edited template is written back to the sheet, the same pattern used for the maker
        ' header caption.
        mrsMEISAI.Template = tpl
    End Sub

#End Region
#Region "< パネル初期設定 >" '2009.10.08
    '***************************************************
    '* 機能   : ヘッドパネル初期設定
    '***************************************************
    Private Sub subInit_HeadPanel()

        ' Fills header slots 0 to 8. Slot 8 holds the staff code that subTANTO_Get later reads and
        ' overwrites.
        With CntHP
            .mcntHP_Init()

            .mcntHP_NAME(0) = mXml画面定義.XmlTitle
            .mcntHP_NAME(1) = gstrName
            .mcntHP_NAME(2) = gstrVER
            .mcntHP_NAME(3) = "店舗番号:"
            .mcntHP_NAME(4) = gintIni店舗.ToString
            .mcntHP_NAME(5) = "端末番号:"
            .mcntHP_NAME(6) = gintIni端末.ToString
            .mcntHP_NAME(7) = "担当者:"
            .mcntHP_NAME(8) = glngIni担当者.ToString

        End With
        With Me
            .MaximizeBox = False
            .MinimizeBox = False
            .ControlBox = False
            .StartPosition = FormStartPosition.CenterScreen
            .KeyPreview = True

            ' The caption is "MT0322" plus the title with its spaces removed, so a title "A B"
            ' gives "MT0322AB".
            .Text = "MT0322" & Replace(.CntHP.mcntHP_NAME(0), " ", "")
            .lblPrnTitle.BorderStyle = BorderStyle.None
            .lblPrinter.BorderStyle = BorderStyle.None
            .lbl処理区分.BorderStyle = BorderStyle.None
        End With

        With Me
            ' Each key control's Tag holds its KeyCtrl index, and mctrlKey maps the index back to
            ' the control, so code can go from control to index or from index to control.
            .cboKUBUN.Tag = KeyCtrl.区分
            .chkItaku.Tag = KeyCtrl.委託仕入
            .chkPrint.Tag = KeyCtrl.伝票印刷
            .txtTenpo.Tag = KeyCtrl.店舗
            .txtSiire.Tag = KeyCtrl.仕入先
            .txtBiko.Tag = KeyCtrl.備考
            .txtTanto.Tag = KeyCtrl.担当者
            .txtSDate.Tag = KeyCtrl.処理日付
            .txtDDate.Tag = KeyCtrl.伝票日付
            .txtDenp.Tag = KeyCtrl.伝票番号
            .txtH_Denp.Tag = KeyCtrl.発注伝番

            .mctrlKey(KeyCtrl.区分) = .cboKUBUN
            .mctrlKey(KeyCtrl.委託仕入) = .chkItaku
            .mctrlKey(KeyCtrl.伝票印刷) = .chkPrint
            .mctrlKey(KeyCtrl.店舗) = .txtTenpo
            .mctrlKey(KeyCtrl.仕入先) = .txtSiire
            .mctrlKey(KeyCtrl.備考) = .txtBiko
            .mctrlKey(KeyCtrl.担当者) = .txtTanto
            .mctrlKey(KeyCtrl.処理日付) = .txtSDate
            .mctrlKey(KeyCtrl.伝票日付) = .txtDDate
            .mctrlKey(KeyCtrl.伝票番号) = .txtDenp
            .mctrlKey(KeyCtrl.発注伝番) = .txtH_Denp
        End With

    End Sub

    '***************************************************
    '* 機能   : 機能パネル初期表示
    '***************************************************
    Private Sub subInit_FuncPanel(ByRef blnFkeyUse As Boolean())

        ' Sets each key's label, caption, colours and starting enabled flag. At start only slot 0,
        ' PF1, PF13, PF15, PF17 and PF24 are enabled.
        Dim i As Integer
        With CntFP
            .mcntFP_Init()
            .mcntFPintF_FUNC(0) = True
            .mcntFPintF_FUNC(PF1) = True
            .mcntFPstrL_NAME(PF1) = "F1"
            .mcntFPstrB_NAME(PF1) = "終了"
            .mcntFPcolBColor(PF1) = Color.LightCoral
            .mcntFPcolFColor(PF1) = Color.Black

            .mcntFPintF_FUNC(PF3) = False
            .mcntFPstrL_NAME(PF3) = "F3"
            .mcntFPstrB_NAME(PF3) = "中止"
            .mcntFPcolBColor(PF3) = Color.LightPink
            .mcntFPcolFColor(PF3) = Color.Red

            .mcntFPintF_FUNC(PF5) = False
            .mcntFPstrL_NAME(PF5) = "F5"
            .mcntFPstrB_NAME(PF5) = ""
            .mcntFPcolBColor(PF5) = gcolBフリー
            .mcntFPcolFColor(PF5) = gcolFフリー

            .mcntFPintF_FUNC(PF6) = False
            .mcntFPstrL_NAME(PF6) = "F6"
            .mcntFPstrB_NAME(PF6) = "新規"
            .mcntFPcolBColor(PF6) = gcolB新規
            .mcntFPcolFColor(PF6) = gcolF新規

            .mcntFPintF_FUNC(PF7) = False
            .mcntFPstrL_NAME(PF7) = "F7"
            .mcntFPstrB_NAME(PF7) = "変更"
            .mcntFPcolBColor(PF7) = gcolB変更
            .mcntFPcolFColor(PF7) = gcolF変更

            .mcntFPintF_FUNC(PF8) = False
            .mcntFPstrL_NAME(PF8) = "F8"
            .mcntFPstrB_NAME(PF8) = "削除"
            .mcntFPcolBColor(PF8) = gcolB削除
            .mcntFPcolFColor(PF8) = gcolF削除

            .mcntFPintF_FUNC(PF9) = False
            .mcntFPstrL_NAME(PF9) = "F9"
            .mcntFPstrB_NAME(PF9) = "印刷"
            .mcntFPcolBColor(PF9) = gcolB印字
            .mcntFPcolFColor(PF9) = gcolF印字

            .mcntFPintF_FUNC(PF11) = False
            .mcntFPstrL_NAME(PF11) = "F11"
            .mcntFPstrB_NAME(PF11) = "検索"
            .mcntFPcolBColor(PF11) = Color.LightGray
            .mcntFPcolFColor(PF11) = Color.Black

            .mcntFPintF_FUNC(PF12) = False
            .mcntFPstrL_NAME(PF12) = "F12"
            .mcntFPstrB_NAME(PF12) = "実行"
            .mcntFPcolBColor(PF12) = Color.WhiteSmoke
            .mcntFPcolFColor(PF12) = Color.DarkGreen

            .mcntFPintF_FUNC(PF13) = True
            .mcntFPstrL_NAME(PF13) = "F1 "
            .mcntFPstrB_NAME(PF13) = "担当者"
            .mcntFPcolBColor(PF13) = Color.LightGray
            .mcntFPcolFColor(PF13) = Color.Black

            .mcntFPintF_FUNC(PF15) = True
            .mcntFPstrL_NAME(PF15) = "F3 "
            .mcntFPstrB_NAME(PF15) = "印刷ｸﾘｱ"
            .mcntFPcolBColor(PF15) = Color.LightPink
            .mcntFPcolFColor(PF15) = Color.Red

            .mcntFPintF_FUNC(PF17) = True
            .mcntFPstrL_NAME(PF17) = "F5 "
            .mcntFPstrB_NAME(PF17) = "設定"
            .mcntFPcolBColor(PF17) = Color.LightGray
            .mcntFPcolFColor(PF17) = Color.Black

            .mcntFPintF_FUNC(PF24) = True
            .mcntFPstrL_NAME(PF24) = "F12"
            .mcntFPstrB_NAME(PF24) = "実行表示"
            .mcntFPcolBColor(PF24) = Color.LightPink
            .mcntFPcolFColor(PF24) = Color.Red

            ' Copies the starting flags into the caller's array for indexes 1 to PF24, so the
            ' array must reach index PF24.
            For i = 1 To PF24
                blnFkeyUse(i) = .mcntFPintF_FUNC(i)
            Next

        End With

    End Sub
#End Region
#Region "< メルシートプロパティー設定 >" '2009.10.08

    '***************************************************
    '* 機能   : Mrsheet共通プロパティー設定
    '***************************************************
    Private Sub subSet_MrsPropaty()
        Dim cols(1) As System.Drawing.Color
        Dim shortcut(0) As MKeyAction
        Dim shortcut2(0) As Integer
        With mrsMEISAI
            ' Rows alternate between white and light cyan, which takes effect because
            ' AlternateMRowColor is True.
            cols(0) = Color.White
            cols(1) = Color.FromArgb(192, 255, 255)
            .AlternateMRowColor = True           ' 背景色 = TRUEの時 有効
            .MRowColorPattern = cols

            ' Enter moves to the next row and F4 closes a message box. Users cannot add rows
            ' themselves.
            shortcut(0) = MKeyAction.SelectNextRow
            .Shortcuts.Add(Keys.Enter, shortcut)
            shortcut2(0) = KeyEventActions.CloseMessageBox
            .Shortcuts.Add(Keys.F4, shortcut2)
            .KeepHighlighted = False   'LoseFocus時にHighlight表示を続ける
            .EditType = EditType.EditMode   '変更可能
            .HighlightEditText = True       'すべて反転
            .ExitOnArrows = True            '矢印キー指定で移動

            .AllowUserToAddMRows = False    '行の追加をさせない

            ' Pixel ranges X1 to X2 are built by adding widths from the row header onward. For
            ' example, a row header of 30 with column 0 at 50 and column 1 at 80 gives a maker
            ' range of 80 to 160.
            Dim intTanTop As Integer
            intTanTop = .RowHeaders.GetColumnWidth(0)
            'メーカーCD入力 設 定

            mintPosX1_mrsMAKER = intTanTop + .ColumnHeaders(0, 1).Size.Width
            mintPosX2_mrsMAKER = mintPosX1_mrsMAKER + .ColumnHeaders(1, 1).Size.Width

            '品番入力欄設定
            mintPosX1_mrsHINBAN = mintPosX2_mrsMAKER
            mintPosX2_mrsHINBAN = mintPosX1_mrsHINBAN + .ColumnHeaders(2, 0).Size.Width + .ColumnHeaders(3, 0).Size.Width

            '部門設定
            mintPosX1_mrsBUMON = mintPosX2_mrsMAKER
            mintPosX2_mrsBUMON = mintPosX1_mrsBUMON + .ColumnHeaders(2, 1).Size.Width

            'カラー設定
            mintPosX1_mrsCOLOR = mintPosX2_mrsHINBAN
            mintPosX2_mrsCOLOR = mintPosX1_mrsCOLOR + .ColumnHeaders(4, 0).Size.Width

            'サイズ設定
            mintPosX1_mrsSIZE = mintPosX2_mrsCOLOR
            mintPosX2_mrsSIZE = mintPosX1_mrsSIZE + .ColumnHeaders(5, 0).Size.Width

            'SYOHIN マスター　設定の設定　
            mintPosX1_mrsKISETU = mintPosX2_mrsSIZE
            mintPosX1_mrsKISETU = mintPosX1_mrsKISETU + .ColumnHeaders(6, 1).Size.Width
            mintPosX1_mrsKISETU = mintPosX1_mrsKISETU + .ColumnHeaders(7, 1).Size.Width
            mintPosX1_mrsKISETU = mintPosX1_mrsKISETU + .ColumnHeaders(8, 1).Size.Width
            mintPosX2_mrsKISETU = mintPosX1_mrsKISETU + .ColumnHeaders(9, 1).Size.Width

            'TAGトレーサー設定　
            mintPosX1_mrsTAG = mintPosX2_mrsKISETU
            mintPosX2_mrsTAG = mintPosX1_mrsTAG + .ColumnHeaders(10, 1).Size.Width

            ' When the screen definition gives a maker caption, it replaces the column 1 header of
            ' row 1, with "*" appended.
            If Not mXml画面定義.XmlMAKER Is Nothing Then
                Dim tpl As Template = .Template
                tpl.ColumnHeaders(1, 1).Value = mXml画面定義.XmlMAKER & "*"
                .Template = tpl
            End If
        End With
    End Sub
#End Region

End Class
