' Loads an existing purchase slip or an order slip into this form's detail grid, and validates the
' grid rows before they are used. A search dialog or the key fields typed on the form fill the key
' of gobjSITZ (purchase) or gobjHACY (order). A count-and-read call fetches the slip, and a
' display routine copies its detail records into gudtMeisai, fills the header controls and redraws
' the grid. gudtMeisai is shared state with a one-based row convention: grid row r maps to
' gudtMeisai(r + 1), and several methods ReDim it before writing. mudtReadKey keeps the key of the
' slip last shown so ChangeKeyValue can detect later header edits.
Option Strict Off
Option Explicit On

Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Looks up the product master for a part number on grid row intMRow and copies its department,
    ''' tax, name and price fields into gudtMeisai(intMRow + 1). Returns 1 when a row is found, 0
    ''' when none matches, and -1 when the query throws; on 0 or -1 the row is left as it was.
    ''' </summary>
    Public Function CheckHinban(ByVal strHinban As String _
                                , ByVal intMRow As Integer _
                             ) As Integer

        Dim intFnc As Integer = 0    '0:無し 1:有り
        Dim strSQL As String = ""
        Dim selMyCommand As OracleClient.OracleCommand
        Dim selMyDataReader As OracleClient.OracleDataReader = Nothing
        selMyCommand = New OracleClient.OracleCommand()

        strSQL = " select "
        ' NVL turns null columns into 0 or a blank, so the assignments into numeric and string
        ' fields of gudtMeisai never receive DBNull.
        strSQL = strSQL & "   NVL(A.CD      ,0  ) as JAN   "
        strSQL = strSQL & "  ,NVL(A.NM      ,' ') as NM    "
        strSQL = strSQL & "  ,NVL(A.BUMON   ,0  ) as BUMON "
        strSQL = strSQL & "  ,NVL(A.SIRTAX  ,0  ) as SIRTAX"
        strSQL = strSQL & "  ,NVL(A.DKIN    ,0  ) as DKIN  "
        strSQL = strSQL & "  ,NVL(A.DKINS   ,0  ) as DKINS "
        strSQL = strSQL & "  ,NVL(A.UKIN    ,0  ) as UKIN  "
        strSQL = strSQL & "  ,NVL(A.UKINS   ,0  ) as UKINS "
        strSQL = strSQL & "  ,NVL(A.TEIKA   ,0  ) as TEIKA "
        strSQL = strSQL & " from SYOHN A "

        strSQL = strSQL & " where "
        strSQL = strSQL & "       A.KAISYA  = " & gintIni会社
        strSQL = strSQL & "   and A.DELDATE = 0 "

        ' With gintSyohnTenpoLock = 0 the match is on the store typed in txtTenpo; otherwise only
        ' store 0 rows match. This branch must stay in step with the one that adds the TENPO
        ' parameter below, or the parameter count will not fit the SQL.
        If gintSyohnTenpoLock = 0 Then
            strSQL = strSQL & "   and A.TENPO   = :TENPO"
        Else
            strSQL = strSQL & "   and A.TENPO   = 0"
        End If

        strSQL = strSQL & "   and A.HINBAN = :HINBAN"
        ' The maker is read from the same gudtMeisai element that receives the result, so that
        ' element must already hold the row's maker before this call.
        strSQL = strSQL & "   and A.MAKER = " & gudtMeisai(intMRow + 1).intMAKER.ToString
        strSQL = strSQL & "   and A.SIIRE = :SIIRE"

        ' Newest SETDATE then KOSTIME first; only the first row is read below, so when several
        ' master rows match, the most recent one wins.
        strSQL = strSQL & " order by SETDATE desc, KOSTIME desc"

        Try
            With selMyCommand
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
                If gintSyohnTenpoLock = 0 Then
                    .Parameters.AddWithValue("TENPO", txtTenpo.Text)
                End If
                ' A Nothing part number is sent as an empty string.
                .Parameters.AddWithValue("HINBAN", If(strHinban, ""))
                .Parameters.AddWithValue("SIIRE", txtSiire.Text)
                selMyDataReader = .ExecuteReader()
            End With
            If selMyDataReader.Read = True Then
                intFnc = 1
                With gudtMeisai(intMRow + 1)
                    .intBUMON = selMyDataReader("BUMON")
                    .intTAXKUBN = selMyDataReader("SIRTAX")
                    .strNAME = selMyDataReader("NM").ToString
                    .decDKIN = selMyDataReader("DKIN")
                    .decDKINS = selMyDataReader("DKINS")
                    .decUKIN = selMyDataReader("UKIN")
                    .decUKINS = selMyDataReader("UKINS")
                    .decTEIKA = selMyDataReader("TEIKA")
                End With
            End If
        Catch ex As Exception

            ' The SQL text is logged and -1 is returned; the caller must treat -1 separately from
            ' 0 (not found).
            Call gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
            intFnc = -1
        Finally
            ' The reader is closed in Finally so a failed Read or a bad field cast still releases
            ' it.
            If Not selMyDataReader Is Nothing Then
                If selMyDataReader.IsClosed = False Then
                    selMyDataReader.Close()
                End If
            End If
        End Try

        Return intFnc
    End Function


    ''' <summary>
    ''' Rejects a comma or apostrophe in the part number, name, color or size of each row, and
    ''' replaces Nothing in those fields with an empty string as a side effect. Returns the first
    ''' offending row number after showing a message, or 0 when every row passes.
    ''' </summary>
    Private Function CheckErrChar() As Integer

        Dim strCheck() As Char = {","c, "'"c}
        Dim intRow As Integer
        Dim strMsg As String = ""
        Dim intMrow As Integer


        ' intMrow runs 0 to MaxMRows - 2, so the array rows checked are 1 to MaxMRows - 1. For
        ' example, MaxMRows = 4 checks rows 1, 2 and 3.
        For intMrow = 0 To mrsMEISAI.MaxMRows - 2

            intRow = intMrow + 1


            If gudtMeisai(intRow).strHINBAN Is Nothing Then
                gudtMeisai(intRow).strHINBAN = ""
            Else
                If gudtMeisai(intRow).strHINBAN.IndexOfAny(strCheck) > -1 Then
                    strMsg = intRow.ToString & "行目の［ 品番 ］に使用出来ない文字（ , や ' ）が含まれています。　処理を中止します。"
                    MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return intRow
                End If
            End If

            If gudtMeisai(intRow).strNAME Is Nothing Then
                gudtMeisai(intRow).strNAME = ""
            Else
                If gudtMeisai(intRow).strNAME.IndexOfAny(strCheck) > -1 Then
                    strMsg = intRow.ToString & "行目の［ 商品名称 ］に使用出来ない文字（ , や ' ）が含まれています。　処理を中止します。"
                    MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return intRow
                End If
            End If

            If gudtMeisai(intRow).strCOLONAME Is Nothing Then
                gudtMeisai(intRow).strCOLONAME = ""
            Else
                If gudtMeisai(intRow).strCOLONAME.IndexOfAny(strCheck) > -1 Then
                    strMsg = intRow.ToString & "行目の［ カラー ］に使用出来ない文字（ , や ' ）が含まれています。　処理を中止します。"
                    MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return intRow
                End If
            End If

            If gudtMeisai(intRow).strSIZENAME Is Nothing Then
                gudtMeisai(intRow).strSIZENAME = ""
            Else
                If gudtMeisai(intRow).strSIZENAME.IndexOfAny(strCheck) > -1 Then
                    strMsg = intRow.ToString & "行目の［ サイズ ］に使用出来ない文字（ , や ' ）が含まれています。　処理を中止します。"
                    MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return intRow
                End If
            End If

        Next
        Return 0

    End Function


    ''' <summary>
    ''' Appends one grid row per code in lstJan at the current input row, filling each through
    ''' fncCell_JAN and subDisp_MeisaiArray, and grows MaxMRows by one per accepted code.
    ''' </summary>
    Private Sub subAdd_MrsGrid(ByVal lstJan As List(Of Long))

        Dim intRow As Integer
        Dim lngJan As Long
        Dim strMsg As String = ""
        ' Remembers the input row before any additions so the cursor can return there at the end.
        Dim intLastRow As Integer = mrsMEISAI.MaxMRows - 1

        ' Both arrays grow ahead of the loop by the list count plus 5, so gudtMeisai(intRow + 1)
        ' stays in range for every added row. For example, MaxMRows = 3 with 2 codes gives an
        ' upper bound of 10.
        ReDim Preserve gudtMeisai(mrsMEISAI.MaxMRows + lstJan.Count + 5)
        ReDim Preserve gudtIniValue(mrsMEISAI.MaxMRows + lstJan.Count + 5)

        For Each lngJan In lstJan

            ' Recomputed on each pass because MaxMRows grows at the end of the loop, so each code
            ' lands in the next row.
            intRow = mrsMEISAI.MaxMRows - 1

            ' Stops at gintMAX仕入伝票行 rows; codes after that are not added, while rows already added
            ' stay.
            If gintMAX仕入伝票行 <= intRow Then
                strMsg = "登録は最大 " & CStr(gintMAX仕入伝票行) & "行までです。  追加出来ません。"
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.ShiftTab)
                Exit For
            End If

            '行の挿入
            mrsMEISAI.RowHeaders(intRow, 0, 0).Caption = (intRow + 1).ToString
            ' Quantity defaults to 1 before fncCell_JAN fills the rest of the row.
            gudtMeisai(intRow + 1).decKOSU = 1

            strMsg = fncCell_JAN(intRow, lngJan)

            ' A non-empty result means fncCell_JAN rejected the code; the loop stops before
            ' MaxMRows is incremented, so that row is not counted as added.
            If strMsg <> "" Then

                strMsg = strMsg & " 商品ｺｰﾄﾞ：" & lngJan.ToString & vbNewLine & "   　　　　登録を中止します。"
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit For
            End If

            ' ***** グリッドへ表示 *****
            Call subDisp_MeisaiArray(intRow)
            mrsMEISAI.MaxMRows += 1

        Next

        ' The last row is marked "*" as the entry row after all additions.
        mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"

        ' The cursor returns to the row that was the input row before the additions, in column 4.
        mrsMEISAI.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(intLastRow, 4, 0)

    End Sub


    ''' <summary>
    ''' Returns False only when the store, supplier, processing date, slip date, category and slip
    ''' number in gobjSITZ.mudtKey all equal mudtReadKey; any single difference returns True. The
    ''' company and sequence fields are not compared.
    ''' </summary>
    Private Function ChangeKeyValue() As Boolean

        ChangeKeyValue = False

        If gobjSITZ.mudtKey.intTENPO = mudtReadKey.intTENPO Then
            If gobjSITZ.mudtKey.intSIIRE = mudtReadKey.intSIIRE Then
                If gobjSITZ.mudtKey.intS_DATE = mudtReadKey.intS_DATE Then
                    If gobjSITZ.mudtKey.intDDATE = mudtReadKey.intDDATE Then
                        If gobjSITZ.mudtKey.intKUBN = mudtReadKey.intKUBN Then
                            If gobjSITZ.mudtKey.intDENP = mudtReadKey.intDENP Then
                                Exit Function
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ChangeKeyValue = True

    End Function


    ''' <summary>
    ''' For each row not flagged deleted, checks that its product code exists in the master for the
    ''' form's store and is not deleted, then that its department exists. Returns the first failing
    ''' row number, or 0.
    ''' </summary>
    Private Function Check_JanBumon() As Integer

        Dim intRow As Integer
        Dim blnFind As Boolean
        Dim intTenpoNO As Integer

        ' ----- 店舗、仕入先 の確定 -----
        ' 商品マスター情報取得
        intTenpoNO = fncCheck_CInt(txtTenpo.Text)
        ' Each lookup works on element 0 only, which serves as both the key and the result slot
        ' for the get calls.
        ReDim gobjSYOHN.mudtSYOHN(0)
        ReDim gobjBumon.mudtBUMON(0)

        For intRow = 1 To mrsMEISAI.MaxMRows - 1

            With gudtMeisai(intRow)

                If .intchkDelete <> 0 Then Continue For
                ' A code of 0 or less skips the product lookup, and the row goes straight to the
                ' department check.
                If 0 >= .lngJAN Then
                    blnFind = True
                Else
                    gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
                    gobjSYOHN.mudtSYOHN(0).mintTENPO = intTenpoNO
                    gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN

                    blnFind = gobjSYOHN.fnc商品_get()

                    If blnFind = True Then
                        ' A master row with a nonzero DELDATE counts as not found.
                        If gobjSYOHN.mudtSYOHN(0).mintDELDATE <> 0 Then blnFind = False
                    End If
                End If

                If blnFind = True Then

                    gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                    gobjBumon.mudtBUMON(0).mintCD = .intBUMON
                    blnFind = gobjBumon.fnc部門_get

                End If
                If blnFind = False Then
                    Return intRow
                End If

            End With
        Next

        Return 0

    End Function


    ''' <summary>
    ''' Accepts the form's key only when exactly one purchase slip matches. It then reads the slip's
    ''' sequence and its data, in that order, into gobjSITZ; a negative, zero or multiple count
    ''' shows a message and returns False.
    ''' </summary>
    Private Function fncGet_1仕入伝票(ByVal blnFullKey As Boolean) As Boolean

        Dim blnWork As Boolean
        Dim strMsg As String = ""
        Dim intCount As Integer

        fncGet_1仕入伝票 = False

        intCount = fncGetDenpCount(blnFullKey)

        If intCount < 0 Then strMsg = "伝票番号のチェック エラー。"
        If intCount = 0 Then strMsg = "この仕入伝票はありません。"
        If intCount > 1 Then strMsg = "この仕入伝票は複数あります。  F11 検索 で選択して下さい。"

        If strMsg <> "" Then
            strMsg = strMsg & vbNewLine & "     処理を中止します"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' The data read is attempted only after the sequence read succeeds, since it relies on the
        ' key that the sequence read completes.
        blnWork = gobjSITZ.FncSITZ_SEQ_Get()
        If blnWork = True Then
            blnWork = gobjSITZ.FncSITZ_DATA_Get()
        End If

        Return blnWork
    End Function


    ''' <summary>
    ''' Copies the purchase slip held in gobjSITZ into gudtMeisai and the header controls, then
    ''' redraws the grid and totals. It locks key fields and places the cursor according to
    ''' genmMode.
    ''' </summary>
    Private Sub sub表示_1仕入伝票()

        gintReadMax = gobjSITZ.mintM_Raed_Max

        ' ReDim without Preserve discards any earlier rows; 5 spare elements are kept above the
        ' read count.
        ReDim gudtMeisai(gintReadMax + 5)
        ReDim gudtIniValue(gintReadMax + 5)

        ' Copying at index 0 keeps mudtM's element indices, so the one-based row convention
        ' carries over unchanged.
        gobjSITZ.mudtM.CopyTo(gudtMeisai, 0)

        With Me

            ' Inverse of the combo mapping used when building keys. For example, category 11 gives
            ' index 2, and category 2 gives index 1.
            If gobjSITZ.mudtKey.intKUBN >= 10 Then
                .cboKUBUN.SelectedIndex = gobjSITZ.mudtKey.intKUBN - 9
            Else
                .cboKUBUN.SelectedIndex = gobjSITZ.mudtKey.intKUBN - 1
            End If

            .chkItaku.Checked = CBool(gobjSITZ.mudtT.intITAK)
            .chkPrint.Checked = CBool(gobjSITZ.mudtT.intDENPR)

            .txtBiko.Text = gobjSITZ.mudtT.strMEMO
            ' Dates are held as eight-digit integers; the format inserts slashes after the fourth
            ' and sixth digits.
            .txtSDate.Text = Format(gobjSITZ.mudtKey.intS_DATE, "0000/00/00")
            .txtDDate.Text = Format(gobjSITZ.mudtKey.intDDATE, "0000/00/00")

            ' The person in charge is taken from the first detail row.
            .txtTanto.Text = gudtMeisai(1).lngTANTO.ToString
            .lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, gudtMeisai(1).lngTANTO)

            .txtSiire.Text = gobjSITZ.mudtKey.intSIIRE.ToString
            If fncGetSiireInfo(gobjSITZ.mudtKey.intSIIRE) = False Then
                .lblSiireNM.Text = "未登録"
                .lblSiireNM.BackColor = Color.Red
            End If

        End With

        subDisp_MrsGrid(gintReadMax, False)

        sub表示_合計項目(gobjSITZ.mudtT)

        subTotal_Mrs(False)

        '削除はキー変更不可
        If genmMode = 処理Mode.削除 _
            Or gblnUpdateHedda = False Then
            ' Deleting, or gblnUpdateHedda = False, locks the header fields that form the slip
            ' key.
            With Me
                .cboKUBUN.Enabled = False
                .txtTenpo.Enabled = False
                .cboTenpo.Enabled = False
                .txtSiire.Enabled = False
                .cboSiire.Enabled = False
                .txtSDate.Enabled = False
                .chkItaku.Enabled = False
            End With
        End If

        ' Stored only after display so ChangeKeyValue compares later edits against the slip
        ' actually shown.
        mudtReadKey = gobjSITZ.mudtKey

        Call sub処理区分Fkey設定(genmMode)

        'クリア    
        lblTDkei.ForeColor = Color.Black
        lblTDkei.Refresh()

        ' カーソルの設定
        If genmMode = 処理Mode.変更 Then

            ' 変更時は一番右下の位置にする
            mrsMEISAI.Focus()
            mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.CtrlEnd)
            mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.Enter)
        ElseIf genmMode = 処理Mode.削除 Then
            txtDDate.Enabled = False
            txtDenp.Enabled = False

            ' In delete mode, input stops at the function keys, with focus on F12 and a prompt to
            ' run the delete.
            CntFP.mcntFPstrMsg = " F12実行で、この伝票を削除します。"
            CntFP.cntsubFP_Disp(5)
            CntFP.cntsubFP_Focus(PF12)
        End If

    End Sub


    ''' <summary>
    ''' Returns True only when the dialog returns a selection that is not rejected below.
    ''' </summary>
    Private Function fnc検索_FrmDENP_GET(ByVal enmMode As 処理Mode _
                                        , ByRef intS_DATE As Integer _
                                      ) As Boolean

        Dim strMsg As String
        Dim strMsg2 As String
        Dim intKubun As Integer

        fnc検索_FrmDENP_GET = False

        ' Combo index to category: index 0 and 1 give 1 and 2, and higher indexes add 8, so index
        ' 2 gives 11.
        intKubun = Me.cboKUBUN.SelectedIndex + 1
        If intKubun > 2 Then intKubun += 8

        With mobjDENP_Get
            .mcnnMate = gobjCommDB.mcnnMate

            .gintInMode = 1                      ' 0:発注  1:仕入
            .gintInDenpNo = IIf(enmMode = 処理Mode.新規, 33, 37)
            .gintInIKaisya = gintIni会社
            .gintIn区分 = intKubun
            ' When gintS_DateMode is 0, no processing date is passed to the dialog.
            .gintIn処理日付 = IIf(gintS_DateMode = 0, 0, fncCheck_CInt(txtSDate.Text))
            .gintIn伝票日付 = 99999999
            .gintIn店舗 = fncCheck_CInt(txtTenpo.Text)
            .glngIn担当者 = 0
            .gintIn伝票番号 = 0
            .gintIn仕入先 = fncCheck_CInt(txtSiire.Text)
        End With

        mobjDENP_Get.ShowDialog()
        Me.Refresh()

        If mobjDENP_Get.gblnOutFlag = True Then

            With mobjDENP_Get

                ' In new mode, an order slip is picked, and only category 1 is accepted. Its
                ' store, supplier and number go to the form, and its processing date is returned
                ' through intS_DATE.
                If enmMode = 処理Mode.新規 Then
                    If .gintOut区分 <> 1 Then
                        strMsg = "発注伝票からの処理は 仕入(区分01）のみです。" & vbCrLf
                        strMsg = strMsg & "この発注伝票は処理対象外です。"
                        MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If

                    Me.txtTenpo.Text = .gintOut店舗.ToString
                    Me.txtSiire.Text = .gintOut仕入先.ToString
                    Me.txtH_Denp.Text = .gintOut伝票番号.ToString
                    intS_DATE = .gintOut処理日付

                Else        '訂正・削除

                    ' For correction or delete, categories 3 and 4 are refused. Otherwise the form
                    ' and gobjSITZ's full key, including the sequence, are filled from the chosen
                    ' slip.
                    If .gintOut区分 = 3 Or .gintOut区分 = 4 Then
                        strMsg2 = "値引（区分03）及び 売変（区分04）の伝票は参照出来ません。"
                        strMsg2 = strMsg2 & vbNewLine & "アプリケーション (MT0312) をご使用下さい。"
                        MessageBox.Show(strMsg2, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Function
                    End If

                    Me.txtTenpo.Text = .gintOut店舗.ToString
                    Me.txtSiire.Text = .gintOut仕入先.ToString
                    Me.txtDenp.Text = .gintOut伝票番号.ToString
                    Me.txtSDate.Text = Format(.gintOut処理日付, "0000/00/00")
                    Me.txtDDate.Text = Format(.gintOut伝票日付, "0000/00/00")

                    gobjSITZ.mintKaisya = gintIni会社
                    gobjSITZ.mudtKey.intKAISYA = gintIni会社
                    gobjSITZ.mudtKey.intS_DATE = .gintOut処理日付
                    gobjSITZ.mudtKey.intTENPO = .gintOut店舗
                    gobjSITZ.mudtKey.intKUBN = .gintOut区分
                    gobjSITZ.mudtKey.intSIIRE = .gintOut仕入先
                    gobjSITZ.mudtKey.intDDATE = .gintOut伝票日付
                    gobjSITZ.mudtKey.intDENP = .gintOut伝票番号
                    gobjSITZ.mudtKey.intSEQ = .gintOut連番
                End If

            End With

            fnc検索_FrmDENP_GET = True

        End If

    End Function


    ''' <summary>
    ''' Sets up gFrmMs_Get for one master, shows it modally, and returns the chosen code, or -1 when
    ''' nothing is chosen. A negative intMaster opens the master of its absolute value, but the
    ''' follow-up below matches the signed value, so -14 opens master 14 and then runs the
    ''' person-in-charge handling.
    ''' </summary>
    Private Function fnc検索ByMasterGet(ByVal intMaster As Integer _
                                        , Optional ByVal lblNM As Label = Nothing _
                                       ) As Long

        Dim lngCode As Long = -1

        With gFrmMs_Get
            ' Both condition sets are reset first because gFrmMs_Get is shared and keeps values
            ' from earlier calls.
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = False
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0

            If intMaster < 0 Then
                .mintInMaster = intMaster * -1
            Else
                .mintInMaster = intMaster
            End If

            .mintInKaisya = gintIni会社

            Select Case .mintInMaster

                Case 3  ' ***** 店舗コード *****
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "店舗:"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999

                Case 5   ' ***** 部門コード *****
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "部門:"
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999

                Case 8  ' ***** 仕入先 *****
                    .mblnInCond1_Flag = True
                    .mstrInCond1_Name = "仕入先:"
                    .mlngInCond1_From = 1
                    .mlngInCond1_To = 999999

                ' Codes 131, 133, 136 and 138 all open master 13 with a different sub number; only
                ' 131 also sets a range, 100 to 199.
                Case 131    '仕入区分（売上）
                    .mintInMaster = 13
                    .mintInMasterSub = 0

                    .mlngInCond1_From = 100
                    .mlngInCond1_To = 199
                    .mlngInCond2_From = 0
                    .mlngInCond2_To = 0

                Case 136    '仕入返品区分（通常）
                    .mintInMaster = 13
                    .mintInMasterSub = 6

                Case 133    '仕入区分（発注）
                    .mintInMaster = 13
                    .mintInMasterSub = 3

                Case 138    '伝票区分（H）
                    .mintInMaster = 13
                    .mintInMasterSub = 8

            End Select

            ' The dialog is made taller when condition rows are shown: 500 for one and 525 for
            ' two.
            If .mblnInCond1_Flag = True Then
                .Height = 500

                If .mblnInCond2_Flag = True Then
                    .Height = 525
                End If

            End If

        End With

        ' mblnChk_Cancel stays True only while the dialog is open.
        mblnChk_Cancel = True

        gFrmMs_Get.ShowDialog()

        mblnChk_Cancel = False

        With gFrmMs_Get

            If .mblnOutFlag = True Then

                Select Case intMaster
                    Case -14
                        Me.CntHP.mcntHP_NAME(8) = .mlngOutCD.ToString
                        Call subTANTO_Get(True)

                    ' These codes leave focus where it is; every other selected code moves focus
                    ' to the next control. Code 131 is not listed, so it moves focus.
                    Case 9, 5, 133, 136, 138
                    Case Else
                        '次のコントロールにフォーカスを移動
                        Call Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End Select

                lngCode = .mlngOutCD

                If lblNM Is Nothing = False Then
                    lblNM.Text = .mstrOutNM.TrimEnd
                End If

            End If

        End With

        Return lngCode
    End Function


    ''' <summary>
    ''' Builds gobjSITZ's key from the form and returns the count from FncSITZ_Check_SEQ. The
    ''' processing date is always 0, and the slip date is used only when blnFullKey is True. The key
    ''' it leaves in gobjSITZ is the one fncGet_1仕入伝票 reads with next.
    ''' </summary>
    Private Function fncGetDenpCount(ByVal blnFullKey As Boolean) As Integer

        Dim intKubun As Integer
        Dim intS_DATE As Integer
        Dim intD_DATE As Integer

        intKubun = Me.cboKUBUN.SelectedIndex + 1
        intS_DATE = fncCheck_CInt(Me.txtSDate.Text)
        intD_DATE = fncCheck_CInt(Me.txtDDate.Text)

        ' Same combo mapping as in the search dialog setup: index 2 and up becomes the index plus
        ' 9.
        If intKubun > 2 Then intKubun += 8

        gobjSITZ.mintKaisya = gintIni会社
        With gobjSITZ
            .mudtKey.intKAISYA = gintIni会社
            .mudtKey.intS_DATE = 0
            .mudtKey.intTENPO = fncCheck_CInt(Me.txtTenpo.Text)
            .mudtKey.intKUBN = intKubun
            .mudtKey.intSIIRE = fncCheck_CInt(Me.txtSiire.Text)
            .mudtKey.intDDATE = IIf(blnFullKey = True, intD_DATE, 0)
            .mudtKey.intDENP = fncCheck_CInt(Me.txtDenp.Text)
        End With

        Return gobjSITZ.FncSITZ_Check_SEQ

    End Function


    ''' <summary>
    ''' Reads an order slip of category 1 by its number into gobjHACY. When intS_DATE is 0, the
    ''' store and supplier are also 0, so only the number narrows the read. fncCheck同一発注日 must then
    ''' confirm that the read did not span more than one order. A successful read with no detail
    ''' rows is reported as not found.
    ''' </summary>
    Private Function fncGet_1発注伝票(ByVal intS_DATE As Integer) As Boolean

        Dim blnFnc As Boolean
        Dim intTenpo As Integer
        Dim intSiire As Integer

        Dim strMsg As String = ""

        fncGet_1発注伝票 = False

        intTenpo = fncCheck_CInt(Me.txtTenpo.Text)
        intSiire = fncCheck_CInt(Me.txtSiire.Text)

        gobjHACY.mintKaisya = gintIni会社
        With gobjHACY
            .mudtKey.intKAISYA = gintIni会社
            .mudtKey.intS_DATE = intS_DATE
            .mudtKey.intTENPO = IIf(intS_DATE = 0, 0, intTenpo)
            .mudtKey.intKUBN = 1
            .mudtKey.intSIIRE = IIf(intS_DATE = 0, 0, intSiire)
            .mudtKey.intDENP = fncCheck_CInt(Me.txtH_Denp.Text)
        End With

        blnFnc = gobjHACY.FncHACYU_DATA_Get(0)

        If blnFnc = True Then
            If intS_DATE = 0 Then
                If fncCheck同一発注日(gobjHACY) = False Then
                    strMsg = "この発注伝票番号は複数あります。" & vbCrLf
                    strMsg = strMsg & "    検索で選択して下さい。"
                    MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If

            If gobjHACY.mintM_Raed_Max <= 0 Then
                strMsg = "この発注伝票はありません。"
                strMsg = strMsg & vbCrLf & "    処理を中止します"
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        End If

        ' A failed read returns False without any message.
        Return blnFnc

    End Function


    ''' <summary>
    ''' Copies the order slip in gobjHACY into gudtMeisai and the header, then redraws the grid and
    ''' totals. It locks the key fields taken from the order, leaving the processing date for entry.
    ''' </summary>
    Private Sub subDisp_1発注伝票()

        Dim strMsg As String = ""

        gintReadMax = gobjHACY.mintM_Raed_Max

        Call subToMeisaiFromObjHacy(gobjHACY, gintReadMax)

        If fncGetSiireInfo(gobjHACY.mudtKey.intSIIRE) = False Then
            strMsg = "仕入先情報 なし"
        End If

        With Me
            .txtTenpo.Text = gobjHACY.mudtKey.intTENPO.ToString
            .lblTenpoNM.Text = fncGetNM_MyTable(gdtbTENPO, fncCheck_CInt(txtTenpo.Text))

            .lblTantoNM.Text = fncGetNM_MyTable(gdtbTANTO, gudtMeisai(1).lngTANTO)

            .txtTanto.Text = gudtMeisai(1).lngTANTO.ToString

            .txtH_Denp.Text = gobjHACY.mudtKey.intDENP.ToString
            .txtSiire.Text = gobjHACY.mudtKey.intSIIRE.ToString
            ' The memo and the consignment flag come from the first detail record of the order.
            .txtBiko.Text = gobjHACY.mudtM(1).strMEMO1
            .chkItaku.Checked = CBool(gobjHACY.mudtM(1).intITAK)
        End With

        Call subDisp_MrsGrid(gintReadMax, True)

        subTotal_Mrs(True)

        Call sub処理区分Fkey設定(genmMode)

        ' --- 入力可(不可) ---
        With Me
            .cboKUBUN.Enabled = False
            .txtH_Denp.Enabled = False
            .txtTenpo.Enabled = False
            .cboTenpo.Enabled = False
            .txtSiire.Enabled = False
            .cboSiire.Enabled = False
            .chkItaku.Enabled = False
        End With

        ' The grid cursor is sent Ctrl+End then Enter before focus moves to the processing date
        ' field.
        mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.CtrlEnd)
        mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.Enter)
        txtSDate.Focus()

    End Sub


End Class
