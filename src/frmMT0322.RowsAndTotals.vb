' Fills the detail grid mrsMEISAI from the 1-based gudtMeisai array and keeps the slip totals
' shown below it. Grid row n always maps to array element n+1, and the grid holds one trailing row
' beyond the loaded lines, which the totals loop skips. subDisp_MrsGrid loads a whole slip,
' calling SetTagInfo and a product-master lookup for each line that has a JAN. subDisp_MeisaiArray
' redraws a single row after recomputing its rounded line amounts. subTotal_Mrs sums the undeleted
' lines into gudtGoukei, derives the tax for txtTAX and then calls subTotal_ALL for the grand
' total, while sub表示_合計項目 paints totals straight from a stored total record.
Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

    '*******************************************************************************
    '処理内容　：明細配列の内容を明細行に設定する。
    '　引数　　：intMRow  = 設定する行
    '戻り値　　：なし
    '*******************************************************************************
    Private Sub subDisp_MeisaiArray(ByVal intMRow As Integer)

        ' Redraws grid row intMRow from gudtMeisai(intMRow + 1), but first recomputes that
        ' element's tax-adjusted unit prices and rounded line amounts, so the array record itself
        ' changes, not only the screen.
        Dim strNAME As String = ""
        Dim i As Integer

        i = intMRow + 1

        mrsMEISAI(intMRow, "JAN").Value = gudtMeisai(i).lngJAN
        mrsMEISAI(intMRow, "MAKER").Value = gudtMeisai(i).intMAKER
        mrsMEISAI(intMRow, "HINBAN").Value = gudtMeisai(i).strHINBAN
        mrsMEISAI(intMRow, "BUMON").Value = gudtMeisai(i).intBUMON
        mrsMEISAI(intMRow, "JAN_NM").Value = gudtMeisai(i).strNAME

        If gblnColorNameType = True Then
            mrsMEISAI(intMRow, "COLOR").Value = gudtMeisai(i).strCOLONAME
        Else
            ' When names are not stored on the line, the color name is looked up by number and
            ' shown as the number right-aligned to four characters, then " : " and the name; for
            ' example, 12 displays as "  12 : " followed by the name. The looked-up name is also
            ' written back to strCOLONAME.
            strNAME = fncGetNM_MyTable(gdtbColor, gudtMeisai(i).intCOLONO)
            mrsMEISAI(intMRow, "COLOR").Value = gudtMeisai(i).intCOLONO.ToString.PadLeft(4) & " : " & strNAME
            gudtMeisai(i).strCOLONAME = strNAME
        End If

        If gblnSizeNameType = True Then
            mrsMEISAI(intMRow, "SIZE").Value = gudtMeisai(i).strSIZENAME
        Else
            ' The size name follows the same pattern, and the looked-up name is cached in
            ' strSIZENAME.
            strNAME = fncGetNM_MyTable(gdtbSIZE, gudtMeisai(i).intSIZENO)
            mrsMEISAI(intMRow, "SIZE").Value = gudtMeisai(i).intSIZENO.ToString.PadLeft(4) & " : " & strNAME
            gudtMeisai(i).strSIZENAME = strNAME
        End If


        ' For intTAXKUBN 1, the N unit prices take the S-suffixed prices; for any other value they
        ' take the plain prices.
        If gudtMeisai(i).intTAXKUBN = 1 Then
            '税込での金額を求める。
            gudtMeisai(i).decDKINN = gudtMeisai(i).decDKINS
            gudtMeisai(i).decUKINN = gudtMeisai(i).decUKINS
        Else
            gudtMeisai(i).decDKINN = gudtMeisai(i).decDKIN
            gudtMeisai(i).decUKINN = gudtMeisai(i).decUKIN
        End If

        ' Each amount is unit price times quantity, rounded to 0 decimals using the mode in
        ' gint小数端数計算; for example, 333.5 × 3 = 1000.5 is rounded by that mode. subTotal_Mrs sums
        ' these stored amounts, so this recalculation must run before totals are refreshed.
        gudtMeisai(i).decDKEI = fncRound(gudtMeisai(i).decDKIN * gudtMeisai(i).decKOSU, 0, gint小数端数計算)
        gudtMeisai(i).decDKEIS = fncRound(gudtMeisai(i).decDKINS * gudtMeisai(i).decKOSU, 0, gint小数端数計算)
        gudtMeisai(i).decUKEI = fncRound(gudtMeisai(i).decUKIN * gudtMeisai(i).decKOSU, 0, gint小数端数計算)
        gudtMeisai(i).decUKEIS = fncRound(gudtMeisai(i).decUKINS * gudtMeisai(i).decKOSU, 0, gint小数端数計算)
        gudtMeisai(i).decDKEIN = fncRound(gudtMeisai(i).decDKINN * gudtMeisai(i).decKOSU, 0, gint小数端数計算)
        gudtMeisai(i).decUKEIN = fncRound(gudtMeisai(i).decUKINN * gudtMeisai(i).decKOSU, 0, gint小数端数計算)

        mrsMEISAI(intMRow, "TEIKA").Value = gudtMeisai(i).decTEIKA
        mrsMEISAI(intMRow, "KOSU").Value = gudtMeisai(i).decKOSU
        mrsMEISAI(intMRow, "DKIN").Value = gudtMeisai(i).decDKINN
        mrsMEISAI(intMRow, "DKEI").Value = gudtMeisai(i).decDKEIN
        ' The UKIN and UKEI columns show the plain values, while DKIN and DKEI above show the N
        ' values.
        mrsMEISAI(intMRow, "UKIN").Value = gudtMeisai(i).decUKIN
        mrsMEISAI(intMRow, "UKEI").Value = gudtMeisai(i).decUKEI
        mrsMEISAI(intMRow, "UKINS").Value = gudtMeisai(i).decUKINS

        mrsMEISAI(intMRow, "KISETU").Value = gudtMeisai(i).intKISETU
        mrsMEISAI(intMRow, "TAG").Value = gudtMeisai(i).intLABELNO
        mrsMEISAI(intMRow, "MAISU").Value = gudtMeisai(i).decTAGKOSU

        '掛け率を設定 2006/08/09
        If gudtMeisai(i).decUKINN <> 0 Then
            ' The rate is DKINN × 100 / UKINN; for example, 600 and 1000 give 60. When UKINN is 0,
            ' the cell keeps whatever it held before.
            mrsMEISAI(intMRow, "KAKERITU").Value = (gudtMeisai(i).decDKINN * 100) / gudtMeisai(i).decUKINN
        End If

    End Sub

    '************************************************************
    '処理内容　：タグ情報をセットする
    '引き渡し　：intIndex      =明細の添字
    '　　　　　：bln発注伝票   =True:発注伝票, False:仕入伝票
    '戻り値　　：True  =成功, False=失敗
    '************************************************************
    Private Function SetTagInfo(ByVal intIndex As Integer, ByVal bln発注伝票 As Boolean) As Boolean
        '伝票Noタグ作成、使用マスター情報取得

        '初期化
        gobjTag.mdecKOSU = 0                ' タグ件数の初期化
        ' Loads gobjTag with the key of either the order slip (gobjHACY) or the purchase slip
        ' (gobjSITZ) plus this line's intGYO, then lets FncTAG_KOSU_Check supply tag data.
        ' mdecKOSU and mintHDATE are reset first because both are read back after the check.
        gobjTag.mintHDATE = 0

        If bln発注伝票 Then
            With gobjTag
                .mintKAISYA = gobjHACY.mudtKey.intKAISYA
                .mintS_DATE = gobjHACY.mudtKey.intS_DATE
                .mintTENPO = gobjHACY.mudtKey.intTENPO
                .mintDENPNO = 33
                .mintKUBN = 1
                .mintSIIRE = gobjHACY.mudtKey.intSIIRE
                .mintDENP = gobjHACY.mudtKey.intDENP   'P_No
                ' For order slips the sequence key repeats the slip number, whereas the purchase
                ' branch takes intSEQ from its own key.
                .mintSEQ = .mintDENP
                ' intGYO must be read here before subDisp_MrsGrid clears it to 0 for order slips,
                ' so the call order there matters.
                .mintGYO = gudtMeisai(intIndex).intGYO  'P_No
                .mintMGYO = 0

            End With
        Else
            With gobjTag
                .mintKAISYA = gobjSITZ.mudtKey.intKAISYA
                .mintS_DATE = gobjSITZ.mudtKey.intS_DATE
                .mintTENPO = gobjSITZ.mudtKey.intTENPO
                .mintDENPNO = 36
                .mintKUBN = 1
                .mintSIIRE = gobjSITZ.mudtKey.intSIIRE
                .mintDENP = gobjSITZ.mudtKey.intDENP   'P_No
                .mintSEQ = gobjSITZ.mudtKey.intSEQ
                .mintGYO = gudtMeisai(intIndex).intGYO  'P_No
                .mintMGYO = 0

            End With
        End If

        gudtMeisai(intIndex).intTAG_Flag = 0    '初期化

        ' On success, the tag's label number, count, CM1/CM2 and list price are copied onto the
        ' line, and the list price overwrites decTEIKA. On failure the line keeps its earlier
        ' values and False is returned.
        If gobjTag.FncTAG_KOSU_Check = True Then
            gudtMeisai(intIndex).intLABELNO = gobjTag.mintLABELNO
            gudtMeisai(intIndex).decTAGKOSU = gobjTag.mdecKOSU
            gudtMeisai(intIndex).intCM1 = gobjTag.mintCM1
            gudtMeisai(intIndex).intCM2 = gobjTag.mintCM2
            gudtMeisai(intIndex).decTAGTEIKA = gobjTag.mdecTEIKA
            gudtMeisai(intIndex).decTEIKA = gobjTag.mdecTEIKA

            'タグ作成時が発行[旬日]ならば発行予定数をクリアする
            If gobjTag.mintHDATE > 0 Then
                ' A positive mintHDATE zeroes the tag count that was just copied.
                gudtMeisai(intIndex).decTAGKOSU = 0
            End If

            Return True

        Else
            Return False
        End If

    End Function

    '************************************************************
    '処理内容　：グリッドに値を書き込む
    '引き渡し　：intReadMax    =明細行数
    '　　　　　：bln発注伝票   =True:発注伝票, False:仕入伝票
    '戻り値　　：なし
    '************************************************************
    Private Sub subDisp_MrsGrid(ByVal intReadMax As Integer, ByVal bln発注伝票 As Boolean)

        ' Loads elements 1..intReadMax into grid rows 0..intReadMax-1, and sizes the grid one row
        ' larger; for example, 5 lines give MaxMRows 6, with row 5 marked "*". Stored amounts are
        ' shown as they are, without the recalculation done in subDisp_MeisaiArray.
        Dim i As Integer
        Dim Line As Integer

        Dim strNAME As String = ""

        '最大行数をセット
        mrsMEISAI.MaxMRows = intReadMax + 1

        '画面への書き込み(明細部)
        For i = 1 To intReadMax

            Line = i - 1

            With gudtMeisai(i)

                .intLine = i

                'JANコード
                mrsMEISAI(Line, "JAN").Value = .lngJAN
                mrsMEISAI(Line, "HINBAN").Value = .strHINBAN
                mrsMEISAI(Line, "MAKER").Value = .intMAKER
                mrsMEISAI(Line, "BUMON").Value = .intBUMON
                ' The name is blanked and refilled only from the product master, so a line with
                ' JAN 0, an unknown JAN or a deleted product shows an empty name.
                .strNAME = ""

                If .lngJAN > 0 Then
                    ' The return value is ignored, and a failed check just leaves the tag fields
                    ' unchanged. This call runs before the master lookup, so a found master list
                    ' price replaces the tag's.
                    SetTagInfo(i, bln発注伝票)
                    If bln発注伝票 Then                     '発注伝票の場合
                        ' Cleared only after SetTagInfo has used intGYO in the tag key.
                        .intGYO = 0
                    End If

                    '商品マスタ検索(JAN、ダミーフラグ、商品券フラグ)
                    ReDim gobjSYOHN.mudtSYOHN(0)

                    ' A one-element search array is keyed by company, the store code parsed from
                    ' txtTenpo, and the JAN.
                    gobjSYOHN.mudtSYOHN(0).mintKAISYA = gintIni会社
                    gobjSYOHN.mudtSYOHN(0).mintTENPO = fncCheck_CInt(txtTenpo.Text)
                    gobjSYOHN.mudtSYOHN(0).mlngCD = .lngJAN

                    'データあり、削除されていない
                    If gobjSYOHN.fnc商品_get() And gobjSYOHN.mudtSYOHN(0).mintDELDATE = 0 Then
                        .strNAME = gobjSYOHN.mudtSYOHN(0).mstrNM
                        .decTAGTEIKA = gobjSYOHN.mudtSYOHN(0).mdecTEIKA
                        .decTEIKA = gobjSYOHN.mudtSYOHN(0).mdecTEIKA
                        ' intNDATE is taken from the master only when gintTagNDATE is 2.
                        If gintTagNDATE = 2 Then
                            .intNDATE = gobjSYOHN.mudtSYOHN(0).mintSSDATE
                        End If
                        .intPBAISU = gobjSYOHN.mudtSYOHN(0).mintPBAISU
                    End If

                    ' The JAN flag is set whether or not the master lookup succeeded, and the row
                    ' is then passed to EnableMRow with False.
                    .intJAN_Flag = 1            'JAN有り

                    '▽明細クリア
                    Call EnableMRow(Line, False)

                End If

                mrsMEISAI(Line, "JAN_NM").Value = .strNAME

                If gblnColorNameType = True Then
                    mrsMEISAI(Line, "COLOR").Value = .strCOLONAME
                Else
                    ' Unlike subDisp_MeisaiArray, the looked-up color and size names here are only
                    ' displayed and are not cached on the line.
                    strNAME = fncGetNM_MyTable(gdtbColor, .intCOLONO)
                    mrsMEISAI(Line, "COLOR").Value = .intCOLONO.ToString.PadLeft(4) & " : " & strNAME
                End If

                If gblnSizeNameType = True Then
                    mrsMEISAI(Line, "SIZE").Value = .strSIZENAME
                Else
                    strNAME = fncGetNM_MyTable(gdtbSIZE, .intSIZENO)
                    mrsMEISAI(Line, "SIZE").Value = .intSIZENO.ToString.PadLeft(4) & " : " & strNAME
                End If

                '固定情報
                mrsMEISAI(Line, "TEIKA").Value = .decTEIKA
                mrsMEISAI(Line, "KOSU").Value = .decKOSU
                mrsMEISAI(Line, "DKIN").Value = .decDKINN
                mrsMEISAI(Line, "DKEI").Value = .decDKEIN
                mrsMEISAI(Line, "UKIN").Value = .decUKIN
                mrsMEISAI(Line, "UKEI").Value = .decUKEI
                mrsMEISAI(Line, "UKINS").Value = .decUKINS

                mrsMEISAI(Line, "KISETU").Value = .intKISETU

                mrsMEISAI(Line, "TAG").Value = .intLABELNO
                mrsMEISAI(Line, "MAISU").Value = .decTAGKOSU
                If .decUKINN <> 0 Then
                    mrsMEISAI(Line, "KAKERITU").Value = (.decDKINN * 100) / .decUKINN
                End If

                'エラーの場合、色を付ける
                If (.intERR = 99999999) Then
                    ' An intERR of 99999999 turns the row orange.
                    mrsMEISAI.MRows(Line).BackColor = Color.Orange
                End If

                '発注伝票
                If bln発注伝票 = True Then
                    ' For order slips, gobjHACY.mudtM is indexed the same way as gudtMeisai, and a
                    ' positive intSIENDDATE disables the row.
                    If gobjHACY.mudtM(i).intSIENDDATE > 0 Then
                        '済として明細を無効にする
                        mrsMEISAI.MRows(Line).Enabled = False
                    End If

                Else
                    '訂正・削除用ワーク作成
                    gudtIniValue(i).decNowSIIRE = .decKOSU
                    ' For purchase slips, the loaded quantity and amounts are kept as *_Old values
                    ' and in gudtIniValue, giving the baseline for later correction or deletion.
                    gudtMeisai(i).lngJan_Old = gudtMeisai(i).lngJAN
                    gudtMeisai(i).decZKOSU_Old = gudtMeisai(i).decKOSU
                    gudtMeisai(i).decZDKEI_Old = gudtMeisai(i).decDKEI
                    gudtMeisai(i).decZUKEI_Old = gudtMeisai(i).decUKEI
                End If

            End With
        Next

        '運送料を入力可能にする
        txtUnsou.Enabled = True

        ' The last row, MaxMRows - 1, is the trailing row past the loaded lines.
        mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"

        mstrNextFocus = ""

    End Sub

    '*******************************************************************************
    '処理内容　：小計を設定する。
    '　引数　　：blnDsp  = 小計を表示する
    '戻り値　　：なし
    '*******************************************************************************
    Private Sub subTotal_Mrs(Optional ByVal blnDsp As Boolean = True)

        ' Rebuilds gudtGoukei from the array, computes the tax, optionally paints the subtotal
        ' labels, then finishes with subTotal_ALL.
        Dim decTKOSU As Decimal = Decimal.Zero
        Dim decTDKEI As Decimal = Decimal.Zero
        Dim decTDKEIS As Decimal = Decimal.Zero
        Dim decTDKEIN As Decimal = Decimal.Zero
        Dim decTUKEI As Decimal = Decimal.Zero
        Dim decTUKEIS As Decimal = Decimal.Zero
        Dim decTUKEIN As Decimal = Decimal.Zero
        Dim decTAX As Decimal = Decimal.Zero        '仕入伝票の時内税集計用
        Dim intDDate As Integer = fncCheck_CInt(txtDDate.Text)

        ' Clearing is required because the tax buckets accumulate with +=, and repeated calls
        ' would otherwise double count.
        Call subClearT(gudtGoukei)

        ' Rows 0..MaxMRows-2 map to elements 1..MaxMRows-1, so the trailing row is skipped; lines
        ' with a nonzero intchkDelete are excluded.
        For i As Integer = 0 To mrsMEISAI.MaxMRows - 2

            If gudtMeisai(i + 1).intchkDelete = 0 Then

                decTKOSU += gudtMeisai(i + 1).decKOSU
                decTDKEI += gudtMeisai(i + 1).decDKEI
                decTDKEIS += gudtMeisai(i + 1).decDKEIS
                decTDKEIN += gudtMeisai(i + 1).decDKEIN
                decTUKEI += gudtMeisai(i + 1).decUKEI
                decTUKEIS += gudtMeisai(i + 1).decUKEIS
                decTUKEIN += gudtMeisai(i + 1).decUKEIN

                ' Values other than 0, 1 and 2 still count in the totals but fall into no bucket.
                ' The buckets use the plain DKEI/UKEI amounts, while the labels show N amounts.
                Select Case gudtMeisai(i + 1).intTAXKUBN
                    Case 0  '非課税
                        gudtGoukei.decSZEI_TAISYO_D += gudtMeisai(i + 1).decDKEI
                        gudtGoukei.decSZEI_TAISYO_U += gudtMeisai(i + 1).decUKEI
                    Case 1  '内税
                        gudtGoukei.decUZEI_TAISYO_D += gudtMeisai(i + 1).decDKEI
                        gudtGoukei.decUZEI_TAISYO_U += gudtMeisai(i + 1).decUKEI
                    Case 2    '外税
                        gudtGoukei.decHZEI_TAISYO_D += gudtMeisai(i + 1).decDKEI
                        gudtGoukei.decHZEI_TAISYO_U += gudtMeisai(i + 1).decUKEI
                End Select

            End If

        Next

        '内税の場合、消費税対象額を計算する
        Dim decZei As Decimal = fncGet税込額(gudtGoukei.decSZEI_TAISYO_D, gintTAXCOMP, 0, intDDate)
        ' Tax is fncGet税込額 of the category-0 base minus that base; for example, a base of 10000
        ' returning 11000 gives 1000. It is forced to 0 unless gintTAXKUBN is 1.
        decTAX = decZei - gudtGoukei.decSZEI_TAISYO_D
        If gintTAXKUBN <> 1 Then decTAX = Decimal.Zero

        '小計を表示
        If blnDsp Then

            With Me
                If gbln数量小数桁 Then
                    .lblTkosu.Text = Format$(decTKOSU, "##,###,###,##0.00")
                Else
                    .lblTkosu.Text = Format$(decTKOSU, "##,###,###,##0")
                End If
                .lblTDkei.Text = Format$(decTDKEIN, "##,###,###,##0")
                .lblTUkei.Text = Format$(decTUKEIN, "##,###,###,##0")

                ' txtTAX is rewritten only when the computed tax differs from the last one, so an
                ' entered tax survives recalculations that leave the computed tax unchanged.
                If mdecOldTax <> decTAX Then
                    .txtTAX.Text = Format$(decTAX, "##,###,###,##0")
                End If

            End With

        End If
        ' Updated even when nothing is displayed, so a later displaying call with the same tax
        ' also leaves txtTAX alone.
        mdecOldTax = decTAX

        '合計を格納
        gudtGoukei.lngTANTO = fncCheck_CLng(txtTanto.Text)
        ' SORYO and TAXKIN are read back from the text boxes, so TAXKIN is whatever txtTAX holds,
        ' which need not equal decTAX.
        gudtGoukei.decTKOSU = decTKOSU
        gudtGoukei.decTDKEI = decTDKEI
        gudtGoukei.decTDKEIS = decTDKEIS
        gudtGoukei.decTDKEIN = decTDKEIN
        gudtGoukei.decTUKEI = decTUKEI
        gudtGoukei.decTUKEIS = decTUKEIS
        gudtGoukei.decTUKEIN = decTUKEIN
        gudtGoukei.decNEBIKI = 0
        ' An empty txtUnsou counts as 0 here; the fill with "0" in subTotal_ALL runs only later.
        gudtGoukei.decSORYO = CDec(fncCheck_CLng(txtUnsou.Text))
        '2017-1056 対応 消費税額追加 2017.10.24
        gudtGoukei.decTAXKIN = CDec(fncCheck_CLng(txtTAX.Text))

        '複合仕入の設定 2006/10/12
        ' 行単位ではここでC○の設定はやめる
        gudtGoukei.decTKKEI = gudtGoukei.decTDKEI
        ' The TK totals mirror the TD totals.
        gudtGoukei.decTKKEIS = gudtGoukei.decTDKEIS
        gudtGoukei.decTKKEIN = gudtGoukei.decTDKEIN
        gudtGoukei.decSZEI_TAISYO_K = gudtGoukei.decSZEI_TAISYO_D

        '1月あたまランチャリ緊急対応 2008/01/04
        gudtGoukei.decTPKEIN = 0

        '2017-1056 対応 消費税額追加 2017.10.24
        gudtGoukei.decTAXKKIN = gudtGoukei.decTAXKIN

        ' subTotal_ALL reads the labels just set; when blnDsp is False, it reads their older text.
        subTotal_ALL()

        Exit Sub

    End Sub

    '*******************************************************************************
    '処理内容　：総合計を設定する。
    '　引数　　：なし
    '戻り値　　：なし
    '*******************************************************************************
    Private Sub subTotal_ALL()

        ' The grand total is lblTDkei + txtTAX + txtUnsou, parsed from screen text as integers;
        ' for example, 12000 + 960 + 500 = 13460. Empty fields are set to "0" first.
        Dim lngLan2345 As Integer = 0
        Dim intTax As Integer = 0
        Dim intSouGoukei As Integer = 0
        Dim intUnsou As Integer = 0

        With Me
            If .lblTDkei.Text = "" Then .lblTDkei.Text = "0"
            If .txtUnsou.Text = "" Then .txtUnsou.Text = "0"
            If .txtTAX.Text = "" Then .txtTAX.Text = "0"

            lngLan2345 = fncCheck_CInt(.lblTDkei.Text)
            intUnsou = fncCheck_CInt(.txtUnsou.Text)
            intTax = fncCheck_CInt(.txtTAX.Text)
            intSouGoukei = lngLan2345 + intTax + intUnsou

            ' txtGoukei is written only when gblnUse is True or the mode is not 新規, but mint総合計額
            ' is updated in every case.
            If gblnUse = True Or genmMode <> 処理Mode.新規 Then
                .txtGoukei.Text = Format$(intSouGoukei, "##,###,###,##0")
            End If
        End With

        '2017-1056 対応 表示用の総合計額を保持 2017.11.22
        mint総合計額 = intSouGoukei

    End Sub

    '*******************************************************************************
    '処理内容　：伝票全体の合計金額をセットする
    '表示用
    '引数　　　：mudtT = 合計データ
    '*******************************************************************************
    Private Sub sub表示_合計項目(ByVal mudtT As clsSITZ.ClsSITZ.Data_T)

        '2017-1056 対応 総合計計算 2017.10.24
        Dim decSouGoukei As Decimal = mudtT.decTDKEIN + mudtT.decTAXKIN + mudtT.decSORYO - mudtT.decNEBIKI

        ' Totals come from the passed record, not the grid, and NEBIKI is subtracted; for example,
        ' 10000 + 1000 + 500 − 200 = 11300. Unlike subTotal_ALL, this writes txtGoukei
        ' unconditionally and leaves mint総合計額 and mdecOldTax unchanged.
        With Me
            '小数端数設定 2005.04.07
            If gbln数量小数桁 = True Then
                .lblTkosu.Text = Format$(mudtT.decTKOSU, "##,###,###,##0.00")
            Else
                .lblTkosu.Text = Format$(mudtT.decTKOSU, "##,###,###,##0")
            End If

            .lblTDkei.Text = Format$(mudtT.decTDKEIN, "##,###,###,##0")
            .lblTUkei.Text = Format$(mudtT.decTUKEIN, "##,###,###,##0")
            .txtGoukei.Text = Format$(decSouGoukei, "##,###,###,##0")
            .txtTAX.Text = Format$(mudtT.decTAXKIN, "##,###,###,##0")
            .txtUnsou.Text = Format$(mudtT.decSORYO, "##,###,###,##0")

        End With

    End Sub


End Class
