' Validates the value just entered in the active cell of the mrsMEISAI detail grid and copies it
' into gudtMeisai. The grid row is zero-based, while its entry in gudtMeisai is always read and
' written at intMRow + 1. fncCheckSet_MrsValue picks a rule by the active cell key and hands the
' harder cases to the helper functions below. It returns 0 to accept the value and -1 to refuse
' it. It can set mstrNextFocus to name the cell that should take focus next, and most of its
' messages are skipped while mblnChk_Cancel is True.
Option Strict On
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Imports MT0322.modMT0322
Imports MT0322.modIniProfile
Imports MT0322.modMT0322sub
Imports MT0322.LSUpdate

Partial Public Class frmMT0322
    Inherits System.Windows.Forms.Form

#Region " Field Declarations "

#End Region

#Region " Windows フォーム デザイナで生成されたコード "

#End Region

#Region " Private Procedures "

    ''' <summary>
    ''' チェック＆値セット
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <returns>0:ＯＫ   -1:チェックエラー</returns>
    ''' <remarks></remarks>
    Private Function fncCheckSet_MrsValue(ByVal sender As Object, _
                    ByVal bln矢印key As Boolean) As Integer

        ' Zero-based grid row. Every detail lookup in this file uses intMRow + 1, so element 0 of
        ' gudtMeisai is never touched here.
        Dim intMRow As Integer
        intMRow = mrsMEISAI.ActiveMRowIndex
        Dim strMsg As String = ""
        '仕入行数を超えたときは「最大行」の警告を出す　2019/06/26
        If intMRow >= gintMAX仕入伝票行 Then
            strMsg = "登録は最大 " & gintMAX仕入伝票行 & "行までです。  追加出来ません。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Shift+Tab moves focus back out of a row at or beyond the limit, so the refused row
            ' cannot be filled in.
            mrsMEISAI.KeyAction(GrapeCity.Win.ElTabelle.MKeyAction.ShiftTab)
            Return -1
        End If

        '明細配列が足りない場合は拡張する
        If gudtMeisai.Length <= mrsMEISAI.MaxMRows Then
            ' The largest index used is MaxMRows, so the array length must be greater than
            ' MaxMRows. For example, with MaxMRows = 10 and length 10, both arrays are resized to
            ' bounds of 15 (length 16), which leaves room for several more rows. gudtIniValue is
            ' resized in step so it keeps the same indexing.
            ReDim Preserve gudtMeisai(mrsMEISAI.MaxMRows + 5)
            ReDim Preserve gudtIniValue(mrsMEISAI.MaxMRows + 5)
        End If

        ' Cell keys that reach the end of the Select are accepted with 0, including any key not
        ' listed.
        Select Case mrsMEISAI.ActiveCellKey
            Case "JAN"
                Dim intRtn As Integer

                ' Typing "0" clears a JAN already stored and re-enables the cells that
                ' fncCell_HINBAN may have locked. It returns 0 even when no JAN was set.
                If mrsMEISAI.ActiveCell.Text = "0" Then
                    If gudtMeisai(intMRow + 1).lngJAN > 0 Then
                        gudtMeisai(intMRow + 1).lngJAN = 0
                        Call EnableMRow(intMRow, True)
                        mstrNextFocus = "MAKER"
                    End If
                    Return 0
                End If

                ' The check result alone decides rejection here. mblnChk_Cancel is passed along to
                ' the tool.
                intRtn = modMyTool.fncCheckJAN_Tool(mrsMEISAI.ActiveCell.Text, mblnChk_Cancel)
                If intRtn < 0 Then
                    Return -1
                End If

                ' If the stored JAN equals the cell and the row has no error flag, the lookup is
                ' not repeated. Leaving the cell a second time therefore does nothing.
                If gudtMeisai(intMRow + 1).lngJAN = CLng(mrsMEISAI.ActiveCell.Text) And gudtMeisai(intMRow + 1).intERR = 0 Then
                    Return 0
                End If

                strMsg = fncCell_JAN(intMRow, CLng(mrsMEISAI.ActiveCell.Value))
                ' The supplier-mismatch message is refused without a MessageBox here. Any other
                ' non-empty text is shown unless checks are being cancelled.
                If strMsg = gstrMsg仕入先不一致 Then Return -1
                If strMsg <> "" Then
                    If (Not mblnChk_Cancel) Then MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return -1
                Else
                    '正常に処理された場合↓
                    If mrsMEISAI.MRows(intMRow).BackColor = Color.Orange Then
                        ' An orange row turns green-yellow and its error flag is cleared once its
                        ' JAN passes again.
                        mrsMEISAI.MRows(intMRow).BackColor = Color.GreenYellow
                        gudtMeisai(intMRow + 1).intERR = 0
                    End If
                End If

                ' Focus moves on to the quantity cell after a new JAN is accepted.
                mstrNextFocus = "KOSU"
            Case "MAKER"
                Dim intMaker As Integer
                ' How a zero maker code is handled depends on gintMakerZero and on whether an
                ' arrow key left the cell. With setting 1 the supplier code from txtSiire is
                ' copied in. With setting 2 the zero is stored as it is.
                intMaker = CInt(mrsMEISAI.ActiveCell.Value)
                '新規　メーカー表示方法：0の場合-> "", 0 =0 などの表示方法
                If intMaker = 0 And gintMakerZero = 1 And bln矢印key = False Then
                    mrsMEISAI.ActiveCell.Text = txtSiire.Text
                    gudtMeisai(intMRow + 1).intMAKER = CInt(txtSiire.Text)
                    Return 0
                ElseIf intMaker = 0 And gintMakerZero = 2 And bln矢印key = False Then
                    gudtMeisai(intMRow + 1).intMAKER = intMaker
                    Return 0
                ElseIf intMRow = mrsMEISAI.MaxMRows - 1 And intMaker = 0 And bln矢印key = True Then
                    Return 0
                ElseIf intMaker = 0 And gintMakerZero = 1 Then
                    mrsMEISAI.ActiveCell.Text = txtSiire.Text
                    gudtMeisai(intMRow + 1).intMAKER = CInt(txtSiire.Text)
                    Return 0
                ElseIf "未登録" = fncGetNM_MyTable(gdtbMAKER, mrsMEISAI.ActiveCell.Value) Then
                    strMsg = "このメーカーコードは登録にありません。"
                    If mblnChk_Cancel = False Then MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return -1
                End If

                gudtMeisai(intMRow + 1).intMAKER = intMaker
            Case "HINBAN"
                Dim intRet As Integer

                ' A blank part number clears the stored one and is accepted without lookup.
                If Trim(mrsMEISAI.ActiveCell.Text) = "" Then
                    gudtMeisai(intMRow + 1).strHINBAN = ""
                    Return 0
                End If

                intRet = fncCell_HINBAN(intMRow, Trim(mrsMEISAI.ActiveCell.Text))

                If intRet <> 0 Then
                    Return -1
                End If
            Case "BUMON"
                Dim intBUMON As Integer
                ' An arrow key out of a zero department on the last row is accepted without a
                ' lookup. This matches the maker rule.
                intBUMON = CInt(mrsMEISAI.ActiveCell.Value)

                '新規　(部門コードマイナス時)
                If intMRow = mrsMEISAI.MaxMRows - 1 And intBUMON = 0 And bln矢印key = True Then
                    Return 0 '----------------------------- 2018/03/27
                End If

                ' An unchanged positive department is kept without a new lookup. Zero or negative
                ' codes are always passed to fncCell_ITEM, and its result becomes the return
                ' value.
                If gudtMeisai(intMRow + 1).intBUMON = intBUMON And 0 < intBUMON Then
                Else
                    Return fncCell_ITEM(intMRow, intBUMON)
                End If

            Case "JAN_NM"
                gudtMeisai(intMRow + 1).strNAME = mrsMEISAI.ActiveCell.Text

            Case "COLOR"
                ' With name-type colours, free text is stored. Otherwise the number from Val is
                ' used, and 0 means no colour.
                If gblnColorNameType Then
                    gudtMeisai(intMRow + 1).strCOLONAME = Trim(mrsMEISAI.ActiveCell.Text)
                Else
                    Dim int色 As Integer
                    int色 = CInt(Val(mrsMEISAI.ActiveCell.Text))
                    ' An unregistered colour number is refused without any message. The SIZE case
                    ' follows the same rule.
                    If int色 = 0 Then
                        'OK 
                    ElseIf "未登録" = fncGetNM_MyTable(gdtbColor, int色) Then
                        Return -1
                    End If
                    gudtMeisai(intMRow + 1).intCOLONO = int色
                End If

            Case "SIZE"
                If gblnSizeNameType Then
                    gudtMeisai(intMRow + 1).strSIZENAME = Trim(mrsMEISAI.ActiveCell.Text)
                Else
                    Dim intサイズ As Integer
                    intサイズ = CInt(Val(mrsMEISAI.ActiveCell.Text))
                    If (intサイズ = 0) Then
                        'OK 
                    ElseIf "未登録" = fncGetNM_MyTable(gdtbSIZE, intサイズ) Then
                        Return -1
                    End If
                    gudtMeisai(intMRow + 1).intSIZENO = intサイズ
                End If

            ' The entered list price is stored in both decTAGTEIKA and decTEIKA.
            Case "TEIKA"
                '----------------------------------------2016.01.29 INSERT
                gudtMeisai(intMRow + 1).decTAGTEIKA = CDec(mrsMEISAI.ActiveCell.Value)
                '----------------------------------------2016.01.29 INSERT END

                gudtMeisai(intMRow + 1).decTEIKA = CDec(mrsMEISAI.ActiveCell.Value)

            Case "KOSU"
                gudtMeisai(intMRow + 1).decKOSU = CDec(mrsMEISAI.ActiveCell.Value)

                ' In new-entry mode, the tag quantity defaults to the purchase quantity the first
                ' time it is still zero.
                If gudtMeisai(intMRow + 1).decTAGKOSU = 0 And genmMode = 処理Mode.新規 Then
                    gudtMeisai(intMRow + 1).decTAGKOSU = gudtMeisai(intMRow + 1).decKOSU
                End If

                '仕入行数を超えた場合にも行を増やす　2019/06/26
                If intMRow + 1 = mrsMEISAI.MaxMRows And mrsMEISAI.MaxMRows <= gintMAX仕入伝票行 And bln矢印key = False Then
                    ' Finishing the quantity on the last row without an arrow key adds one row.
                    ' For example, with MaxMRows = 3 and intMRow = 2, row 2 is labelled "3",
                    ' MaxMRows becomes 4, and the new row 3 is labelled "*". A new row at index
                    ' gintMAX仕入伝票行 or above is refused by the first check in this function.
                    mrsMEISAI.RowHeaders(intMRow, 0, 0).Caption = (intMRow + 1).ToString     '2017/08/11
                    mrsMEISAI.MaxMRows += 1
                    mrsMEISAI.RowHeaders(mrsMEISAI.MaxMRows - 1, 0, 0).Caption = "*"     '2017/08/11
                End If

            Case "DKIN"
                ' The three amount cells delegate to helpers that keep each amount and its
                ' tax-adjusted partner in step. These helpers always give 0.
                Call subCell_DKIN(intMRow, CDec(mrsMEISAI.ActiveCell.Value))

            Case "UKIN"
                Call subCell_UKIN(intMRow, CDec(mrsMEISAI.ActiveCell.Value))
            Case "UKINS"
                Call subCell_UKINS(intMRow, CDec(mrsMEISAI.ActiveCell.Value))

            Case "KISETU"
                Dim intKISETU As Integer
                intKISETU = CInt(mrsMEISAI.ActiveCell.Value)

                ' A season code of 0 is stored as "none". Any other code must exist in gdtb季節.
                If intKISETU = 0 Then
                    gudtMeisai(intMRow + 1).intKISETU = intKISETU
                    Return 0
                End If

                If "未登録" = fncGetNM_MyTable(gdtb季節, mrsMEISAI.ActiveCell.Value) Then
                    strMsg = "この季節コードは登録にありません。"
                    If (Not mblnChk_Cancel) Then MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return -1
                Else
                    gudtMeisai(intMRow + 1).intKISETU = intKISETU
                End If

            Case "TAG"
                'TAG
                Dim intLabelNo As Integer
                intLabelNo = CInt(mrsMEISAI.ActiveCell.Value)
                If intLabelNo = 0 Then
                    gudtMeisai(intMRow + 1).intLABELNO = 0
                    Return 0
                End If

                Dim strLout As String
                ' The label number must equal the numeric value of one entry of glstLayOut.
                ' Because the test requires a positive number, negative input never matches and
                ' ends at the message below.
                For Each strLout In glstLayOut
                    If 0 < intLabelNo And intLabelNo = CInt(Val(Trim(strLout))) Then
                        gudtMeisai(intMRow + 1).intLABELNO = intLabelNo

                        Return 0
                    End If
                Next

                strMsg = "このラベルコードは登録にありません。"
                If (Not mblnChk_Cancel) Then MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return -1

            Case "MAISU"
                '枚数
                gudtMeisai(intMRow + 1).decTAGKOSU = CDec(mrsMEISAI.ActiveCell.Value)

            Case Else

        End Select

        Return 0

    End Function

    ''' <summary>
    ''' Locks or unlocks the cells of one row that fncCell_HINBAN fills in from a part-number match.
    ''' KOSU and the sales amount cells are not changed here.
    ''' </summary>
    Private Sub EnableMRow(ByVal intMRow As Integer, ByVal blnEnable As Boolean)

        mrsMEISAI(intMRow, "MAKER").Enabled = blnEnable
        mrsMEISAI(intMRow, "HINBAN").Enabled = blnEnable
        mrsMEISAI(intMRow, "BUMON").Enabled = blnEnable
        ' The name and purchase amount cells are disabled only in new-entry mode. In other modes,
        ' disabling leaves them editable.
        If (blnEnable = True Or genmMode = 処理Mode.新規) Then

            mrsMEISAI(intMRow, "JAN_NM").Enabled = blnEnable
            mrsMEISAI(intMRow, "DKIN").Enabled = blnEnable
        End If

        mrsMEISAI(intMRow, "COLOR").Enabled = blnEnable
        mrsMEISAI(intMRow, "SIZE").Enabled = blnEnable
        mrsMEISAI(intMRow, "TEIKA").Enabled = blnEnable
        mrsMEISAI(intMRow, "KISETU").Enabled = blnEnable

    End Sub


    Private Function fncCell_HINBAN(ByVal intMRow As Integer, ByVal strHINBAN As String) As Integer
        Dim strMsg As String = ""

        '半角文字入力チェック ---------------------------------2017/05/26
        If Not modMyTool.fncCheck_2ByteStr(strHINBAN) Then
            ' This message is shown even when mblnChk_Cancel is set.
            strMsg = "全角文字は使用出来ません。"
            MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return -1
        End If

        ' Compares the trimmed cell text with the stored value. The caller passes that same
        ' trimmed text as strHINBAN.
        If gudtMeisai(intMRow + 1).strHINBAN = Trim(mrsMEISAI.ActiveCell.Text) Then Return 0

        ' The part number is stored before the lookup, so a repeat of the same text returns at the
        ' check above without another lookup. A failed department lookup clears it again.
        gudtMeisai(intMRow + 1).strHINBAN = (strHINBAN)

        Dim intカウント As Integer

        ' Only a count of exactly 1 goes on to fix the tax class and lock the row.
        intカウント = CheckHinban(strHINBAN, intMRow)
        ' Any other count is accepted with 0. The part number stays stored and the row stays
        ' editable.
        If intカウント <> 1 Then
        Else

            ' A tax class of 9 is replaced with the purchase tax class of the row's department. If
            ' the department is missing, the part number is cleared and -1 is returned.
            If gudtMeisai(intMRow + 1).intTAXKUBN = 9 Then
                gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
                gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
                gobjBumon.mudtBUMON(0).mintCD = gudtMeisai(intMRow + 1).intBUMON
                If gobjBumon.fnc部門_get() Then
                    'OK got bumon code
                    gudtMeisai(intMRow + 1).intTAXKUBN = gobjBumon.mudtBUMON(0).mintSIRTAX
                Else
                    'NG don't get bumon code
                    strMsg = "該当の部門コードの登録がありません。"
                    MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    gudtMeisai(intMRow + 1).strHINBAN = ""
                    Return -1
                End If

            End If

            ' When lblSOUGAKU shows text, every class except 2 is forced to 1. fncCell_ITEM
            ' follows the same rule.
            If lblSOUGAKU.Text.Trim <> "" And gudtMeisai(intMRow + 1).intTAXKUBN <> 2 Then
                gudtMeisai(intMRow + 1).intTAXKUBN = 1
            End If

            ' The row is locked and focus goes to the name cell, which is the next field to
            ' review.
            Call EnableMRow(intMRow, False)

            mstrNextFocus = "JAN_NM"

        End If

        Return 0

    End Function

    Private Function fncCell_ITEM(ByVal intMRow As Integer, ByVal intBUMON As Integer) As Integer
        Dim intReturn As Integer = -1
        Dim intTaxKubun As Integer
        Dim strMsg As String = ""
        Dim intDENDATE As Integer '2014/05/28
        ' The slip date from txtDDate is passed to the tax helpers for each purchase amount
        ' conversion.
        intDENDATE = modMyTool.fncCheck_CInt(txtDDate.Text)

        ' The department object is given a one-element request holding the company and code before
        ' fnc部門_get is called. The same pattern is used in fncCell_HINBAN.
        gobjBumon.mudtBUMON = New clsBUMON.mclsBUMON.Data(0) {}
        gobjBumon.mudtBUMON(0).mintKAISYA = gintIni会社
        gobjBumon.mudtBUMON(0).mintCD = intBUMON
        If gobjBumon.fnc部門_get() Then
            gudtMeisai(intMRow + 1).intBUMON = intBUMON
            ' The department name replaces the item name only when that name is blank or gbln部門名優先
            ' is set. Checked consignment slips get gstr委託印 in front of it.
            If Trim(gudtMeisai(intMRow + 1).strNAME) = "" Or gbln部門名優先 = True Then
                gudtMeisai(intMRow + 1).strNAME = gobjBumon.mudtBUMON(0).mstrNM
                If (chkItaku.Checked = True And gstr委託印 <> "") Then
                    gudtMeisai(intMRow + 1).strNAME = gstr委託印 & gobjBumon.mudtBUMON(0).mstrNM   '委託伝票として、名称の前に"㈱"等を付加する。
                End If
            End If

            gudtMeisai(intMRow + 1).intPBAISU = gobjBumon.mudtBUMON(0).mintPBAISU

            intReturn = 0
            ' When lblSOUGAKU shows text, class 1 replaces every department class except 2.
            If lblSOUGAKU.Text.Trim <> "" And gobjBumon.mudtBUMON(0).mintSIRTAX <> 2 Then
                intTaxKubun = 1
            Else
                intTaxKubun = gobjBumon.mudtBUMON(0).mintSIRTAX
            End If

            With gudtMeisai(intMRow + 1)
                .intTAXKUBN = intTaxKubun
                ' Class 0 derives decDKINS from decDKIN with fncGet税込額. Class 1 derives decDKIN
                ' from decDKINS with fncGet税抜額. Class 2 copies one into the other.
                Select Case .intTAXKUBN
                    Case 0  '内税　　10円
                        gudtMeisai(intMRow + 1).decDKINS = modMyTool.fncGet税込額(gudtMeisai(intMRow + 1).decDKIN, _
                                                                                  gint端数処理, intBUMON, intDENDATE)
                    Case 1  '外税
                        gudtMeisai(intMRow + 1).decDKIN = modMyTool.fncGet税抜額(gudtMeisai(intMRow + 1).decDKINS, _
                                                                                 gint端数処理, intBUMON, intDENDATE)

                    Case 2  '非課税
                        .decDKIN = .decDKINS

                    ' An unknown class stays stored in intTAXKUBN. The message then sets intReturn
                    ' back to -1 and sends focus to the BUMON cell.
                    Case Else   'エラー
                        strMsg = "税区分データが不正です。  SIRTAX = " & gobjBumon.mudtBUMON(0).mintSIRTAX.ToString
                End Select
            End With
        Else
            strMsg = gstrMsg部門未登録
        End If

        If strMsg <> "" Then
            If mblnChk_Cancel = False Then MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' Every failure, whether the department was not found or its class is invalid, returns
            ' focus to the department cell.
            intReturn = -1
            '20100220
            mrsMEISAI.ActiveCellKey = "BUMON"
        End If
        Return intReturn
    End Function

    '仕入金額(外税・非課税で金額から発生)
    Private Sub subCell_DKIN(ByVal intMRow As Integer, ByVal decDKINN As Decimal)
        Dim intDENDATE As Integer '2014/05/28
        intDENDATE = fncCheck_CInt(txtDDate.Text)

        ' Which stored field the entered value replaces depends on the tax class. A value equal to
        ' the field it would replace changes nothing under classes 0 and 1.
        Select Case gudtMeisai(intMRow + 1).intTAXKUBN
            Case 0  '内税　　10円    仕入金額から仕入計算:発生しない
                '同値なら何もしない
                If gudtMeisai(intMRow + 1).decDKIN = decDKINN Then
                    Exit Sub
                Else
                    ' Class 0 treats the entry as decDKIN and recomputes decDKINS with fncGet税込額
                    ' for the row's department and slip date.
                    gudtMeisai(intMRow + 1).decDKIN = decDKINN
                    gudtMeisai(intMRow + 1).decDKINS = modMyTool.fncGet税込額(gudtMeisai(intMRow + 1).decDKIN, gint端数処理, gudtMeisai(intMRow + 1).intBUMON, intDENDATE)
                End If
            Case 1  '外税    '仕入金額から仕入計算 (今は発生しない)
                '同値なら何もしない
                If gudtMeisai(intMRow + 1).decDKINS = decDKINN Then
                    Exit Sub
                Else
                    ' Class 1 treats the same cell value as decDKINS and derives decDKIN from it
                    ' with fncGet税抜額.
                    gudtMeisai(intMRow + 1).decDKINS = decDKINN
                    gudtMeisai(intMRow + 1).decDKIN = modMyTool.fncGet税抜額(gudtMeisai(intMRow + 1).decDKINS, gint端数処理, gudtMeisai(intMRow + 1).intBUMON, intDENDATE)
                End If
            Case 2  '非課税
                gudtMeisai(intMRow + 1).decDKINS = decDKINN
                gudtMeisai(intMRow + 1).decDKIN = decDKINN

            Case Else   'エラー
                Dim strMsg As String
                strMsg = "税区分データが不正です。  TAXKUBN = " & gudtMeisai(intMRow + 1).intTAXKUBN.ToString
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select

    End Sub

    '売上金額()(外税・非課税で金額から発生)
    Private Sub subCell_UKIN(ByVal intMRow As Integer, ByVal decUKINN As Decimal)
        Dim intS_DATE As Integer '2014/05/28
        ' Sales conversions use the date in txtSDate, not the slip date used for purchase amounts.
        intS_DATE = fncCheck_CInt(txtSDate.Text)
        Dim decUKINS As Decimal '2014/04/28
        Dim strMsg As String
        gudtMeisai(intMRow + 1).decUKIN = decUKINN
        Select Case gudtMeisai(intMRow + 1).intTAXKUBN
            Case 0, 1 '内税　　10円    売上金額から売上計算:発生する   
                decUKINS = modMyTool.fncGet税込額(gudtMeisai(intMRow + 1).decUKIN, gint端数処理, gudtMeisai(intMRow + 1).intBUMON, intS_DATE)
                ' GoTo L10 only skips past End Select. Both valid branches then reach the
                ' comparison below with the computed decUKINS.
                GoTo L10
            Case 2  '非課税
                decUKINS = decUKINN
                GoTo L10
            Case Else   'エラー
                strMsg = "税区分データが不正です。  TAXKUBN = " & gudtMeisai(intMRow + 1).intTAXKUBN.ToString
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
        End Select
L10:
        ' The computed value is stored only when decUKINS is still 0. Otherwise the stored value
        ' is kept, and a warning appears if it differs by at least gintCheck差額. For example, with
        ' 1100 stored, 1080 computed and a threshold of 10, the difference of 20 gives the warning
        ' and 1100 stays.
        If gudtMeisai(intMRow + 1).decUKINS = 0 Then
            gudtMeisai(intMRow + 1).decUKINS = decUKINS
        Else
            If gintCheck差額 > 0 Then '確認差額が設定されている場合のみチェックする
                If Math.Abs(gudtMeisai(intMRow + 1).decUKINS - decUKINS) >= gintCheck差額 Then
                    strMsg = "計算上の税込金額は  " & decUKINS.ToString("#,##0") & "  です。" & vbCrLf & "　　　　ご確認ください。"
                    MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If
    End Sub

    '売上金額()(外税・非課税で金額から発生)
    Private Sub subCell_UKINS(ByVal intMRow As Integer, ByVal decUKINN As Decimal)
        Dim intS_DATE As Integer '2014/04/28
        intS_DATE = fncCheck_CInt(txtSDate.Text)
        Dim decUKIN As Decimal '2014/04/28
        Dim strMsg As String
        ' This mirrors subCell_UKIN. The entered value becomes decUKINS, and decUKIN is derived
        ' from it with fncGet税抜額, or copied for class 2.
        gudtMeisai(intMRow + 1).decUKINS = decUKINN
        Select Case gudtMeisai(intMRow + 1).intTAXKUBN
            Case 0, 1 ' 売上計算:発生する   
                decUKIN = modMyTool.fncGet税抜額(gudtMeisai(intMRow + 1).decUKINS, gint端数処理, gudtMeisai(intMRow + 1).intBUMON, intS_DATE)
                GoTo L10
            Case 2  '非課税
                decUKIN = decUKINN
                GoTo L10
            Case Else   'エラー
                strMsg = "税区分データが不正です。  TAXKUBN = " & gudtMeisai(intMRow + 1).intTAXKUBN.ToString
                MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
        End Select
L10:
        ' decUKIN is filled only while it is zero. An existing value is never overwritten, and it
        ' is only checked against gintCheck差額 when that is positive.
        If gudtMeisai(intMRow + 1).decUKIN = 0 Then
            gudtMeisai(intMRow + 1).decUKIN = decUKIN
        Else
            If gintCheck差額 > 0 Then '確認差額が設定されている場合のみチェックする
                If Math.Abs(gudtMeisai(intMRow + 1).decUKIN - decUKIN) >= gintCheck差額 Then
                    strMsg = "計算上の税抜金額は  " & decUKIN.ToString("#,##0") & "  です。" & vbCrLf & "　　　　ご確認ください。"
                    MessageBox.Show(strMsg, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If
    End Sub

#End Region

End Class
