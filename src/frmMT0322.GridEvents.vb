' Event handlers for the entry form's combo boxes, two date fields and the mrsMEISAI detail grid.
' Supplier and staff combos copy code and name from their global tables, and the date fields open
' a calendar and move focus on when it returns a result. Grid handlers show guidance text per
' cell, open lookup dialogs on Home or double-click, toggle the row delete flag, and re-check,
' redisplay and re-total a row when a cell is left or validated. Grid rows are zero-based but
' gudtMeisai is read and written at row + 1. fncShowMaster leaves the next cell key in
' mstrNextFocus, and the next mrsMEISAI_EnterEdit applies it once and clears it.
Option Strict Off
Option Explicit On
Imports GrapeCity.Win.MultiRow
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Imports GrapeCity.Win.BaseGrid
Imports GrapeCity.Win.MultiRow.RowHeaderArea
Imports GrapeCity.Win.ElTabelle.DateTimeCol

Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

#Region "コンボボックス関連処理"
    ''' <summary>
    ''' The combo's SelectedIndex is used directly as a row index into gdtbSIIRE, so the item order
    ''' must match the table's row order. If fncGetSiireInfo returns False for the chosen code, the
    ''' name label shows "未登録" and the total label is blanked.
    ''' </summary>
    Private Sub cboSiire_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSiire.SelectionChangeCommitted

        txtSiire.Text = gdtbSIIRE.Rows(cboSiire.SelectedIndex)("CD").ToString
        lblSiireNM.Text = gdtbSIIRE.Rows(cboSiire.SelectedIndex)("NM").ToString
        '20151003 仕入先別軽減税対応 Start -----------------------------------------------------------------------------
        If fncGetSiireInfo(fncCheck_CInt(txtSiire.Text)) = False Then
            lblSiireNM.Text = "未登録"
            lblSOUGAKU.Text = ""
        End If
        '20151003 End --------------------------------------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Widens the combo by the name label's width while the list is open; cboTanto_DropDownClosed
    ''' subtracts the same width, so the two must stay paired or the width drifts on every open.
    ''' </summary>
    Private Sub cboTanto_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTanto.DropDown
        cboTanto.Width = cboTanto.Width + lblTantoNM.Width
    End Sub

    Private Sub cboTanto_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTanto.DropDownClosed
        cboTanto.Width = cboTanto.Width - lblTantoNM.Width
        ' After the list closes, input moves straight on to the remarks box.
        txtBiko.Focus()

    End Sub

    ''' <summary>
    ''' As with the supplier combo, SelectedIndex indexes gdtbTANTO rows directly, so the combo
    ''' items and table rows must share one order.
    ''' </summary>
    Private Sub cboTanto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboTanto.SelectionChangeCommitted

        txtTanto.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex)("CD").ToString
        lblTantoNM.Text = gdtbTANTO.Rows(cboTanto.SelectedIndex)("NM").ToString

    End Sub
#End Region


#Region "日付検索時のカレンダー表示処理"
    ''' <summary>
    ''' 【処理説明】
    ''' 日付欄のダブルクリック時、カレンダーを表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtSDate_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSDate.DoubleClick
        ' Focus moves to the end date only when the calendar form's mblnOutFlag is set after
        ' subShowCalendar returns; otherwise it stays here.
        subShowCalendar(sender)
        If mFrmMCalender.mblnOutFlag Then
            txtDDate.Focus()
        End If
    End Sub
    ''' <summary>
    ''' 【処理説明】
    ''' ラベルクリック時、カレンダーを表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblSDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblSDate.Click

        ' The label's own sender would be the label, so the date text box is passed explicitly.
        subShowCalendar(txtSDate)
        If mFrmMCalender.mblnOutFlag Then
            txtDDate.Focus()
        End If
    End Sub
    ''' <summary>
    ''' 【処理説明】
    ''' 日付欄にてHomeキー押下時、カレンダーを表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtSDate_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSDate.KeyDown

        ' Only Home opens the calendar; every other key passes through untouched.
        If e.KeyCode = Keys.Home Then
            subShowCalendar(sender)
            If mFrmMCalender.mblnOutFlag Then
                txtDDate.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' 【処理説明】
    ''' 日付欄のダブルクリック時、カレンダーを表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtDDate_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDDate.DoubleClick
        ' Same pattern as the start date, but a result moves focus on to txtDenp.
        subShowCalendar(sender)
        If mFrmMCalender.mblnOutFlag Then
            txtDenp.Focus()
        End If
    End Sub
    ''' <summary>
    ''' 【処理説明】
    ''' ラベルクリック時、カレンダーを表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub lblDDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblDDate.Click

        ' Passes txtDDate because sender here is the label.
        subShowCalendar(txtDDate)
        If mFrmMCalender.mblnOutFlag Then
            txtDenp.Focus()
        End If
    End Sub
    ''' <summary>
    ''' 【処理説明】
    ''' 日付欄にてHomeキー押下時、カレンダーを表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtDDate_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDDate.KeyDown

        If e.KeyCode = Keys.Home Then
            subShowCalendar(sender)
            If mFrmMCalender.mblnOutFlag Then
                txtDenp.Focus()
            End If
        End If
    End Sub
#End Region

#Region "mrsMEISAI_詳細部のイベント"

    ''' <summary>
    ''' 【処理説明】
    ''' チェックボックスのチェックを操作した時に、sheet内に計算している項目を再計算する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mrsMEISAI_CellNotify(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MCellNotifyEventArgs) Handles mrsMEISAI.CellNotify

        ' Zero-based grid row; the matching gudtMeisai entry is ii + 1, so row 0 maps to
        ' gudtMeisai(1).
        Dim ii As Integer = Me.mrsMEISAI.ActiveMRowIndex

        Select Case e.Name
            Case CellNotifyEvents.ButtonClick           'ｺﾒﾝﾄボタンを押した時の編集処理
                ' The ButtonClick notice is acted on only when the active cell's editor is a
                ' ButtonEditor. The dialog starts with the row's stored CM1 and CM2, and they are
                ' written back only when it closes with Yes; any other result leaves them
                ' unchanged.
                If (TypeOf mrsMEISAI.ActiveCell.Editor Is ButtonEditor) Then
                    Dim frmCM As New frmCM(gdtbCM)
                    frmCM.txtCM1.Text = gudtMeisai(ii + 1).intCM1.ToString
                    frmCM.txtCM2.Text = gudtMeisai(ii + 1).intCM2.ToString
                    frmCM.ShowDialog()
                    If frmCM.DialogResult = Windows.Forms.DialogResult.Yes Then
                        gudtMeisai(ii + 1).intCM1 = fncCheck_CInt(frmCM.txtCM1.Text)
                        gudtMeisai(ii + 1).intCM2 = fncCheck_CInt(frmCM.txtCM2.Text)
                    End If
                End If
            ' The check is toggled here by hand: a cell value of 0 becomes 1 and any other value
            ' becomes 0. The same value goes into gudtMeisai(ii + 1).intchkDelete so the cell and
            ' the array agree before subTotal_Mrs recalculates.
            Case CellNotifyEvents.CheckBoxClick         'データの取消のチェックがクリックされた時の処理
                '2014/01/14 軽減税対応 start
                If CType(mrsMEISAI.Item(ii, "chkDelete").Value, Integer) = 0 Then
                    'チェックされていない状態だったら。
                    mrsMEISAI.Item(ii, "chkDelete").Value = 1
                    gudtMeisai(ii + 1).intchkDelete = 1
                Else
                    'チェックされている状態だったら。
                    mrsMEISAI.Item(ii, "chkDelete").Value = 0
                    gudtMeisai(ii + 1).intchkDelete = 0
                End If
                subTotal_Mrs(True)
                '2014/01/14 軽減税対応 end
        End Select
    End Sub

    ''' <summary>
    ''' 【処理説明】
    ''' 各セルにフォーカスが来ている時に、下枠にコメントフィールドにコメントを表示する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mrsMEISAI_EnterEdit(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MEnterEditEventArgs) Handles mrsMEISAI.EnterEdit
        ' Cleared each time editing starts; mrsMEISAI_Validated sets it to True when a row fails
        ' its check.
        mblnFlgMrsNG = False
        ' A pending target from fncShowMaster redirects the active cell before the message is
        ' chosen, and is cleared so the redirect happens only once.
        If mstrNextFocus <> "" Then
            mrsMEISAI.ActiveCellKey = mstrNextFocus
            mstrNextFocus = ""
        End If

        ' Chooses guidance text from the active cell key after any redirect; a key not listed here
        ' leaves the previous message in CntFP.mcntFPstrMsg.
        Select Case mrsMEISAI.ActiveCellKey

            'CM
            Case "CM"
                CntFP.mcntFPstrMsg = "タグのコメント文を登録します。"

                'マスタ---------------------------------------------------------------------------------------
                'JAN
            Case "JAN"
                CntFP.mcntFPstrMsg = "商品コードを入力して下さい。" & _
                                     "入力しない場合は自動付番されます。"
                'ブランド
            Case "MAKER"
                CntFP.mcntFPstrMsg = "ブランドコードを入力して下さい。" & _
                                    " Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ でブランド一覧"

                '品番
            Case "HINBAN"
                CntFP.mcntFPstrMsg = "品番コードを入力して下さい。" & _
                                     " Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で同一品番の一覧"
                '部門
            Case "BUMON"
                CntFP.mcntFPstrMsg = "部門コードを入力して下さい。" & _
                                    " Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で部門一覧"
                '商品名称
            Case "JAN_NM"
                CntFP.mcntFPstrMsg = "商品名を入力して下さい。"
                'カラー
            Case "COLOR"
                ' When colour names are typed, fncShowMaster also skips its colour lookup, so this
                ' message and that lookup stay in step.
                If gblnColorNameType Then
                    CntFP.mcntFPstrMsg = "カラー名称を入力して下さい。"
                Else
                    CntFP.mcntFPstrMsg = "カラー番号を入力するか、shift ＋ ↑ ↓で 選択"
                End If
                'サイズ
            Case "SIZE"
                If gblnSizeNameType Then
                    CntFP.mcntFPstrMsg = "サイズ名称を入力して下さい。"
                Else
                    CntFP.mcntFPstrMsg = "サイズ番号を入力するか、shift ＋ ↑ ↓で 選択"
                End If
            Case "TEIKA"
                CntFP.mcntFPstrMsg = "定価を入力して下さい。"
                'データ----------------------------------
            Case "KOSU"
                CntFP.mcntFPstrMsg = "数量を入力して下さい。"
                '原単価
            Case "DKIN"
                CntFP.mcntFPstrMsg = "税抜の原単価を確認、入力して下さい。"

            Case "UKIN"
                CntFP.mcntFPstrMsg = "税抜の売単価を確認、入力して下さい。"
            Case "UKINS"
                CntFP.mcntFPstrMsg = "税込の売単価を確認、入力して下さい。"


            Case "KISETU"
                CntFP.mcntFPstrMsg = "季節コードを入力して下さい。" & _
                   " Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で一覧"

            Case "TAG"
                CntFP.mcntFPstrMsg = "タグ種別コードを入力して下さい。" & _
                  " Homeｷｰ 又は ﾀﾞﾌﾞﾙｸﾘｯｸ で一覧"

            Case "MAISU"
                CntFP.mcntFPstrMsg = "タグの印刷枚数を確認、入力して下さい。"

            Case "chkDelete"

                ' In new mode a checked row is not registered; in other modes it is deleted, so
                ' the wording differs.
                If genmMode = modMT0322.処理Mode.新規 Then
                    CntFP.mcntFPstrMsg = "この行を取り消す（登録しない）場合、チェックして下さい"

                Else
                    CntFP.mcntFPstrMsg = "この行を削除する場合、チェックして下さい"
                End If

        End Select
        ' Runs after the Select because it uses the message just stored in CntFP.mcntFPstrMsg.
        CntFP.cntsubFP_Disp(5)

    End Sub

    Private Sub mrsMEISAI_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mrsMEISAI.KeyDown

        ' A negative index means no active row, so no key is handled.
        If mrsMEISAI.ActiveMRowIndex < 0 Then Exit Sub

        ' The arrow keys have empty cases and do nothing here, so only Home reaches the lookup.
        Select Case e.KeyCode
            Case Keys.Left
            Case Keys.Right
            Case Keys.Up
            Case Keys.Down
            Case Keys.Home

                ' Home is marked handled only when fncShowMaster returns 0 or more; its -1 lets
                ' the grid treat the key normally.
                If fncShowMaster(False) > -1 Then
                    e.Handled = True
                End If

        End Select
    End Sub

    Private Sub mrsMEISAI_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mrsMEISAI.DoubleClick
        ' Passing True makes fncShowMaster accept the click only when the stored mouse X lies
        ' inside the active column's bounds.
        fncShowMaster(True)
    End Sub

    ''' <summary>
    ''' 【処理説明】
    ''' HomeKey又はDoubleClickを行うと、それぞれの欄に対応付けられているマスタを取得する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function fncShowMaster(ByVal blnDoubleClick As Boolean) As Integer
        ' Returns -1 when the grid has no rows, the key has no lookup, a double-click falls
        ' outside the column, names are typed for colour or size, or a JAN check fails. Otherwise
        ' it returns 0 or the lookup result.
        Dim intDispRow As Integer
        Dim intIDTyp As Integer
        fncShowMaster = -1

        If mrsMEISAI.MaxMRows > 0 Then

            Select Case mrsMEISAI.ActiveCellKey
                Case "JAN"
                    ' The JAN column is tested against the MAKER column's bounds with the left
                    ' edge moved 38 left. With X1 = 200 and X2 = 300, clicks at X 162 to 300 are
                    ' accepted.
                    If blnDoubleClick AndAlso ((mintPosX1_mrsMAKER - 38) > mintMouseX Or _
                            mintMouseX > mintPosX2_mrsMAKER) Then
                        Exit Function
                    End If
                    With gFrmSyohn_Get
                        .mintInKaisya = gintIni会社
                        ' The shop code comes from txtTenpo but is replaced by 0 when
                        ' gintSyohnTenpoLock is 1.
                        .mintInTenpo = fncCheck_CInt(txtTenpo.Text)
                        If gintSyohnTenpoLock = 1 Then
                            .mintInTenpo = 0
                        End If
                        .mblnInColorNameType = gblnColorNameType
                        .mblnInSizeNameType = gblnSizeNameType
                        .mbln初期表示 = False
                        '---------------------- ADD START 13.05.14
                        If gblnMultiSelect = True Then
                            ' Multi-select is offered only when gblnMultiSelect is on and the
                            ' active row is the last one: with MaxMRows = 5, only row index 4
                            ' qualifies.
                            If mrsMEISAI.ActiveMRowIndex = (mrsMEISAI.MaxMRows - 1) Then
                                .mblnMultiSelect = True
                            Else
                                .mblnMultiSelect = False
                            End If
                        Else
                            .mblnMultiSelect = False
                        End If
                        '---------------------- ADD END
                        .ShowDialog()
                        Me.Refresh()
                        ' A multi-select result is added as new grid rows through subAdd_MrsGrid;
                        ' a single result goes into the active cell. Either way focus moves to
                        ' KOSU.
                        If .mblnOutFlag Then
                            '---------------------- ADD START 13.05.14
                            If .mblnMultiSelect = True Then
                                Call subAdd_MrsGrid(gFrmSyohn_Get.mlstOutCD)
                            Else
                                mrsMEISAI.ActiveCell.Text = .mlngOutCD.ToString()
                            End If
                            '---------------------- ADD END
                            mstrNextFocus = "KOSU"
                            Me.mrsMEISAI.Focus()
                            mrsMEISAI.ActiveCellKey = mstrNextFocus
                        End If
                    End With
                    ' The JAN case returns 0 even when the dialog gave no result, so Home is
                    ' always marked handled here.
                    Return 0

                Case "MAKER"
                    If blnDoubleClick AndAlso (mintPosX1_mrsMAKER > mintMouseX Or _
                            mintMouseX > mintPosX2_mrsMAKER) Then
                        Exit Function
                    End If
                    ' MAKER only sets the lookup type and next cell; the lookup itself runs in the
                    ' shared code after the Select.
                    intIDTyp = 9
                    mstrNextFocus = "HINBAN"

                Case "HINBAN"
                    Dim strSQL As String
                    Dim dtTmp As DataTable
                    Dim lngJAN As Long
                    Dim lngBrandCD As Integer
                    Dim lngSelIndex As Integer

                    If blnDoubleClick AndAlso (mintPosX1_mrsHINBAN > mintMouseX Or _
                               mintMouseX > mintPosX2_mrsHINBAN) Then
                        Exit Function
                    End If

                    ' The product number is trimmed and paired with the row's stored brand code
                    ' from gudtMeisai to build the JAN query.
                    Dim strHinban As String = Trim(mrsMEISAI.ActiveCell.Text)
                    lngBrandCD = gudtMeisai(mrsMEISAI.ActiveMRowIndex + 1).intMAKER
                    ' The row is captured before any dialog and used for every write below.
                    lngSelIndex = mrsMEISAI.ActiveMRowIndex

                    strSQL = MakeSQLJanList(strHinban, lngBrandCD)
                    dtTmp = New DataTable
                    lngJAN = 0
                    intDispRow = gobjHACY.FncSQL_DataTable_EXEC(strSQL, dtTmp)
                    ' One matching row gives its JAN directly; several open frmJanList to choose
                    ' one; none leaves lngJAN at 0.
                    If intDispRow = 1 Then
                        lngJAN = CLng(dtTmp.Rows(0)("JAN"))
                    Else
                        If intDispRow > 1 Then
                            Dim 新ＣＤSel As New frmJanList(strHinban, dtTmp)
                            新ＣＤSel.ShowDialog()
                            Me.Refresh()
                            ' Only a positive selection is used; anything else leaves lngJAN at 0.
                            If 0 < 新ＣＤSel.glngSelectedJan Then
                                lngJAN = 新ＣＤSel.glngSelectedJan
                            End If
                        End If
                    End If

                    ' This default stands when no JAN was found and becomes KOSU only after the
                    ' JAN is accepted.
                    mstrNextFocus = "BUMON"

                    If 0 < lngJAN Then
                        mrsMEISAI.Item(lngSelIndex, "JAN").Value = lngJAN

                        ' fncCell_JAN returns an empty string on success. The supplier-mismatch
                        ' message exits silently; any other text is shown as a warning unless
                        ' mblnChk_Cancel is set. Both exits return -1 and leave mstrNextFocus as
                        ' BUMON, which the next EnterEdit then applies.
                        Dim strChk As String = fncCell_JAN(lngSelIndex, lngJAN)
                        If strChk = gstrMsg仕入先不一致 Then
                            Exit Function
                        ElseIf strChk <> "" Then
                            If mblnChk_Cancel = False Then
                                MessageBox.Show(strChk, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            End If

                            Exit Function
                        End If

                        ' Runs only after the JAN passed its check, so the row is redisplayed and
                        ' re-totalled with accepted data.
                        subDisp_MeisaiArray(lngSelIndex)

                        subTotal_Mrs(True)                 '2014/01/14 軽減税対応

                        ' An orange row becomes green-yellow and its error flag is reset to 0 once
                        ' a JAN is accepted; rows of other colours are left alone.
                        If mrsMEISAI.MRows(lngSelIndex).BackColor = Color.Orange Then
                            mrsMEISAI.MRows(lngSelIndex).BackColor = Color.GreenYellow
                            gudtMeisai(lngSelIndex + 1).intERR = 0
                        End If

                        mstrNextFocus = "KOSU"
                    End If
                    Me.mrsMEISAI.Focus()
                    mrsMEISAI.ActiveCellKey = mstrNextFocus
                    Return 0

                Case "BUMON"
                    If blnDoubleClick AndAlso (mintPosX1_mrsBUMON > mintMouseX Or _
                            mintMouseX > mintPosX2_mrsBUMON) Then
                        Exit Function
                    End If
                    intIDTyp = 5
                    mstrNextFocus = "COLOR"

                ' When colour names are typed there is no code lookup, so the function returns -1
                ' and Home goes to the grid.
                Case "COLOR"
                    'ユーザー設定で「名称入力を する」が選択された時
                    If gblnColorNameType Then
                        Exit Function
                    End If
                    If blnDoubleClick AndAlso (mintPosX1_mrsCOLOR > mintMouseX Or _
                            mintMouseX > mintPosX2_mrsCOLOR) Then
                        Exit Function
                    End If
                    intIDTyp = 138
                    mstrNextFocus = "SIZE"

                ' Same rule for sizes under gblnSizeNameType.
                Case "SIZE"
                    'ユーザー設定で「名称入力を する」が選択された時
                    If gblnSizeNameType Then
                        Exit Function
                    End If
                    If blnDoubleClick AndAlso (mintPosX1_mrsSIZE > mintMouseX Or _
                            mintMouseX > mintPosX2_mrsSIZE) Then
                        Exit Function
                    End If
                    intIDTyp = 136
                    mstrNextFocus = "TEIKA"

                Case "KISETU"
                    If blnDoubleClick AndAlso (mintPosX1_mrsKISETU > mintMouseX Or _
                            mintMouseX > mintPosX2_mrsKISETU) Then
                        Exit Function
                    End If
                    intIDTyp = 133
                    mstrNextFocus = "TAG"

                Case "TAG"
                    If blnDoubleClick AndAlso (mintPosX1_mrsTAG > mintMouseX Or _
                            mintMouseX > mintPosX2_mrsTAG) Then
                        Exit Function
                    End If
                    ' The label dialog does not use mstrNextFocus; a positive result is written to
                    ' the cell and TabRight moves to the next cell.
                    frmLabelList.ShowDialog()
                    Me.Refresh()

                    If 0 < frmLabelList.gintOutLabel Then
                        mrsMEISAI.ActiveCell.Text = frmLabelList.gintOutLabel.ToString

                        'ショートカットキーに対応するコマンドを実行します。
                        Call mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.TabRight)
                    End If

                    ' Returns the dialog's value itself, so any value of 0 or more makes the
                    ' KeyDown handler mark Home as handled.
                    Return frmLabelList.gintOutLabel

                Case Else
                    Exit Function
            End Select


            '----成功したらセット----
            intDispRow = fnc検索ByMasterGet(intIDTyp, Nothing)

            ' Shared path for MAKER, BUMON, COLOR, SIZE and KISETU: fnc検索ByMasterGet runs with the
            ' type set above. A result above -1 is written as text and focus moves to
            ' mstrNextFocus. On -1 the cell is unchanged, but mstrNextFocus stays set for the next
            ' EnterEdit.
            If -1 < intDispRow Then
                mrsMEISAI.ActiveCell.Text = intDispRow.ToString
                Me.mrsMEISAI.Focus()
                mrsMEISAI.ActiveCellKey = mstrNextFocus
            End If

            Return intDispRow

        End If

    End Function


    ''' <summary>
    ''' セル選択を外された時、仕入数量を合計する処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mrsMEISAI_LeaveCell(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MLeaveCellEventArgs) Handles mrsMEISAI.LeaveCell
        Dim intRow As Integer
        Dim intRtn As Integer
        Dim blnFlg_Erase As Boolean

        intRow = mrsMEISAI.ActiveMRowIndex

        blnFlg_Erase = False

        ' Only a move to the right keeps blnFlg_Erase False.
        If e.MoveStatus <> MoveStatus.RightMove Then
            blnFlg_Erase = True                         'ＯＫボタンをクリックしてセルの移動がキャンセルされた場合は、フォーカス移動
        End If


        ' fncCheckSet_MrsValue must return exactly 0 for the row to be redisplayed and
        ' re-totalled. Any other value cancels leaving the cell, and a return of 1 also moves
        ' focus to txtGoukei.
        intRtn = fncCheckSet_MrsValue(sender, blnFlg_Erase)

        If intRtn = 0 Then
            subDisp_MeisaiArray(intRow)
            subTotal_Mrs(True)                 '2014/01/14 軽減税対応
        Else
            e.Cancel = True
            If intRtn = 1 Then
                txtGoukei.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' 各セルの値を変更した時に、適切な値が入っているかを確認する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mrsMEISAI_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles mrsMEISAI.Validated
        ' Unlike mrsMEISAI_LeaveCell, validation always passes True and accepts any result of 0 or
        ' more as success.
        Dim blnFlg_Erase As Boolean = True

        Dim intRow As Integer = mrsMEISAI.ActiveMRowIndex
        If intRow < 0 Then Exit Sub

        If fncCheckSet_MrsValue(sender, blnFlg_Erase) >= 0 Then
            subDisp_MeisaiArray(intRow)
            '2014/01/14 軽減税対応 start
            subTotal_Mrs(True)
            '2014/01/14 軽減税対応 end
        Else
            ' On failure, focus returns to the grid and mblnFlgMrsNG is set only when the row is
            ' not the last one. A failing last row changes nothing here.
            If intRow < (mrsMEISAI.MaxMRows - 1) Then           '移動先が未入力の詳細行の時
                Me.mrsMEISAI.Focus()
                mblnFlgMrsNG = True
            End If
        End If
    End Sub
#End Region
End Class
