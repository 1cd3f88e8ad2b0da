' Builds the purchase slip data for this form from the grid rows held in gudtMeisai, and provides
' the row checks used while the grid is edited. gudtMeisai is 1-based while mrsMEISAI grid rows
' are 0-based, so grid row r always maps to element r+1. fncMake仕入Data writes the header key into
' gobjSITZ.mudtKey and prepares every row: it assigns missing JAN codes, calls SetUpdateHacyuInfo
' for order links and collects bundle rows. It then hands the finished arrays to gobjSITZ.mudtM
' and mudtMB. fncCell_JAN checks an entered product code against the product and department
' masters, then fills the row through subSet_MeisaiArray. The remaining helpers find duplicate 品番
' rows, find tag rows without a label, and build a product query.
Option Strict Off
Option Explicit On
Imports System.Data.OracleClient
Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

#Region " Member Variables "
    'メンバー

#End Region

#Region " 行追加・行削除 時処理 "

    ''' <summary>
    ''' Returns the value of the last fncAdd仕入バラ call, which is 0 if no bundle row was processed. It
    ''' returns -1 when a new JAN cannot be obtained; that return happens before gobjSITZ.mudtM and
    ''' mudtMB are replaced. If fncAdd仕入バラ returns a negative value, the loop stops there, but the
    ''' arrays are still copied and that negative value is returned.
    ''' </summary>
    Private Function fncMake仕入Data(ByVal enmMode As 処理Mode) As Integer
        Dim strAns As String
        Dim strErr1 As String

        Dim intKUBN As Integer

        Dim intIndex As Integer, ii As Integer
        Dim intRowCount As Integer = 0 '行数変更した数を返す
        Dim lst As New List(Of clsSITZ.ClsSITZ.Data_M)
        Dim intTENPO As Integer

        ' SelectedIndex is 0-based, so 1 is added. Indexes above 2 are then shifted by 8: for
        ' example, selected index 3 gives 4 and then 12.
        intKUBN = Me.cboKUBUN.SelectedIndex + 1
        intTENPO = fncCheck_CInt(Me.txtTenpo.Text)

        '売上があり、値が入っていなければ セットする
        subTotal_Mrs(True)

        With gudtGoukei
            .intITAK = IIf(chkItaku.Checked, 1, 0)
            .intDENPR = IIf(chkPrint.Checked, 1, 0)
            ' This test uses the form-wide genmMode. The parameter enmMode only controls the
            ' intCYOUAI reset below.
            If genmMode = 処理Mode.新規 Then
                .decSKEI = 0
                .lngTEGATA = 0
                .intTEDATE = 0
                .decTESURYO = 0
                .lngZAN = 0
            End If
            .strMEMO = Me.txtBiko.Text.TrimEnd
        End With

        If 2 < intKUBN Then
            intKUBN = intKUBN + 8
        End If

        With gobjSITZ
            .mudtKey.intS_DATE = fncCheck_CInt(txtSDate.Text)
            .mudtKey.intTENPO = intTENPO
            .mudtKey.intKUBN = intKUBN
            .mudtKey.intSIIRE = fncCheck_CInt(txtSiire.Text)
            .mudtKey.intDDATE = fncCheck_CInt(txtDDate.Text)
            .mudtKey.intDENP = fncCheck_CInt(txtDenp.Text)

            If enmMode = 処理Mode.新規 Then
                .mudtKey.intCYOUAI = 0 '初めて登録の場合
            End If

            ' Visits grid rows 0 to MaxMRows-2, which are elements 1 to MaxMRows-1. The last grid
            ' row is not processed.
            For intIndex = 0 To mrsMEISAI.MaxMRows - 2
                ii = intIndex + 1
                If gblnColorNameType = False AndAlso gudtMeisai(ii).intCOLONO = 0 Then
                    gudtMeisai(ii).strCOLONAME = ""
                End If

                If gblnSizeNameType = False AndAlso gudtMeisai(ii).intSIZENO = 0 Then
                    gudtMeisai(ii).strSIZENAME = ""
                End If

                gudtMeisai(ii).intJAN_Flag = 0  '商品情報更新しないで値をSITZ変数に保持する。
                ' A JAN of 0 means the row has no product code yet. fncGetNewJAN reports failure
                ' with 0, or with -2 when the label serial reset fails. Either case aborts the
                ' whole build with -1.
                If gudtMeisai(ii).lngJAN = 0 Then
                    'JANの自動発番用ロジック。
                    gudtMeisai(ii).lngJAN = fncGetNewJAN()
                    gudtMeisai(ii).intJAN_Flag = 2  '作成した商品明細を追加する。
                    If gintTagNDATE = 2 Then
                        gudtMeisai(ii).intNDATE = fncCheck_CInt(txtSDate.Text)
                    End If
                    If gudtMeisai(ii).lngJAN = 0 Then
                        strAns = "商品コードの自動取得に失敗しました。"
                        MessageBox.Show(strAns, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (-1)
                    ElseIf gudtMeisai(ii).lngJAN = -2 Then
                        strErr1 = "ラベル連番の再設定に失敗しました。"
                        MessageBox.Show(strErr1, "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Return (-1)
                    End If
                Else
                    ' Rows that already have a JAN get flag 1 only when gblnSyohnFlag is off;
                    ' otherwise the flag stays 0.
                    If gblnSyohnFlag = False Then gudtMeisai(ii).intJAN_Flag = 1
                End If

                ' Order-link data must be refreshed before the row's totals and flags are
                ' rewritten below. The index passed is 1-based.
                Call SetUpdateHacyuInfo(intIndex + 1)

                ' Only rows whose product is a set (intMKUBN 1, copied from mintSETKUB), that are
                ' not deleted and that have no error are expanded into lst.
                If gudtMeisai(ii).intMKUBN = 1 AndAlso gudtMeisai(ii).intchkDelete = 0 AndAlso gudtMeisai(ii).intERR = 0 Then
                    intRowCount = fncAdd仕入バラ(gudtMeisai(intIndex + 1), lst, intTENPO)
                    If intRowCount < 0 Then Exit For
                End If

                gudtMeisai(ii).lngTANTO = fncCheck_CInt(txtTanto.Text)
                gudtMeisai(ii).intITAK = gudtGoukei.intITAK

                '商品マスタより
                gudtMeisai(ii).intSIRTAX = gudtMeisai(ii).intTAXKUBN
                gudtMeisai(ii).decKKEI = gudtMeisai(ii).decDKEI
                gudtMeisai(ii).decKKEIS = gudtMeisai(ii).decDKEIS
                ' A tax-inclusive row (intTAXKUBN 1) takes its net total from the tax-inclusive
                ' sum. Any other row takes it from the tax-exclusive sum.
                If gudtMeisai(ii).intTAXKUBN = 1 Then
                    '税込 設定
                    gudtMeisai(ii).decKKEIN = gudtMeisai(ii).decKKEIS
                Else
                    '税抜 設定
                    gudtMeisai(ii).decKKEIN = gudtMeisai(ii).decKKEI
                End If
                gudtMeisai(ii).decPKEIN = 0
                ' CType from Decimal to Integer rounds to the nearest even integer, so 12.5
                ' becomes 12 and 13.5 becomes 14.
                gudtMeisai(ii).intGENKA = CType(gudtMeisai(ii).decDKIN, Integer)
                gudtMeisai(ii).strNAME = fncTrimByteSize(gudtMeisai(ii).strNAME, 30)

                ' The maker name is stored in strHINKUBNNM and cut to 20 bytes, just as the
                ' product name is cut to 30 bytes.
                gudtMeisai(ii).strHINKUBNNM = fncGetNM_MyTable(gdtbMAKER, gudtMeisai(ii).intMAKER)
                gudtMeisai(ii).strHINKUBNNM = fncTrimByteSize(gudtMeisai(ii).strHINKUBNNM, 20)
                gudtMeisai(ii).strKISETUNM = fncGetNM_MyTable(gdtb季節, gudtMeisai(ii).intKISETU)

                gudtMeisai(ii).strBUMONNM = fncGetNM_MyTable(gdtbBUMON, gudtMeisai(ii).intBUMON)

                'ランダムタグ専用の仮対応
                If gintTagNDATE = 1 Then
                    gudtMeisai(ii).intNDATE = fncCheck_CInt(txtDDate.Text)
                End If

                'タグとラベル準備
                gudtMeisai(ii).intTAG_Flag = 0
                ' Tag output is flagged (2) only when both the tag count and the label number are
                ' positive. A slip being deleted, or a row marked deleted, clears the flag again.
                If 0 < gudtMeisai(ii).decTAGKOSU And 0 < gudtMeisai(ii).intLABELNO Then gudtMeisai(ii).intTAG_Flag = 2

                If genmMode = 処理Mode.削除 Or gudtMeisai(ii).intchkDelete = 1 Then
                    gudtMeisai(ii).intTAG_Flag = 0
                End If

                ' intGYO 0 marks a row that has not been saved yet. Its "_Old" comparison values
                ' are zeroed so nothing from an earlier row carries over.
                If gudtMeisai(ii).intGYO = 0 Then
                    gudtMeisai(ii).intZKOSIN = 0
                    gudtMeisai(ii).lngJan_Old = 0
                    gudtMeisai(ii).decZKOSU_Old = 0
                    gudtMeisai(ii).decZDKEI_Old = 0
                    gudtMeisai(ii).decZUKEI_Old = 0
                End If

                gudtMeisai(ii).intALL_DKIN_Chg = 0
                gudtMeisai(ii).intHINBAN_Flag = 0
                If gudtMeisai(ii).strHINBAN <> "" Then gudtMeisai(ii).intHINBAN_Flag = 2 'hinban画面確認用(SITZ_m)

            Next
        End With

        '行数だけの配列定義
        ReDim gobjSITZ.mudtM(gudtMeisai.Length)
        ' mudtMB is sized lst.Count+1 and filled from index 1, which keeps element 0 unused as in
        ' the other 1-based arrays. For example, three bundle rows give mudtMB(0..3) with the data
        ' in 1..3.
        ReDim gobjSITZ.mudtMB(lst.Count)

        ' Arrays are reference types, so gobjSITZ.mudtM and gudtMeisai now name the same array.
        ' The ReDim above is therefore replaced, and later edits through either name are seen by
        ' both.
        gobjSITZ.mudtM = gudtMeisai
        lst.CopyTo(gobjSITZ.mudtMB, 1)
        Return (intRowCount)

    End Function

    ''' <summary>
    ''' 発注データ関連の更新情報をセット
    ''' </summary>
    ''' <param name="intIndex"></param>
    ''' <remarks></remarks>
    Private Sub SetUpdateHacyuInfo(ByVal intIndex As Integer)

        ' gudtIniValue holds the row's values as first loaded. decNowSIIRE is the quantity this
        ' slip had already received against the order.
        Dim decNowSiire As Decimal = gudtIniValue(intIndex).decNowSIIRE
        Dim dec残件数 As Decimal
        With gudtMeisai(intIndex)
            ' Exits when either the order slip number or the order line is 0. intHDenp is then
            ' cleared, so the row counts as not linked to an order.
            If Not 0 <> .intHDenp Or Not 0 <> .intHGyo Then
                .intHDenp = 0
                Exit Sub
            End If
            ' For a new slip, the received total is the previous total plus this row's quantity.
            ' For example, with 10 ordered, 6 already received and 4 on this row, the remainder is
            ' 4, and 4 ≤ 4 sets the completion date to the slip date.
            If genmMode = 処理Mode.新規 Then
                .intHSIDate = gobjSITZ.mudtKey.intS_DATE
                .intHSIKosu = .decKOSU + decNowSiire
                .intHSIDenp = fncCheck_CInt(txtDenp.Text)

                dec残件数 = gudtIniValue(intIndex).decH_KOSU - decNowSiire

                If dec残件数 <= .decKOSU Then
                    .intHSIENDDate = .intHSIDate
                End If
            Else
                .intHSIDate = 0
                .intHSIDenp = 0

                ' When editing or deleting, the order line is read again, with kubun fixed at 1,
                ' to get its current received quantity.
                gobjHACY.mintKaisya = gintIni会社
                gobjHACY.mudtKey.intKAISYA = gintIni会社
                gobjHACY.mudtKey.intS_DATE = .intHSDate
                gobjHACY.mudtKey.intDENP = .intHDenp
                gobjHACY.mudtKey.intTENPO = .intHTenpo
                gobjHACY.mudtKey.intKUBN = 1
                gobjHACY.mudtKey.intSIIRE = .intHSiire
                If gobjHACY.FncHACYU_DATA_Get(.intHGyo) Then

                    ' The link is kept only when a line was read and its JAN matches this row.
                    ' Otherwise intHDenp is cleared.
                    If 0 < gobjHACY.mintM_Raed_Max AndAlso .lngJAN = gobjHACY.mudtM(1).lngJAN Then
                        .intHTenpo = gobjHACY.mudtKey.intTENPO
                        .intHSiire = gobjHACY.mudtKey.intSIIRE
                        ' Deleting removes this slip's earlier quantity from the order. Editing
                        ' swaps the old quantity for the new one: for example, 8 received with 3
                        ' from this slip, edited to 5, gives 8-3+5=10.
                        If .intchkDelete = 1 Or genmMode = 処理Mode.削除 Then
                            .intHSIKosu = gobjHACY.mudtM(1).decSIKOSU
                            .intHSIKosu = .intHSIKosu - CInt(decNowSiire)
                        Else
                            .intHSIKosu = gobjHACY.mudtM(1).decSIKOSU - decNowSiire + .decKOSU
                        End If
                        ' Once received reaches or passes the ordered quantity, the slip date
                        ' becomes the completion date; otherwise the date is cleared.
                        If gobjHACY.mudtM(1).decKOSU <= .intHSIKosu Then
                            .intHSIENDDate = gobjSITZ.mudtKey.intS_DATE
                        Else
                            .intHSIENDDate = 0
                        End If
                    Else
                        .intHDenp = 0
                    End If
                Else
                    .intHDenp = 0
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Re-checks rows marked with error 99999999 that are not deleted. A positive JAN must exist in
    ''' the product master with DELDATE 0, while a JAN of 0 skips that check. The department must
    ''' also exist. A row that passes has its error cleared and its grid row (element index minus 1)
    ''' painted GreenYellow.
    ''' </summary>
    Private Sub subCheckUpdateMeisaiErr()
        Dim blnChk As Boolean
        Dim intIndex As Integer
        Dim intTENPO As Integer

        intTENPO = fncCheck_CInt(txtTenpo.Text)

        ReDim gobjSYOHN.mudtSYOHN(0)
        ReDim gobjBumon.mudtBUMON(0)

        ' The master objects are reused for each lookup, so their single element 0 is reloaded on
        ' every pass.
        For intIndex = 1 To mrsMEISAI.MaxMRows - 1
            With gudtMeisai(intIndex)

                If .intERR = 99999999 And .intchkDelete = 0 Then        ' 新規時
                    If 0 < .lngJAN Then
                        gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
                        gobjSYOHN.mudtSYOHN(0).mintTENPO = intTENPO
                        gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN
                        blnChk = gobjSYOHN.fnc商品_get()
                        If blnChk = True Then
                            If Not 0 = gobjSYOHN.mudtSYOHN(0).mintDELDATE Then
                                '削除されています
                                blnChk = False
                            End If
                        End If
                    Else
                        blnChk = True
                    End If

                    If blnChk = True Then
                        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                        gobjBumon.mudtBUMON(0).mintCD = .intBUMON
                        blnChk = gobjBumon.fnc部門_get()       ' 部門マスターデータ取得SELECT
                        If blnChk = True Then
                            .intERR = 0
                            mrsMEISAI.MRows(intIndex - 1).BackColor = Color.GreenYellow
                        End If
                    End If
                End If

            End With
        Next
    End Sub

    ''' <summary>
    ''' Returns the 0-based grid row of the first other row that is not deleted and has the same 品番,
    ''' or -1 if there is none. intIn_MRow is the 0-based row to skip. The comparison is exact, so
    ''' an empty 品番 matches other empty ones.
    ''' </summary>
    Private Function fncCheckSameHINBAN(ByVal strHINBAN As String _
                                        , ByVal intIn_MRow As Integer) As Integer
        '品番が同一であればチェック
        Dim intIndex As Integer
        Dim ii As Integer

        For intIndex = 0 To mrsMEISAI.MaxMRows - 2
            ii = intIndex + 1
            With gudtMeisai(ii)
                If .intchkDelete = 0 AndAlso _
                    intIn_MRow <> intIndex AndAlso _
                    strHINBAN = .strHINBAN Then
                    Return (intIndex)

                End If
            End With
        Next

        Return (-1)

    End Function

    ''' <summary>
    ''' Unlike fncCheckSameHINBAN, this returns a 1-based array index, and only rows before
    ''' intCheckGyo are searched.
    ''' </summary>
    Private Function fncCheckSameHINBAN2(ByVal strHINBAN As String _
                                        , ByVal intCheckGyo As Integer) As Integer
        '品番が同一であればチェック
        Dim intIndex As Integer

        ' When intCheckGyo is 1 or less, the loop does not run and -1 is returned.
        For intIndex = 1 To intCheckGyo - 1
            With gudtMeisai(intIndex)
                '新規品番でcheckGyoより前に存在した場合
                If strHINBAN = .strHINBAN AndAlso
                    .intchkDelete = 0 Then
                    Return (intIndex)

                End If
            End With
        Next

        Return (-1)

    End Function

    ''' <summary>
    ''' Searches gobjSITZ.mudtM, as set by fncMake仕入Data, for an earlier row that is not deleted and
    ''' matches on 品番, colour name, size name and all four prices. It returns that row's JAN, or -1
    ''' if there is none; intCheckIndex is 1-based.
    ''' </summary>
    Private Function fncGetJanCheckSameDataSITZ(ByVal intCheckIndex As Integer) As Long
        '品番が同一であればチェック
        Dim intIndex As Integer
        Dim udtTarget As clsSITZ.ClsSITZ.Data_M

        udtTarget = gobjSITZ.mudtM(intCheckIndex)
        For intIndex = 1 To intCheckIndex - 1
            With gobjSITZ.mudtM(intIndex)
                '新規品番でcheckGyoより前に存在した場合
                If .strHINBAN = udtTarget.strHINBAN AndAlso _
                    .strCOLONAME = udtTarget.strCOLONAME AndAlso _
                    .strSIZENAME = udtTarget.strSIZENAME AndAlso _
                    .decUKIN = udtTarget.decUKIN AndAlso _
                    .decUKINS = udtTarget.decUKINS AndAlso _
                    .decDKIN = udtTarget.decDKIN AndAlso _
                    .decDKINS = udtTarget.decDKINS AndAlso _
                    .intchkDelete = 0 Then

                    Return (.lngJAN)

                End If
            End With
        Next

        Return (-1)

    End Function

    ''' <summary>
    ''' Returns the 1-based index of the first row that is not deleted and has a tag count but no
    ''' label number, or 0 if there is none. 0 is safe as the "none" value because indexes start at
    ''' 1.
    ''' </summary>
    Private Function CheckTagValue() As Integer
        Dim intGYO As Integer
        Dim intIndex As Integer

        '発注残からの発注時にタグ発行数量で入っている場合。入力行が0であればエラーとする
        For intIndex = 0 To mrsMEISAI.MaxMRows - 2
            intGYO = intIndex + 1
            If gudtMeisai(intGYO).intLABELNO = 0 AndAlso
                0 < gudtMeisai(intGYO).decTAGKOSU AndAlso
                gudtMeisai(intGYO).intchkDelete = 0 Then

                Return (intGYO)
            End If
        Next
        Return 0
    End Function

    'マウスクリック時の位置を取得する処理
    Private Sub mrsMEISAI_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mrsMEISAI.MouseDown
        ' Only the X position is kept; other code reads it through mintMouseX.
        Me.mintMouseX = e.X
    End Sub

    ''' <summary>
    ''' Returns an empty string when the code is accepted; otherwise it returns the message to show.
    ''' intJAN_Flag is set to 2 before any check, so it stays 2 even when the code is rejected.
    ''' </summary>
    Private Function fncCell_JAN(ByVal intMRow As Integer _
                                 , ByVal lngJAN As Long) As String

        Dim intTENPO As Integer
        Dim intZeikbn As Integer
        Dim strMsg As String

        strMsg = ""

        intTENPO = fncCheck_CInt(txtTenpo.Text)

        gudtMeisai(intMRow + 1).intJAN_Flag = 2

        ReDim gobjSYOHN.mudtSYOHN(0)
        With gobjSYOHN
            .mudtSYOHN(0).mintKAISYA = gintIni会社
            .mudtSYOHN(0).mintTENPO = intTENPO
            .mudtSYOHN(0).mlngCD = lngJAN
            ' The empty Then branch means a product that exists and has DELDATE 0 passes. A
            ' missing or deleted product returns the "not registered" message.
            If .fnc商品_get() And Not 0 <> .mudtSYOHN(0).mintDELDATE Then
            Else
                Return (gstrMsg商品未登録)
            End If

            Dim intSiireFlag As Integer
            ' A supplier mismatch counts only when mblnChk_Cancel is off. The user is asked only
            ' when gblnDiffSiire is on, with No as the default, and answering No rejects the code.
            ' When gblnDiffSiire is off, a mismatch passes without a prompt.
            If .mudtSYOHN(0).mintSIIRE = fncCheck_CInt(Me.txtSiire.Text) OrElse Me.mblnChk_Cancel Then
                intSiireFlag = 0
            Else
                intSiireFlag = 1
            End If

            If intSiireFlag = 1 And gblnDiffSiire AndAlso
               DialogResult.No = MessageBox.Show(gstrMsg仕入先不一致, "確認", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) Then
                Return (gstrMsg仕入先不一致)
            End If

            ' The consignment checkbox must agree with the product's mintITAK, in both directions.
            If chkItaku.Checked AndAlso
               0 = .mudtSYOHN(0).mintITAK Then
                Return ("委託商品ではありません。 登録出来ません。")
            End If
            If chkItaku.Checked = False AndAlso
                .mudtSYOHN(0).mintITAK = 1 Then
                Return ("委託商品です。 登録出来ません。")
            End If

            If .mudtSYOHN(0).mintSETKUB = 1 Then
                strMsg = fncCheck_Bara(intTENPO, lngJAN)
                If Not strMsg = "" Then Return (strMsg)
            End If
        End With

        With gobjBumon
            ReDim gobjBumon.mudtBUMON(0)
            gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
            gobjBumon.mudtBUMON(0).mintCD = gobjSYOHN.mudtSYOHN(0).mintBUMON
            If Not gobjBumon.fnc部門_get() Then
                Return (gstrMsg部門未登録)
            End If
            ' A product tax code of 9 takes the department's code instead. When lblSOUGAKU shows
            ' text, every code except 2 becomes 1. For example, product code 0 with a total shown
            ' becomes 1. Only 0, 1 and 2 are then accepted.
            If gobjSYOHN.mudtSYOHN(0).mintSIRTAX = 9 Then
                intZeikbn = gobjBumon.mudtBUMON(0).mintSIRTAX
            Else
                intZeikbn = gobjSYOHN.mudtSYOHN(0).mintSIRTAX
            End If
            If Not lblSOUGAKU.Text.Trim() = "" And Not intZeikbn = 2 Then
                intZeikbn = 1
            End If

            Select Case intZeikbn
                Case 0
                Case 1, 2
                Case Else
                    Return (gstrMsg税区分不正)
            End Select
            ' The resolved code is written back so that subSet_MeisaiArray copies it into both
            ' intTAXKUBN and intSIRTAX.
            gobjSYOHN.mudtSYOHN(0).mintSIRTAX = intZeikbn

            gobjSYOHN.mudtSYOHN(0).mintPBAISU = gobjBumon.mudtBUMON(0).mintPBAISU ' Add 99.9.20 for 端数処理チェック

            Call subSet_MeisaiArray(intMRow, gobjSYOHN.mudtSYOHN(0))
            Call EnableMRow(intMRow, False)
        End With

        Return ("")

    End Function

    ''' <summary>
    ''' 商品マスタデータより明細配列の設定
    ''' </summary>
    ''' <param name="intMRow"></param>
    ''' <param name="udtSYOHN"></param>
    ''' <remarks></remarks>
    Private Sub subSet_MeisaiArray(ByVal intMRow As Integer _
                                   , ByVal udtSYOHN As clsSYOHN.mclsSYOHN.Data)
        ' intMRow is the 0-based grid row; the data goes to element intMRow+1.
        Dim intIndex As Integer

        intIndex = intMRow + 1

        gudtMeisai(intIndex).intLine = intMRow + 1
        gudtMeisai(intIndex).intMKUBN = udtSYOHN.mintSETKUB

        gudtMeisai(intIndex).intBGYO = 0
        gudtMeisai(intIndex).lngTANTO = fncCheck_CInt(txtTanto.Text)

        ' Master情報より
        gudtMeisai(intIndex).intMAKER = udtSYOHN.mintMAKER
        gudtMeisai(intIndex).intBUMON = udtSYOHN.mintBUMON     'パート用
        gudtMeisai(intIndex).lngJAN = udtSYOHN.mlngCD
        ' Special-sale and quantity-update flags are reset only for rows not yet saved, so saved
        ' rows keep them.
        If gudtMeisai(intIndex).intGYO = 0 Then
            gudtMeisai(intIndex).intTOKUBAI = 0                    ' Add 99.8.20 for 特売欄　追加
            gudtMeisai(intIndex).intZKOSIN = 0
        End If

        gudtMeisai(intIndex).intHAHOU = gint発注方法
        gudtMeisai(intIndex).intITAK = udtSYOHN.mintITAK
        gudtMeisai(intIndex).intTAXKUBN = udtSYOHN.mintSIRTAX        ' 税区分
        gudtMeisai(intIndex).intPBAISU = udtSYOHN.mintPBAISU ' 端数処理

        gudtMeisai(intIndex).decDKIN = udtSYOHN.mdecDKIN
        gudtMeisai(intIndex).decDKINS = udtSYOHN.mdecDKINS
        gudtMeisai(intIndex).decUKIN = udtSYOHN.mdecUKIN
        gudtMeisai(intIndex).decUKINS = udtSYOHN.mdecUKINS
        gudtMeisai(intIndex).strHINBAN = udtSYOHN.mstrHINBAN
        gudtMeisai(intIndex).intCOLONO = udtSYOHN.mintCOLONO
        gudtMeisai(intIndex).intSIZENO = udtSYOHN.mintSIZENO
        gudtMeisai(intIndex).intKISETU = udtSYOHN.mintKISETU

        ' The K totals are copied from the row's current D totals; they are not recalculated from
        ' the new prices.
        gudtMeisai(intIndex).decKKEI = gudtMeisai(intIndex).decDKEI         ' 税抜計
        gudtMeisai(intIndex).decKKEIS = gudtMeisai(intIndex).decDKEIS       ' 税込計
        gudtMeisai(intIndex).decKKEIN = gudtMeisai(intIndex).decDKEIN       ' 純計
        gudtMeisai(intIndex).decPKEIN = 0                                   ' 利益計

        gudtMeisai(intIndex).intKIKAKCD1 = udtSYOHN.mintKIKAKCD1
        gudtMeisai(intIndex).intKIKAKCD2 = udtSYOHN.mintKIKAKCD2
        gudtMeisai(intIndex).intKIKAKCD3 = udtSYOHN.mintKIKAKCD3
        gudtMeisai(intIndex).intKIKAKCD4 = udtSYOHN.mintKIKAKCD4
        gudtMeisai(intIndex).intKIKAKCD5 = udtSYOHN.mintKIKAKCD5
        gudtMeisai(intIndex).intKIKAKCD6 = udtSYOHN.mintKIKAKCD6
        gudtMeisai(intIndex).intHINKUBN1 = udtSYOHN.mintHINKUBN1
        gudtMeisai(intIndex).intHINKUBN2 = udtSYOHN.mintHINKUBN2
        gudtMeisai(intIndex).intGENKA = udtSYOHN.mintGENKA                  ' 原価表示

        gudtMeisai(intIndex).intPRES = udtSYOHN.mintPRES

        gudtMeisai(intIndex).intMGyo = 0
        gudtMeisai(intIndex).intJAN_Flag = 1 'Gridに表示する行である
        '商品名のセット
        gudtMeisai(intIndex).strNAME = udtSYOHN.mstrNM
        ' The consignment mark is put in front of the name only when the box is checked and the
        ' mark is not empty.
        If chkItaku.Checked And gstr委託印 <> "" Then
            gudtMeisai(intIndex).strNAME = gstr委託印 & udtSYOHN.mstrNM
        End If
        gudtMeisai(intIndex).strCOLONAME = udtSYOHN.mstrCOLOR
        gudtMeisai(intIndex).strSIZENAME = udtSYOHN.mstrSSIZE
        gudtMeisai(intIndex).strKISETUNM = fncGetNM_MyTable(gdtb季節, udtSYOHN.mintKISETU)

        gudtMeisai(intIndex).intSIRTAX = udtSYOHN.mintSIRTAX
        If gintTagNDATE = 2 Then gudtMeisai(intIndex).intNDATE = udtSYOHN.mintSSDATE
        gudtMeisai(intIndex).decTAGTEIKA = udtSYOHN.mdecTEIKA
        gudtMeisai(intIndex).decTEIKA = udtSYOHN.mdecTEIKA


    End Sub

    ''' <summary>
    ''' Lists the JAN codes, prices, colours and sizes of products that are not deleted and share
    ''' this 品番, maker and supplier, ordered by DKIN ascending. NVL replaces nulls with 0 or a
    ''' space. The store filter uses the entered store when gintSyohnTenpoLock is 0; otherwise it
    ''' uses store 0.
    ''' </summary>
    Private Function MakeSQLJanList(ByVal strHinban As String, ByVal intMaker As Integer) As String
        Dim strSQL As String = ""

        strSQL = " select "
        strSQL += "   NVL(A.CD      ,0  ) as JAN   "
        strSQL += "  ,NVL(A.DKIN    ,0  ) as DKIN  "
        strSQL += "  ,NVL(A.UKIN    ,0  ) as UKIN  "
        strSQL += "  ,NVL(A.TEIKA   ,0  ) as TEIKA "
        strSQL += "  ,NVL(A.COLOR   ,' ') as COLOR "
        strSQL += "  ,NVL(A.SSIZE   ,' ') as SSIZE "
        strSQL += " from SYOHN A "
        strSQL += " where "
        strSQL += "       A.KAISYA  = " & gintIni会社
        strSQL += "   and A.DELDATE = 0 "

        If gintSyohnTenpoLock = 0 Then
            strSQL += "   and A.TENPO   = " & fncCheck_CInt(txtTenpo.Text).ToString()
        Else
            strSQL += "   and A.TENPO   = 0"
        End If

        ' Single quotes in the 品番 are doubled so the value stays one SQL literal. The numeric
        ' values are added as plain digits.
        strSQL += "   and A.HINBAN = '" & Replace(strHinban, "'", "''") & "'"
        strSQL += "   and A.MAKER = " & intMaker.ToString()
        strSQL += "   and A.SIIRE = " & fncCheck_CInt(txtSiire.Text).ToString()
        strSQL += " order by DKIN"

        Return strSQL

    End Function

#End Region

End Class
