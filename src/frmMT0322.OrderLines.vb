' Copies an order slip held in a clsHACY object into the form's detail rows, and checks whether
' the shared order object gobjHACY finds the same slip again. fncCheck同一発注日 loads the slip's key
' into gobjHACY and compares the count returned by FncHACYU_Check with the count recorded on the
' given object. subToMeisaiFromObjHacy fills gudtMeisai rows 1 to intReadMax with the quantity
' still open (ordered minus purchased) and with amounts recomputed from it. gudtIniValue keeps the
' original ordered and purchased counts for later comparison.
Imports System.Data.OracleClient

Partial Public Class frmMT0322
    Inherits Form

    ''' <summary>
    ''' Every member is a String, so codes, dates and slip numbers are all held as text.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public XmlTitle As String
        Public XmlMyPrinter As String

        Public Xml区分 As String
        Public Xml委託仕入 As String
        Public Xml伝票印刷 As String
        Public Xml店舗 As String
        Public Xml仕入先 As String
        Public Xml備考 As String
        Public Xml担当者 As String
        Public Xml処理日付 As String
        Public Xml伝票日付 As String
        Public Xml伝票番号 As String
        Public Xml発注伝番 As String
        Public XmlMAKER As String
    End Structure



#Region "Add 2014/09/29"

    ''' <summary>
    ''' Returns True only when the read through gobjHACY yields exactly the count stored on
    ''' objHacyDenp; any other count, larger or smaller, returns False.
    ''' </summary>
    Private Function fncCheck同一発注日(ByVal objHacyDenp As clsHACY.ClsHACY) As Boolean

        fncCheck同一発注日 = False
        ' Taken from the passed object before gobjHACY is re-keyed, so the test compares the
        ' caller's earlier read with the new one.
        Dim intHideReadMax As Integer = objHacyDenp.mintM_Raed_Max
        gobjHACY.mintKaisya = gintIni会社
        ' Overwrites the key on the shared gobjHACY, so whatever key it held before this call is
        ' lost. The order kind is always set to 1, whatever kind the passed object holds.
        With gobjHACY
            .mudtKey.intKAISYA = gintIni会社       '会社コード
            .mudtKey.intS_DATE = objHacyDenp.mudtKey.intS_DATE     '伝票日付
            .mudtKey.intTENPO = objHacyDenp.mudtKey.intTENPO       '店舗コード
            .mudtKey.intKUBN = 1                   '発注区分
            .mudtKey.intSIIRE = objHacyDenp.mudtKey.intSIIRE       '仕入先コード
            .mudtKey.intDENP = objHacyDenp.mudtKey.intDENP         '伝票番号
        End With

        '一度に読める数の最大以外なら抜ける
        If intHideReadMax <> gobjHACY.FncHACYU_Check(False) Then
            Exit Function
        End If

        '一致データがあればTrue
        fncCheck同一発注日 = True

    End Function

    ''' <summary>
    ''' Row 0 is never written, and rows above intReadMax keep their old contents up to the new
    ''' upper bound.
    ''' </summary>
    Private Sub subToMeisaiFromObjHacy(ByVal objHACY As clsHACY.ClsHACY, _
                                 ByVal intReadMax As Integer)

        Dim intLoop As Integer = 0

        ' ReDim Preserve keeps existing rows but drops any beyond intReadMax + 5. With intReadMax
        ' 0, both arrays end with bounds 0 to 5 and the loop does nothing.
        ReDim Preserve gudtMeisai(intReadMax + 5)

        ReDim Preserve gudtIniValue(intReadMax + 5)

        For intLoop = 1 To intReadMax

            With gudtMeisai(intLoop)

                .intGYO = objHACY.mudtM(intLoop).intGYO             '行NO
                .intBGYO = 0              '部門内行番号
                .lngTANTO = objHACY.mudtM(intLoop).lngTANTO         '担当者コード
                .intMAKER = objHACY.mudtM(intLoop).intMAKER         'メーカーコード
                .intBUMON = objHACY.mudtM(intLoop).intBUMON         '商品部門
                .lngJAN = objHACY.mudtM(intLoop).lngJAN             'ＪＡＮコード
                .intTOKUBAI = objHACY.mudtM(intLoop).intTOKUBAI     '特売区分
                .intHAHOU = objHACY.mudtM(intLoop).intHAHOU         '発注方法区分
                .intITAK = objHACY.mudtM(intLoop).intITAK           '委託区分
                .intTAXKUBN = objHACY.mudtM(intLoop).intTAXKUBN     '課税区分
                ' Open quantity: for example, 10 ordered with 4 already purchased gives 6. Every
                ' total below is based on this count, not on the ordered count.
                .decKOSU = objHACY.mudtM(intLoop).decKOSU - objHACY.mudtM(intLoop).decSIKOSU          '個数(発注 - 仕入)
                .decDKIN = objHACY.mudtM(intLoop).decDKIN           '上代金額
                .decDKINS = objHACY.mudtM(intLoop).decDKINS           '上代金額（消費税込）
                .decUKIN = objHACY.mudtM(intLoop).decUKIN           '売上単価
                .decUKINS = objHACY.mudtM(intLoop).decUKINS           '売上単価（消費税込）
                ' With decDKIN 1000 and an open count of 6, decDKEI is 6000.
                .decDKEI = .decDKIN * .decKOSU           '上代金額計
                .decDKEIS = .decDKINS * .decKOSU           '上代金額計（消費税込）
                .decUKEI = .decUKIN * .decKOSU           '売上金額計
                .decUKEIS = .decUKINS * .decKOSU           '売上金額計（消費税込）
                .intZKOSIN = 0                            '前回個数(発注 - 仕入)
                .strHINBAN = objHACY.mudtM(intLoop).strHINBAN       '品番
                .intCOLONO = objHACY.mudtM(intLoop).intCOLONO       'カラーコード
                .intSIZENO = objHACY.mudtM(intLoop).intSIZENO       'サイズコード
                .intKISETU = objHACY.mudtM(intLoop).intKISETU       '季節コード
                .decKKEI = .decDKEI                        '上代金額計
                .decKKEIS = .decDKEIS                       '上代金額計（消費税込）

                ' Tax category 1 takes the tax-included values as the working (N) amounts. Any
                ' other value, including 0, takes the tax-excluded ones.
                If .intTAXKUBN = 1 Then
                    .decDKINN = .decDKINS                  '上代金額
                    .decUKINN = .decUKINS                  '売上単価
                    .decKKEIN = .decKKEIS                  '上代金額計
                Else
                    .decDKINN = .decDKIN                  '上代金額
                    .decUKINN = .decUKIN                  '売上単価
                    .decKKEIN = .decKKEI                  '上代金額計
                End If

                ' Recomputed from the chosen unit price, so for category 1 this equals decDKEIS.
                .decDKEIN = .decDKINN * .decKOSU          '上代金額計
                .decUKEIN = .decUKINN * .decKOSU          '売上金額計
                .decPKEIN = 0                            '原価金額計

                .intNDATE = objHACY.mudtM(intLoop).intNDATE         '納品日
                ' Header key values from the slip are copied onto every row, so each row carries
                ' its own link to the order slip and line.
                .intHSDate = objHACY.mudtKey.intS_DATE  '発注伝票日付
                .intHDenp = objHACY.mudtKey.intDENP    '発注伝票番号
                .intHGyo = objHACY.mudtM(intLoop).intGYO             '発注行番号
                .intMGyo = objHACY.mudtM(intLoop).intMGYO             '発注明細番号
                .strCOLONAME = objHACY.mudtM(intLoop).strCOLONAME     'カラー名
                .strSIZENAME = objHACY.mudtM(intLoop).strSIZENAME     'サイズ名
                .intSIZEPAT = objHACY.mudtM(intLoop).intSIZEPAT     '規格パターン
                .intHTenpo = objHACY.mudtKey.intTENPO     '発注時店舗コード
                .intHSiire = objHACY.mudtKey.intSIIRE     '発注時仕入先コード
                .intHSIDate = objHACY.mudtM(intLoop).intSIDATE         '発注時仕入日
                .intHSIKosu = objHACY.mudtM(intLoop).decSIKOSU         '発注時仕入個数
                .intHSIDenp = objHACY.mudtM(intLoop).intSIDENP         '発注時仕入伝票番号
                .intHSIENDDate = objHACY.mudtM(intLoop).intSIENDDATE      '発注時仕入最終日
                .intSIENDDATE = objHACY.mudtM(intLoop).intSIENDDATE      '発注時仕入最終日
                .intNDATE1 = objHACY.mudtM(intLoop).intNDATE1        '第１納品日
                .intGENKA = objHACY.mudtM(intLoop).intGENKA         '原価マスタフラグ
                .intPRES = objHACY.mudtM(intLoop).intPRES          '現売価マスタフラグ
                .intLABELNO = objHACY.mudtM(intLoop).intLABELNO       'ＬＡＢＥＬＮＯ
                .intchkDelete = 0                            '削除フラグ

                ' Original purchased and ordered counts, taken unchanged from the source, unlike
                ' decKOSU above, which is their difference.
                gudtIniValue(intLoop).decNowSIIRE = objHACY.mudtM(intLoop).decSIKOSU '今回仕入打消数-比較用
                gudtIniValue(intLoop).decH_KOSU = objHACY.mudtM(intLoop).decKOSU '発注個数-比較用


            End With

        Next

    End Sub

#End Region



End Class
