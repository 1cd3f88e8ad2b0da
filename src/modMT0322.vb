' Reads start-up settings, opens the shared Oracle connection, loads per-company switches from the
' system and name masters into module globals, and then serves the purchase-slip screens. Main
' calls fncStartMain and then fncInitDB, and the order matters: the second needs the company code
' and gobjCommDB set up by the first. After that, the helpers here expand set products into
' component lines, build and run the print queries, flag printed slips, and issue new JAN codes
' from a database sequence. All of them share the master objects and the g-prefixed globals
' declared at the end of the module, so each call changes state the others read.
Option Strict On

Imports System.Data.OracleClient
Imports clsCommDB
Imports cls共通
Imports MT0322.modMT0322MF_Get

Module modMT0322

#Region "プロシージャー定義"
    '初期処理（INI情報・DB接続情報の取得）
    Public Function fncStartMain() As Boolean
        Dim strMSG As String = ""

        ' The startup folder and program ID are handed to the common object before pfc共通開始 runs,
        ' so it starts with both already set.
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH
        gobjCommDB.mstrPGMID = gstrPGMID

        'INIセット、プログラム開始処理実行
        If gobjCommDB.pfc共通開始() = False Then
            ' If start-up fails, the user is warned and False goes back to Main, which exits
            ' without touching the database.
            strMSG = "プログラム開始できませんでした。強制終了いたします。"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        '初期処理情報取得
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        ' Each XML setting arrives as text and is converted with CInt, CLng or CBool. A value that
        ' will not convert throws here, because nothing in this method catches it.
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = CInt(gobjCommDB.Xml初期設定.Xml端末)
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
        gintIni複数起動 = CInt(gobjCommDB.Xml初期設定.Xml複数起動)
        '20120308 改行-s
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        ' Path settings are copied as text with no conversion, so an empty value stays empty.
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_READ_Last)
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = CInt(gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last)
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        '20120308 改行-e
        gintIni端末Level = CInt(gobjCommDB.Xml初期設定.Xml端末Level)
        gintIni担当Level = CInt(gobjCommDB.Xml初期設定.Xml担当Level)
        gintIniメンテMode = CInt(gobjCommDB.Xml初期設定.XmlメンテMode)
        gblnIni実行chk = CBool(gobjCommDB.Xml初期設定.Xml実行チェック)
        gintIniSuperPassWord = CInt(gobjCommDB.Xml初期設定.XmlSuperPassWord)
        gintIniPrintNo = CInt(gobjCommDB.Xml初期設定.XmlPrintNo)
        gintIni検索 = CInt(gobjCommDB.Xml初期設定.Xml検索)
        gintIni処理店舗 = CInt(gobjCommDB.Xml初期設定.Xml処理店舗)
        gintIni週開始曜日 = CInt(gobjCommDB.Xml初期設定.Xml週開始曜日)
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni合計検証 = CInt(gobjCommDB.Xml初期設定.Xml合計検証)
        gintIni複数実行 = CInt(gobjCommDB.Xml初期設定.Xml複数実行)
        gintIni履歴実行 = CInt(gobjCommDB.Xml初期設定.Xml履歴実行)
        gintIniMATE = CInt(gobjCommDB.Xml初期設定.XmlMATE)
        gintIni発仕分配 = CInt(gobjCommDB.Xml初期設定.Xml発仕分配)
        gintIni伝票変更Pass = CInt(gobjCommDB.Xml初期設定.Xml伝票変更Pass)
        gintIni伝票削除Pass = CInt(gobjCommDB.Xml初期設定.Xml伝票削除Pass)
        gintIni下代表示 = CInt(gobjCommDB.Xml初期設定.Xml下代表示)

        ' True is returned only after every setting above has been copied; fncInitDB reads
        ' gintIni会社 from here.
        Return True
    End Function

    ''' <summary>
    ''' Returns an empty string on success, or the message Main shows before exiting. It must run
    ''' after fncStartMain, because it uses gobjCommDB and the company code set there.
    ''' </summary>
    Public Function fncInitDB() As String

        'DB接続されていない場合はDB接続処理実行
        If gobjCommDB.mcnnMate.State = ConnectionState.Closed Then
            ' The connection is opened only when its state is Closed, so calling this again reuses
            ' a connection that is already open.
            If gobjCommDB.pfcDBOpen() = False Then
                Return "データベースに接続できませんでした。強制終了いたします。"
            End If
        End If

        'Classにコネクションを渡す
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        ' The master classes and look-up forms listed here all get the same connection object as
        ' gobjCommDB, so their queries run on that one connection.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjSYOHN.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjSETMF.mcnnMate = gobjCommDB.mcnnMate
        gobjTaxmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystem.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSName.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate
        gobjTag.mcnnMate = gobjCommDB.mcnnMate

        gobjHinban.mcnnMate = gobjCommDB.mcnnMate

        gobjSITZ.mcnnMate = gobjCommDB.mcnnMate
        gobjHACY.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        mobjDENP_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrmSyohn_Get.mcnnMate = gobjCommDB.mcnnMate

        'OracleCommon用コネクションの設定
        gobjTanto.mobjcommDB = gobjCommDB
        ' Each class also receives the common DB object itself, under whichever member name that
        ' class exposes.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjSYOHN.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjSETMF.mobjcommDB = gobjCommDB
        gobjTaxmf.mobjcommDB = gobjCommDB
        gobjSystem.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjSName.mobjcommDB = gobjCommDB
        gobjHinban.mobjcommDB = gobjCommDB
        gobjTag.mobjcommDB = gobjCommDB

        gobjSITZ.mobjcommDB = gobjCommDB
        gobjHACY.mobjcommDB = gobjCommDB

        gFrmMs_Get.mobjCmn = gobjCommDB
        mobjDENP_Get.gobjCommDB = gobjCommDB
        gFrmSyohn_Get.mobjCmn = gobjCommDB

        '稼働日＆システムマスター取得
        gobjCommDB.pfcGetSysdate()
        ' Start date and time are read off the common object right after pfcGetSysdate fills them.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time
        With (gobjSystem)
            ' The system master is cleared and then looked up by company alone; a missing row ends
            ' start-up with the message below.
            Call .subシステム_Clear_All()
            .mudtSYSTM(0).mintKAISYA = gintIni会社
            If .fncシステム_get() Then
                ' Lock date, rounding mode and company name come from slot 0. The slip line limit
                ' is replaced only when the master holds a positive value, otherwise the default
                ' of 100 stays.
                gintLockDate = .mudtSYSTM(0).mintSIRLOCK
                gint端数処理 = .mudtSYSTM(0).mintHASU
                gstrCompany = .mudtSYSTM(0).mstrNM
                '一回の伝票で入力可能なJAN code数をmaxとする
                If .mudtSYSTM(0).mintSIDENGYO > 0 Then gintMAX仕入伝票行 = .mudtSYSTM(0).mintSIDENGYO
            Else
                ' A non-empty return tells Main to show this text and stop.
                Return "システムマスター情報の取得に失敗しました。強制終了します。"
            End If
        End With

        ' Each block below sets company, main key 999 and a sub code on slot 0, stores a default,
        ' and overwrites it only when fncその他名_get finds the row. A missing setting therefore
        ' leaves its default.
        With gobjSName
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 23
            ' gblnUse starts True and turns False when VALUE1 of sub 23 is above zero, the reverse
            ' of the flags that follow.
            gblnUse = True
            If .fncその他名_get() Then If CDec(0) < .mudtSNAME(0).mdecVALUE1 Then gblnUse = False
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 34
            gbln数量小数桁 = False
            ' Sub 34 turns on decimal quantities when VALUE1 is positive.
            If .fncその他名_get() Then If CDec(0) < .mudtSNAME(0).mdecVALUE1 Then gbln数量小数桁 = True
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40
            gintSyohnTenpoLock = 0
            ' Sub 40 becomes the store lock. At 1 it makes the set and product look-ups and the
            ' print joins use store 0, and the value is also pushed into gobjSYOHN.
            If .fncその他名_get() Then gintSyohnTenpoLock = CInt(.mudtSNAME(0).mdecVALUE1)
            gobjSYOHN.mintSyohnTenpoLock = gintSyohnTenpoLock
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 48
            gintJan1Hedda = 0
            gintJan2Hedda = 0
            ' Sub 48 supplies the two JAN prefixes; both stay 0 when the row is missing.
            If .fncその他名_get() Then
                gintJan1Hedda = CInt(.mudtSNAME(0).mdecVALUE1)
                gintJan2Hedda = CInt(.mudtSNAME(0).mdecVALUE2)
            End If
            ' The first prefix must print as exactly two characters. 45 passes, while 0 (the value
            ' when sub 48 is missing) or 5 gives one character and stops start-up with this
            ' message.
            If gintJan1Hedda.ToString().Length <> 2 Then Return "ＪＡＮコード作成パラメータ(先頭２桁）が不正です。" & vbCrLf & _
                                                                "              強制終了いたします。"
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 49
            gblnColorNameType = False
            ' Subs 49 and 50 decide whether color and size names on prints are kept as stored
            ' (True) or looked up again in subSetColorSizeNM (False).
            If .fncその他名_get() And CDec(0) < .mudtSNAME(0).mdecVALUE1 Then gblnColorNameType = True
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 50
            gblnSizeNameType = False
            If .fncその他名_get() And CDec(0) < .mudtSNAME(0).mdecVALUE1 Then gblnSizeNameType = True

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 61
            gintPricePrint = 0
            ' Sub 61 is copied as an integer price-print mode; it is not read anywhere in this
            ' module.
            If .fncその他名_get() Then gintPricePrint = CInt(.mudtSNAME(0).mdecVALUE1)

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 68
            gintS_DateMode = 0
            ' Sub 68 is copied as an integer processing-date mode.
            If .fncその他名_get() Then gintS_DateMode = CInt(.mudtSNAME(0).mdecVALUE1)

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 76
            gint小数端数計算 = 0
            ' Sub 76 is the rounding mode handed to fncRound when fncAdd仕入バラ computes line totals.
            If .fncその他名_get() Then gint小数端数計算 = CInt(.mudtSNAME(0).mdecVALUE1)

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 94
            gblnSyohnFlag = False
            If .fncその他名_get() And CDec(0) < .mudtSNAME(0).mdecVALUE1 Then gblnSyohnFlag = True

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 301
            gintCheck差額 = 0
            ' Sub 301 is copied only when it is positive; zero or a negative VALUE1 leaves 0.
            If .fncその他名_get() And CDec(0) < .mudtSNAME(0).mdecVALUE1 Then gintCheck差額 = CInt(.mudtSNAME(0).mdecVALUE1)

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 168
            gintTagNDATE = 0
            ' Sub 168 is read by fncAdd仕入バラ: at 2, a component line takes its date from the
            ' product's mintSSDATE.
            If .fncその他名_get() Then gintTagNDATE = CInt(.mudtSNAME(0).mdecVALUE1)

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 170
            gintMakerZero = 0
            If .fncその他名_get() Then gintMakerZero = CInt(.mudtSNAME(0).mdecVALUE1)

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 171
            gintJan1Type = 0
            ' Sub 171 at 1 switches fncGetNewJAN to the code built from supplier and date digits.
            If .fncその他名_get() Then gintJan1Type = CInt(.mudtSNAME(0).mdecVALUE1)

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 179
            gblnEnableLockDate_SDate = True
            gblnEnableLockDate_DDate = True
            ' Sub 179 leaves both lock checks on by default. When the row exists, CBool makes each
            ' decimal False only for 0, so 2 counts as True just like 1.
            If .fncその他名_get() Then
                gblnEnableLockDate_SDate = CBool(.mudtSNAME(0).mdecVALUE1)
                gblnEnableLockDate_DDate = CBool(.mudtSNAME(0).mdecVALUE2)
            End If

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 183
            gbln部門名優先 = False
            If .fncその他名_get() And CDec(0) < .mudtSNAME(0).mdecVALUE1 Then gbln部門名優先 = True

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 212
            gbln原価小数桁 = False
            ' AndAlso skips the VALUE1 comparison when the look-up fails.
            If .fncその他名_get() AndAlso CDec(0) < .mudtSNAME(0).mdecVALUE1 Then gbln原価小数桁 = True

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 265
            gstr委託印 = ""
            ' The consignment mark is set only when VALUE1 is exactly 1; 2 or any other value
            ' leaves it empty.
            If .fncその他名_get() AndAlso .mudtSNAME(0).mdecVALUE1 = CDec(1) Then gstr委託印 = "＊"

            gblnMultiSelect = False
            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 274
            If .fncその他名_get() And CDec(0) < .mudtSNAME(0).mdecVALUE1 Then gblnMultiSelect = True

            .mudtSNAME(0).mintKAISYA = gintIni会社
            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 312
            gblnUpdateHedda = False
            ' Sub 312 turns on updating of printed slips' detail lines only when VALUE1 is
            ' positive.
            If .fncその他名_get() And CDec(0) < .mudtSNAME(0).mdecVALUE1 Then gblnUpdateHedda = True
            '画面表示順
            gintDispSort_03 = 0
            gintDispSort_07 = 0
            gintDispSort_06 = 0
            gintDispSort_05 = 0
            gintDispSort_08 = 0
            gintDispSort_09 = 0
            gintDispSort_14 = 0
            gintDispSort_22 = 0
            gintDispSort_23 = 0
            gintDispSort_1308 = 0
            gintDispSort_1306 = 0
            gintDispSort_1303 = 0
            gintDispSort_10 = 0
            gintDispSort_04 = 0
            With gobjSName
                .mudtSNAME(0).mintKAISYA = gintIni会社
                .mudtSNAME(0).mintMAIN = 999
                .mudtSNAME(0).mlngSUB = 101
                If .fncその他名_get() Then gintDispSort_03 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 102
                If .fncその他名_get() Then gintDispSort_07 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 103
                If .fncその他名_get() Then gintDispSort_06 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 104
                If .fncその他名_get() Then gintDispSort_05 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 105
                If .fncその他名_get() Then gintDispSort_08 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 106
                If .fncその他名_get() Then gintDispSort_09 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 107
                If .fncその他名_get() Then gintDispSort_14 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 108
                If .fncその他名_get() Then gintDispSort_22 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 109
                If .fncその他名_get() Then gintDispSort_23 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 110
                If .fncその他名_get() Then gintDispSort_1308 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 111
                If .fncその他名_get() Then gintDispSort_1306 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 112
                If .fncその他名_get() Then gintDispSort_1303 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 113
                If .fncその他名_get() Then gintDispSort_10 = CInt(.mudtSNAME(0).mdecVALUE1)
                .mudtSNAME(0).mlngSUB = 114
                If .fncその他名_get() Then gintDispSort_04 = CInt(.mudtSNAME(0).mdecVALUE1)
            End With
        End With
        With gFrmMs_Get
            If CInt(Replace(.ProductVersion, ".", "")) >= 2000 Then
                .intDispSort_03 = gintDispSort_03
                .intDispSort_07 = gintDispSort_07
                .intDispSort_06 = gintDispSort_06
                .intDispSort_05 = gintDispSort_05
                .intDispSort_08 = gintDispSort_08
                .intDispSort_09 = gintDispSort_09
                .intDispSort_14 = gintDispSort_14
                .intDispSort_22 = gintDispSort_22
                .intDispSort_23 = gintDispSort_23
                .intDispSort_1308 = gintDispSort_1308
                .intDispSort_1306 = gintDispSort_1306
                .intDispSort_1303 = gintDispSort_1303
                .intDispSort_10 = gintDispSort_10
                .intDispSort_04 = gintDispSort_04
            End If
        End With
        ' An empty string is how Main knows set-up succeeded.
        Return ""
    End Function

    ''' <summary>
    ''' Resets the caller's totals record in place, since it is passed ByRef: every count and amount
    ''' goes to zero and the memo becomes a single space rather than an empty string.
    ''' </summary>
    Public Sub subClearT(ByRef udtT As clsSITZ.ClsSITZ.Data_T)
        With udtT
            .intGYO = 0
            .lngTANTO = 0
            .decTKOSU = 0
            .decTDKEI = 0
            .decTDKEIS = 0
            .decTDKEIN = 0
            .decTUKEI = 0
            .decTUKEIS = 0
            .decTUKEIN = 0
            .decSZEI_TAISYO_D = 0
            .decSZEI_TAISYO_U = 0
            .decUZEI_TAISYO_D = 0
            .decUZEI_TAISYO_U = 0
            .decHZEI_TAISYO_D = 0
            .decHZEI_TAISYO_U = 0
            .decNEBIKI = 0
            .decSORYO = 0
            .decTAXKIN = 0
            .intITAK = 0
            .decSKEI = 0
            .lngTEGATA = 0
            .intTEDATE = 0
            .decTESURYO = 0
            .lngZAN = 0
            .strMEMO = " "
            .intDENPR = 0
        End With
    End Sub

    ''' <summary>
    ''' Expands one set line udtM into component lines appended to lstBara. It returns the component
    ''' count, passes on fncGetAll's result unchanged when that is zero or negative, or returns -1
    ''' when a component is missing from the product master. Lines added before such a failure stay
    ''' in the list.
    ''' </summary>
    Public Function fncAdd仕入バラ(ByVal udtM As clsSITZ.ClsSITZ.Data_M, ByRef lstBara As List(Of clsSITZ.ClsSITZ.Data_M), intTenpo As Integer) As Integer
        Dim blnRet As Boolean
        Dim i As Integer = 0
        Dim udtTmp As New clsSITZ.ClsSITZ.Data_M
        Dim intCNT As Integer
        i = 0

        ' With store lock 1, the set master is read under store 0 instead of intTenpo.
        With gobjSETMF
            .mintKaisya = gintIni会社
            .mintTenpo = intTenpo
            .mlngCd = udtM.lngJAN
            If gintSyohnTenpoLock = 1 Then
                .mintTenpo = 0
            End If
        End With

        intCNT = gobjSETMF.fncGetAll()

        ' No components, or a failed read, returns straight away without touching lstBara.
        If intCNT <= 0 Then Return intCNT

        ' Components sit at indexes 1 to intCNT of mudtSETMF, not starting at 0.
        For i = 1 To intCNT
            ' The product record is cleared before each look-up, so no field from the previous
            ' component carries over.
            gobjSYOHN.sub商品_Clear_All()
            With gobjSYOHN
                .mudtSYOHN(0).mintKAISYA = gintIni会社
                .mudtSYOHN(0).mintTENPO = intTenpo
                .mudtSYOHN(0).mlngCD = gobjSETMF.mudtSETMF(i).mlngJAN
                blnRet = gobjSYOHN.fnc商品_get()
            End With
            If blnRet = True Then
                ' Line number and order method come from the set line. BGYO takes the component's
                ' row in the set, and the print queries keep only rows with BGYO = 0.
                udtTmp.intLine = udtM.intLine
                udtTmp.intMKUBN = gobjSYOHN.mudtSYOHN(0).mintSETKUB
                udtTmp.intBGYO = gobjSETMF.mudtSETMF(i).mintGYO
                udtTmp.intMAKER = gobjSYOHN.mudtSYOHN(0).mintMAKER
                udtTmp.intBUMON = gobjSYOHN.mudtSYOHN(0).mintBUMON
                udtTmp.lngJAN = gobjSETMF.mudtSETMF(i).mlngJAN
                udtTmp.intTOKUBAI = 0

                udtTmp.intHAHOU = udtM.intHAHOU
                udtTmp.intITAK = gobjSYOHN.mudtSYOHN(0).mintITAK
                udtTmp.intTAXKUBN = gobjSYOHN.mudtSYOHN(0).mintSIRTAX
                ' Quantity scales with the set line: 2 per set on a 3-set line gives 6.
                udtTmp.decKOSU = gobjSETMF.mudtSETMF(i).mdecKOSU * udtM.decKOSU
                ' Unit prices come from the set master, not from the product record.
                udtTmp.decDKIN = gobjSETMF.mudtSETMF(i).mdecDKIN
                udtTmp.decDKINS = gobjSETMF.mudtSETMF(i).mdecDKINS
                udtTmp.decUKIN = gobjSETMF.mudtSETMF(i).mdecUKIN
                udtTmp.decUKINS = gobjSETMF.mudtSETMF(i).mdecUKINS
                ' Each total is unit price times quantity, rounded to 0 decimals under the mode
                ' from sub 76. For example, 120 × 6 = 720 needs no rounding, while 33.5 × 3 =
                ' 100.5 is rounded according to that mode.
                udtTmp.decDKEI = fncRound(udtTmp.decDKIN * udtTmp.decKOSU, 0, gint小数端数計算)
                udtTmp.decDKEIS = fncRound(udtTmp.decDKINS * udtTmp.decKOSU, 0, gint小数端数計算)
                udtTmp.decUKEI = fncRound(udtTmp.decUKIN * udtTmp.decKOSU, 0, gint小数端数計算)
                udtTmp.decUKEIS = fncRound(udtTmp.decUKINS * udtTmp.decKOSU, 0, gint小数端数計算)
                '仮組フラグは使わないので、Ｎをセット
                udtTmp.intZKOSIN = 0
                ' The parent line's tax kind picks which prices fill the N fields: 0 takes the
                ' plain ones, 1 and 2 take the S ones, and any other value assigns none of them.
                Select Case udtM.intTAXKUBN
                    Case 0
                        udtTmp.decDKINN = udtTmp.decDKIN
                        udtTmp.decUKINN = udtTmp.decUKIN
                        udtTmp.decDKEIN = udtTmp.decDKEI
                        udtTmp.decUKEIN = udtTmp.decUKEI
                    Case 1
                        udtTmp.decDKINN = udtTmp.decDKINS
                        udtTmp.decUKINN = udtTmp.decUKINS
                        udtTmp.decDKEIN = udtTmp.decDKEIS
                        udtTmp.decUKEIN = udtTmp.decUKEIS
                    Case 2
                        udtTmp.decDKINN = udtTmp.decDKINS
                        udtTmp.decUKINN = udtTmp.decUKINS
                        udtTmp.decDKEIN = udtTmp.decDKEIS
                        udtTmp.decUKEIN = udtTmp.decUKEIS
                End Select
                udtTmp.intchkDelete = 0
                ' Cost totals copy the rounded line totals. Unlike the block above, KKEIN follows
                ' the component's own tax kind, so only 1 takes the S total.
                udtTmp.decKKEI = udtTmp.decDKEI
                udtTmp.decKKEIS = udtTmp.decDKEIS
                If udtTmp.intTAXKUBN = 1 Then
                    udtTmp.decKKEIN = udtTmp.decKKEIS
                Else
                    udtTmp.decKKEIN = udtTmp.decKKEI
                End If
                udtTmp.decPKEIN = 0
                ' DKEI is already rounded to whole units, so CInt keeps its value as an integer
                ' cost.
                udtTmp.intGENKA = CInt(udtTmp.decDKEI)

                ' Names are cut to byte widths: 30 for the product and 20 for the maker name.
                udtTmp.strNAME = fncTrimByteSize(gobjSYOHN.mudtSYOHN(0).mstrNM, 30)
                udtTmp.strHINKUBNNM = fncGetNM_MyTable(gdtbMAKER, udtTmp.intMAKER)
                udtTmp.strHINKUBNNM = fncTrimByteSize(udtTmp.strHINKUBNNM, 20)
                udtTmp.strKISETUNM = fncGetNM_MyTable(gdtb季節, udtTmp.intKISETU)
                udtTmp.strBUMONNM = fncGetNM_MyTable(gdtbBUMON, udtTmp.intBUMON)

                ' Only mode 2 of sub 168 copies the product's date onto the component line.
                If gintTagNDATE = 2 Then
                    udtTmp.intNDATE = gobjSYOHN.mudtSYOHN(0).mintSSDATE
                End If

                udtTmp.intTAG_Flag = 0  '未印字


                udtTmp.intALL_DKIN_Chg = 0

                lstBara.Add(udtTmp)
            Else
                ' A component missing from the product master ends the loop and makes the whole
                ' call return -1.
                intCNT = -1
                Exit For
            End If
        Next

        ' On success this equals the number of lines appended.
        Return intCNT
    End Function

    ''' <summary>
    ''' Runs strSQL into gdtbPrint, fixes names and signs, shows the report in frmView, and returns
    ''' True only when that dialog closes with Yes. No rows or a failed query give False, with a
    ''' message shown only for no rows.
    ''' </summary>
    Public Function fncPrint(ByVal CntFP As cntFkeyPanel.cntFkeyPanel,
                             ByVal strSQL As String) As Boolean
        Dim lngCNT As Integer = -1
        Dim rptPrint As rptSITZ
        Dim strMSG As String = ""

        ' The panel shows the gathering message and a progress bar that starts at 0 of 100.
        CntFP.mcntFPstrMsg = " 印刷データ収集中・・・"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()
        CntFP.mcntFPintPbar(0) = 100
        CntFP.mcntFPintPbar(1) = 0

        ' The print table is created once and kept, so later calls reuse the same table. COLOR_NM
        ' and SIZE_NM are declared up front with a 20-character limit.
        If gdtbPrint Is Nothing Then
            gdtbPrint = New DataTable
            gdtbPrint.Columns.Add("COLOR_NM", GetType(String))
            gdtbPrint.Columns("COLOR_NM").MaxLength = 20
            gdtbPrint.Columns("COLOR_NM").DefaultValue = ""
            gdtbPrint.Columns.Add("SIZE_NM", GetType(String))
            gdtbPrint.Columns("SIZE_NM").MaxLength = 20
            gdtbPrint.Columns("SIZE_NM").DefaultValue = "                     "
        End If

        ' Returns the row count, or a negative value when the query fails.
        lngCNT = gobjSITZ.FncSQL_DataTable_EXEC(strSQL, gdtbPrint)

        '印刷する明細がなかった場合は処理終了
        If lngCNT = 0 Then
            strMSG = "印刷する伝票はありません。"
            MessageBox.Show(strMSG, "確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        ElseIf lngCNT < 0 Then
            Return False
        End If

        ' Names and signs are fixed before the report is bound, so the preview shows the final
        ' values.
        Call subSetColorSizeNM(gdtbPrint)

        CntFP.mcntFPintPbar(1) = 30
        CntFP.cntsubFP_Disp(6)

        ' A fresh report is built on each call, printed landscape and previewed in frmView's
        ' viewer.
        rptPrint = New rptSITZ()
        rptPrint.DataSource = gdtbPrint
        rptPrint.Document.Printer.Landscape = True
        frmView.Viewer1.Document = rptPrint.Document
        rptPrint.Run()

        CntFP.mcntFPintPbar(1) = 100
        CntFP.cntsubFP_Disp(6)

        ' Yes is the result when the preview is closed by printing; any other close counts as not
        ' printed.
        If frmView.ShowDialog() = Windows.Forms.DialogResult.Yes Then '印刷にて閉じると
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Builds the query for every live slip on this store and terminal that is waiting to print
    ''' (header DENPR = 1). It yields one row per parent line (BGYO = 0), with the header totals
    ''' attached to each row.
    ''' </summary>
    Public Function fncMakePrintSQL(ByVal intTenpo As Integer) As String

        Dim strSQL As String = ""

        strSQL = strSQL & " SELECT "
        strSQL = strSQL & "   NVL(A.KUBN    ,0 ) AS KUBN    "
        strSQL = strSQL & "  ,NVL(A.TENPO   ,0 ) AS TENPO   "
        strSQL = strSQL & "  ,NVL(C.NM   ,' '  ) AS TENPO_NM "
        strSQL = strSQL & "  ,NVL(D.NM   ,' '  ) AS SIIRE_NM "
        strSQL = strSQL & "  ,NVL(A.DDATE   ,0 ) AS DDATE  "
        strSQL = strSQL & "  ,NVL(A.DENP    ,0 ) AS DENP   "
        strSQL = strSQL & "  ,NVL(G.MEMO  ,' ' ) AS MEMO "
        strSQL = strSQL & "  ,NVL(A.GYO     ,0 ) AS GYO    "
        strSQL = strSQL & "  ,NVL(A.TANTO   ,0 ) AS TANTO  "
        strSQL = strSQL & "  ,NVL(E.NM   ,' '  ) AS TANTO_NM "
        strSQL = strSQL & "  ,NVL(A.JAN     ,0 ) AS JAN    "
        strSQL = strSQL & "  ,NVL(A.BUMON   ,0 ) AS BUMON  "
        strSQL = strSQL & "  ,NVL(B.NM     ,' ') AS JAN_NM "
        strSQL = strSQL & "  ,NVL(F.NM     ,' ') AS BUMON_NM "
        strSQL = strSQL & "  ,NVL(A.KOSU    ,0 ) AS KOSU   "
        strSQL = strSQL & "  ,NVL(A.DKINN   ,0 ) AS DKINN  "
        strSQL = strSQL & "  ,NVL(A.UKINN   ,0 ) AS UKINN  "
        strSQL = strSQL & "  ,NVL(A.DKEIN   ,0 ) AS DKEIN  "
        strSQL = strSQL & "  ,NVL(A.UKEIN   ,0 ) AS UKEIN  "
        strSQL = strSQL & "  ,NVL(A.HINBAN ,' ') AS HINBAN "
        strSQL = strSQL & "  ,NVL(A.COLOR ,' ' ) AS COLOR_NM "
        strSQL = strSQL & "  ,NVL(A.SSIZE ,' ' ) AS SIZE_NM "
        strSQL = strSQL & "  ,NVL(A.COLONO  ,0 ) AS COLONO "
        strSQL = strSQL & "  ,NVL(A.SIZENO  ,0 ) AS SIZENO "
        'add start 20121015 接続伝票で同じ伝票を印刷してしまう 
        strSQL = strSQL & "  ,NVL(G.TKOSU    ,0 ) AS TKOSU   "
        strSQL = strSQL & "  ,NVL(G.TDKEIN   ,0 ) AS TDKEIN  "
        strSQL = strSQL & "  ,NVL(G.TUKEIN   ,0 ) AS TUKEIN  "
        strSQL = strSQL & "  ,NVL(G.ITAK     ,0 ) AS ITAK  "
        'add end 20121015
        strSQL = strSQL & " FROM SITZM A, SYOHN B, TENPO C, SIIRE D, TANTO E, BUMON F, SITZT G"
        strSQL = strSQL & " WHERE "
        ''20131010 明細と小計のジョイン条件にKUBNを追加-s
        strSQL = strSQL & "      A.KAISYA  = G.KAISYA "
        strSQL = strSQL & "  AND A.S_DATE  = G.S_DATE "
        strSQL = strSQL & "  AND A.TENPO  = G.TENPO "
        strSQL = strSQL & "  AND A.KUBN  = G.KUBN "
        strSQL = strSQL & "  AND A.SIIRE  = G.SIIRE "
        strSQL = strSQL & "  AND A.SEQ  = G.SEQ "
        strSQL = strSQL & "  AND A.DDATE  = G.DDATE "
        strSQL = strSQL & "  AND A.DENP  = G.DENP "
        '明細にバラ行がある場合小計の計算が不正になる
        '親行＋子行　を一括りとして扱い、　TGYOを使用
        'その場合　子行は仕入データ以外と考え、　Bgyoを使用していないので
        '親行のみ印刷するよう修正
        strSQL = strSQL & "  AND A.BGYO = 0 "
        ''20131010 明細と小計のジョイン条件にKUBNを追加-e
        strSQL = strSQL & "  AND G.KAISYA = " & gintIni会社.ToString
        ' Company, store and terminal are numbers concatenated into the text.
        strSQL = strSQL & "  AND G.TENPO = " & intTenpo.ToString
        strSQL = strSQL & "  AND G.DENPR = 1 "
        ' A header counts as live when DELDATE is 0 or 99999999.
        strSQL = strSQL & "  AND (G.DELDATE = 0 OR G.DELDATE = 99999999)"
        strSQL = strSQL & "  AND G.TNMTNO = " & gintIni端末.ToString
        ' The (+) marks make B to F outer joins, so a line whose product, store, supplier, staff
        ' or department row is missing still prints, with NVL's blank or zero in place of the
        ' name.
        strSQL = strSQL & "  AND A.KAISYA = B.KAISYA(+)"
        ' Under store lock 1, products are joined on store 0, matching the look-ups in fncAdd仕入バラ.
        If gintSyohnTenpoLock = 1 Then
            strSQL = strSQL & "  AND 0 = B.TENPO(+)"
        Else
            strSQL = strSQL & "  AND A.TENPO  = B.TENPO(+)"
        End If
        strSQL = strSQL & "  AND A.JAN    = B.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = C.KAISYA(+)"
        strSQL = strSQL & "  AND A.TENPO = C.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = D.KAISYA(+)"
        strSQL = strSQL & "  AND A.SIIRE = D.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = E.KAISYA(+)"
        strSQL = strSQL & "  AND A.TANTO = E.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = F.KAISYA(+)"
        strSQL = strSQL & "  AND A.BUMON  = F.CD(+)"
        ' Rows come grouped by kind, store, supplier, slip date and slip number, with lines in GYO
        ' order.
        strSQL = strSQL & " ORDER BY A.KUBN, A.TENPO, A.SIIRE, A.DDATE, A.DENP, A.GYO "

        Return strSQL
    End Function

    ''' <summary>
    ''' Uses the same columns and joins as fncMakePrintSQL but selects only the single slip whose
    ''' key is in gobjSITZ.mudtKey, with no print-flag or terminal filter. The key must be filled in
    ''' before this is called.
    ''' </summary>
    Public Function fncMakeNowSQL() As String

        Dim strSQL As String = ""

        strSQL = strSQL & " SELECT "
        strSQL = strSQL & "   NVL(A.KUBN    ,0 ) AS KUBN    "
        strSQL = strSQL & "  ,NVL(A.TENPO   ,0 ) AS TENPO   "
        strSQL = strSQL & "  ,NVL(C.NM   ,' '  ) AS TENPO_NM "
        strSQL = strSQL & "  ,NVL(D.NM   ,' '  ) AS SIIRE_NM "
        strSQL = strSQL & "  ,NVL(A.DDATE   ,0 ) AS DDATE  "
        strSQL = strSQL & "  ,NVL(A.DENP    ,0 ) AS DENP   "
        strSQL = strSQL & "  ,NVL(G.MEMO  ,' ' ) AS MEMO "
        strSQL = strSQL & "  ,NVL(A.GYO     ,0 ) AS GYO    "
        strSQL = strSQL & "  ,NVL(A.TANTO   ,0 ) AS TANTO  "
        strSQL = strSQL & "  ,NVL(E.NM   ,' '  ) AS TANTO_NM "
        strSQL = strSQL & "  ,NVL(A.JAN     ,0 ) AS JAN    "
        strSQL = strSQL & "  ,NVL(A.BUMON   ,0 ) AS BUMON  "
        strSQL = strSQL & "  ,NVL(B.NM     ,' ') AS JAN_NM "
        strSQL = strSQL & "  ,NVL(F.NM     ,' ') AS BUMON_NM "
        strSQL = strSQL & "  ,NVL(A.KOSU    ,0 ) AS KOSU   "
        strSQL = strSQL & "  ,NVL(A.DKINN   ,0 ) AS DKINN  "
        strSQL = strSQL & "  ,NVL(A.UKINN   ,0 ) AS UKINN  "
        strSQL = strSQL & "  ,NVL(A.DKEIN   ,0 ) AS DKEIN  "
        strSQL = strSQL & "  ,NVL(A.UKEIN   ,0 ) AS UKEIN  "
        strSQL = strSQL & "  ,NVL(A.HINBAN ,' ') AS HINBAN "
        strSQL = strSQL & "  ,NVL(A.COLOR ,' ' ) AS COLOR_NM "
        strSQL = strSQL & "  ,NVL(A.SSIZE ,' ' ) AS SIZE_NM "
        strSQL = strSQL & "  ,NVL(A.COLONO  ,0 ) AS COLONO "
        strSQL = strSQL & "  ,NVL(A.SIZENO  ,0 ) AS SIZENO "
        'add start 20121015 接続伝票で同じ伝票を印刷してしまう 
        strSQL = strSQL & "  ,NVL(G.TKOSU    ,0 ) AS TKOSU   "
        strSQL = strSQL & "  ,NVL(G.TDKEIN   ,0 ) AS TDKEIN  "
        strSQL = strSQL & "  ,NVL(G.TUKEIN   ,0 ) AS TUKEIN  "
        strSQL = strSQL & "  ,NVL(G.ITAK     ,0 ) AS ITAK  "
        'add end 20121015
        strSQL = strSQL & " FROM SITZM A, SYOHN B, TENPO C, SIIRE D, TANTO E, BUMON F, SITZT G"
        strSQL = strSQL & " WHERE "
        ''20131010 明細と小計のジョイン条件にKUBNを追加-s
        strSQL = strSQL & "      A.KAISYA  = G.KAISYA "
        strSQL = strSQL & "  AND A.S_DATE  = G.S_DATE "
        strSQL = strSQL & "  AND A.TENPO  = G.TENPO "
        strSQL = strSQL & "  AND A.KUBN  = G.KUBN "
        strSQL = strSQL & "  AND A.SIIRE  = G.SIIRE "
        strSQL = strSQL & "  AND A.SEQ  = G.SEQ "
        strSQL = strSQL & "  AND A.DDATE  = G.DDATE "
        strSQL = strSQL & "  AND A.DENP  = G.DENP "
        '明細にバラ行がある場合小計の計算が不正になる
        '親行＋子行　を一括りとして扱い、　TGYOを使用
        'その場合　子行は仕入データ以外と考え、　Bgyoを使用していないので
        '親行のみ印刷するよう修正
        strSQL = strSQL & "  AND A.BGYO = 0 "
        ''20131010 明細と小計のジョイン条件にKUBNを追加-e
        strSQL = strSQL & "  AND G.KAISYA = " & gintIni会社.ToString
        strSQL = strSQL & "  AND (G.DELDATE = 0 OR G.DELDATE = 99999999)"
        With gobjSITZ
            ' All seven key parts, including SEQ and S_DATE, must match, and each is concatenated
            ' as a number.
            strSQL = strSQL & "  AND G.S_DATE   = " & .mudtKey.intS_DATE.ToString
            strSQL = strSQL & "  AND G.TENPO   = " & .mudtKey.intTENPO.ToString
            strSQL = strSQL & "  AND G.KUBN   = " & .mudtKey.intKUBN.ToString
            strSQL = strSQL & "  AND G.SIIRE   = " & .mudtKey.intSIIRE.ToString
            strSQL = strSQL & "  AND G.DDATE   = " & .mudtKey.intDDATE.ToString
            strSQL = strSQL & "  AND G.DENP   = " & .mudtKey.intDENP.ToString
            strSQL = strSQL & "  AND G.SEQ   = " & .mudtKey.intSEQ.ToString
        End With
        strSQL = strSQL & "  AND A.KAISYA = B.KAISYA(+)"
        If gintSyohnTenpoLock = 1 Then
            strSQL = strSQL & "  AND 0 = B.TENPO(+)"
        Else
            strSQL = strSQL & "  AND A.TENPO  = B.TENPO(+)"
        End If
        strSQL = strSQL & "  AND A.JAN    = B.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = C.KAISYA(+)"
        strSQL = strSQL & "  AND A.TENPO = C.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = D.KAISYA(+)"
        strSQL = strSQL & "  AND A.SIIRE = D.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = E.KAISYA(+)"
        strSQL = strSQL & "  AND A.TANTO = E.CD(+)"
        strSQL = strSQL & "  AND A.KAISYA = F.KAISYA(+)"
        strSQL = strSQL & "  AND A.BUMON  = F.CD(+)"
        strSQL = strSQL & " ORDER BY A.KUBN, A.TENPO, A.SIIRE, A.DDATE, A.DENP, A.GYO "

        Return strSQL
    End Function

    ''' <summary>
    ''' Rewrites each row of the print table in place before it is bound to the report.
    ''' </summary>
    Private Sub subSetColorSizeNM(ByRef dtbPrint As DataTable)
        Dim intKUBN As Integer
        For Each drwPrint As DataRow In dtbPrint.Rows
            If gblnColorNameType = False Then
                ' With gblnColorNameType False, the stored color text is replaced by the name
                ' found for COLONO in gdtbColor.
                drwPrint!COLOR_NM = fncGetNM_MyTable(gdtbColor, drwPrint.Item("COLONO"))
            End If
            If gblnSizeNameType = False Then
                ' With gblnSizeNameType False, the size name comes from the name master under main
                ' key 6, using SIZENO as the sub key.
                drwPrint!SIZE_NM = fncGetSIZE_NM(6, CInt(drwPrint.Item("SIZENO")))
            End If
            intKUBN = CInt(drwPrint.Item("KUBN"))
            ' Kinds 2 and 12 have their quantity and amounts negated for printing, so KOSU 5
            ' becomes -5; the header totals TKOSU, TDKEIN and TUKEIN are negated the same way.
            If intKUBN = 2 Or intKUBN = 12 Then
                drwPrint!KOSU = -1 * CDec(drwPrint.Item("KOSU"))
                drwPrint!DKEIN = -1 * CDec(drwPrint.Item("DKEIN"))
                drwPrint!UKEIN = -1 * CDec(drwPrint.Item("UKEIN"))
                'add start 20121015 接続伝票で同じ伝票を印刷してしまう 
                drwPrint!TKOSU = -1 * CDec(drwPrint.Item("TKOSU"))
                drwPrint!TDKEIN = -1 * CDec(drwPrint.Item("TDKEIN"))
                drwPrint!TUKEIN = -1 * CDec(drwPrint.Item("TUKEIN"))
                'add end 20121015
            End If
        Next

    End Sub

    ''' <summary>
    ''' Marks the terminal's slips as printed and returns what FncSITZ_Update_DENPR reports;
    ''' fncPrint should have returned True first, but this method does not check that.
    ''' </summary>
    Public Function fncUpdatePrintFlg(ByVal CntFP As cntFkeyPanel.cntFkeyPanel) As Boolean
        CntFP.mcntFPstrMsg = " 印刷済フラグ更新中・・・"
        CntFP.cntsubFP_Disp(5)
        CntFP.Refresh()

        With gobjSITZ
            .mintKaisya = gintIni会社
            .mstrPGMID = gstrPGMID
        End With
        ' The terminal number scopes the update, the same filter fncMakePrintSQL uses through
        ' G.TNMTNO.
        Return gobjSITZ.FncSITZ_Update_DENPR(gintIni端末)
    End Function

    ''' <summary>
    ''' Checks that a set JAN has components and that each one exists in the product master. It
    ''' returns "" when all are found, otherwise the first failure's message.
    ''' </summary>
    Public Function fncCheck_Bara(intTenpo As Integer, lngJAN As Long) As String
        Dim i As Integer = 0
        Dim intCNT As Integer

        With gobjSETMF
            .mintKaisya = gintIni会社
            .mintTenpo = intTenpo
            .mlngCd = lngJAN
            If gintSyohnTenpoLock = 1 Then
                .mintTenpo = 0
            End If
        End With

        intCNT = gobjSETMF.fncGetAll()

        ' Zero or a negative count from fncGetAll both give the no-components message.
        If intCNT <= 0 Then Return "セットマスターにバラ商品の登録がありません。"

        ' Components are read from indexes 1 to intCNT, the same as in fncAdd仕入バラ.
        For i = 1 To intCNT
            With gobjSYOHN
                .mintKaisya = gintIni会社
                .mintTenpo = intTenpo
                .mlngCd = gobjSETMF.mudtSETMF(i).mlngJAN
            End With
            ' The first missing component ends the check.
            If gobjSYOHN.fncSyohn_Check() = False Then
                Return "商品マスターに該当バラ商品の登録がありません。"
            End If
        Next

        Return ""

    End Function

    ''' <summary>
    ''' Returns a JAN not yet used in SYOHN for this company, 0 when the existence check fails, or
    ''' -2 when the sequence cannot be reset. Each pass takes the next sequence number, and the loop
    ''' ends only when a candidate passes fncＪＡＮ_Chk_Add and CheckJanExist reports 0.
    ''' </summary>
    Public Function fncGetNewJAN() As Long
        Dim lngJAN As Long = 0
        Dim i As Integer = 0

        Do
            '最新JAN取得
            gobjCommDB.pfcGetLabelSEQ_999()

            'チェックデジット取得
            gobj共通JAN.mlngInJAN = gintJan1Hedda * 10000000000L + gobjCommDB.mintLabelSEQ_999

            ' Before this branch, the input is prefix × 10000000000 + sequence, so prefix 45 and
            ' sequence 123 give 450000000123. Type 1 replaces it with the layout built below.
            If gintJan1Type = 1 Then
                ' Past 99999 (C_本部店舗) the sequence is dropped and recreated, and the loop draws
                ' again; a failed reset returns -2.
                If gobjCommDB.mintLabelSEQ_999 > C_本部店舗 Then
                    If ResetLabelSEQ_999() Then
                        Continue Do
                    Else    'error
                        Return -2
                    End If
                End If

                ' The type 1 layout is prefix (2) + supplier (3) + slip-date digits 5 and 6 plus
                ' 40 (2) + sequence (5). Prefix 45, supplier 7, digits 06 and sequence 123 give
                ' 450074600123. A supplier above 999 keeps all its digits and lengthens the code.
                Dim strSIIRE As String = gobjSITZ.mudtKey.intSIIRE.ToString("000")
                ' Substring(4, 2) needs the slip date to have at least six digits; a shorter value
                ' throws.
                Dim intDDATE As Integer = CInt(gobjSITZ.mudtKey.intDDATE.ToString.Substring(4, 2)) + 40
                gobj共通JAN.mlngInJAN = CLng(gintJan1Hedda.ToString("00") & _
                                             strSIIRE & _
                                             intDDATE.ToString("00") & _
                                             gobjCommDB.mintLabelSEQ_999.ToString("00000"))

            End If

            ' Only when the JAN object accepts the input does mlngOutJAN become a candidate;
            ' otherwise the loop simply takes the next sequence number.
            If gobj共通JAN.fncＪＡＮ_Chk_Add() Then
                lngJAN = gobj共通JAN.mlngOutJAN

                'check jan code exist
                i = CheckJanExist(lngJAN)

                ' A positive count means the code is taken, so the loop draws again.
                If i = 0 Then Exit Do      'not exist
                If i = -1 Then Return 0     'error
            End If
        Loop

        Return lngJAN

    End Function

    ''' <summary>
    ''' Counts SYOHN rows with this company and code: 0 means the code is free, a positive count
    ''' means it is taken, and -1 means the query failed after the SQL was logged. The reader is
    ''' closed whether or not the query threw.
    ''' </summary>
    Public Function CheckJanExist(lngJan As Long) As Integer
        Dim strSQL As String = ""
        Dim intRET As Integer = 0
        Dim OraReader As OracleClient.OracleDataReader = Nothing
        Dim OraCmd As New OracleClient.OracleCommand
        Dim Ex As Exception

        strSQL &= "select count(*) from SYOHN"
        strSQL &= String.Concat(" where KAISYA  = ", gintIni会社.ToString)
        strSQL &= String.Concat("   and CD = ", lngJan.ToString)

        Try
            With OraCmd
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
            End With
            OraReader = OraCmd.ExecuteReader()

            ' count(*) returns one row, so the first Read is enough.
            If OraReader.Read Then
                intRET = CInt(OraReader(0))
            End If

        Catch Ex
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL)
            intRET = -1
        End Try

        If OraReader IsNot Nothing AndAlso OraReader.IsClosed = False Then
            OraReader.Close()
        End If

        Return intRET

    End Function

    ''' <summary>
    ''' Returns 1 when the JAN is already a product of the given store, otherwise 2. It does not
    ''' apply the store lock.
    ''' </summary>
    Public Function fncGetJAN_Flag(intTenpo As Integer, lngJAN As Long) As Integer
        With gobjSYOHN
            .mintKaisya = gintIni会社
            .mintTenpo = intTenpo
            .mlngCd = lngJAN
            If .fncSyohn_Check() Then
                Return 1    '該当店舗の商品にJANあり
            Else
                Return 2    '当社内新規JAN
            End If
        End With
    End Function


    ''' <summary>
    ''' JANコード作成用のパラメータで同じ商品を探し
    ''' 同じ物が見つかった場合は、そのJANコードを返す
    ''' </summary>
    ''' <param name="udtM"></param>
    ''' <param name="intTenpo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fncGetSameDataJAN(udtM As clsSITZ.ClsSITZ.Data_M, intTenpo As Integer) As Long

        ' Returns the code of one live product (DELDATE 0, ROWNUM 1) in this company and store
        ' whose maker, part number, department, color, size and four prices equal udtM's. It
        ' returns 0 when none matches, or -1 after logging when the query fails.
        Dim strSQL As String = ""
        Dim OraReader As OracleClient.OracleDataReader = Nothing
        Dim OraCmd As New OracleClient.OracleCommand
        Dim Ex As Exception
        Dim lngJAN As Long = 0


        strSQL &= " select CD from SYOHN"
        strSQL &= String.Concat(" where KAISYA = ", gintIni会社.ToString)
        strSQL &= String.Concat("   and TENPO = ", intTenpo.ToString)
        strSQL &= String.Concat("   and MAKER = ", udtM.intMAKER.ToString)
        ' The text fields are bound as parameters, while the numeric fields are concatenated into
        ' the SQL.
        strSQL &= "   and HINBAN = :HINBAN"
        strSQL &= String.Concat("   and BUMON = ", udtM.intBUMON.ToString)
        strSQL &= "   and COLOR = :COLOR"
        strSQL &= "   and SSIZE = :SSIZE"
        strSQL &= String.Concat("   and UKIN = ", udtM.decUKIN.ToString)
        strSQL &= String.Concat("   and DKIN = ", udtM.decDKIN.ToString)
        strSQL &= String.Concat("   and UKINS = ", udtM.decUKINS.ToString)
        strSQL &= String.Concat("   and DKINS = ", udtM.decDKINS.ToString)
        strSQL &= "   and DELDATE = 0"
        strSQL &= "   and ROWNUM = 1"

        Try
            With OraCmd
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
                ' Nothing is replaced by an empty string before binding.
                .Parameters.AddWithValue("HINBAN", If(udtM.strHINBAN, ""))
                .Parameters.AddWithValue("COLOR", If(udtM.strCOLONAME, ""))
                .Parameters.AddWithValue("SSIZE", If(udtM.strSIZENAME, ""))
            End With
            OraReader = OraCmd.ExecuteReader()

            If OraReader.Read Then
                lngJAN = CLng(OraReader(0))
            End If

        Catch Ex
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL)
            lngJAN = -1
        End Try

        ' The reader is closed on both the success and the error path.
        If OraReader IsNot Nothing AndAlso OraReader.IsClosed = False Then
            OraReader.Close()
        End If

        Return lngJAN

    End Function
    ''' <summary>
    ''' Returns the name master's text for main key intMainKey and sub key intSIZENO, or "" when
    ''' there is no row. It overwrites gobjSName's key fields, the same object fncInitDB uses.
    ''' </summary>
    Public Function fncGetSIZE_NM(ByVal intMainKey As Integer, intSIZENO As Integer) As String

        With gobjSName

            .mintKaisya = gintIni会社
            .mintMain = intMainKey
            .mlngSub = intSIZENO

            If .fncSname_Check Then

                Return .mstrSname_Name

            Else
                Return ""
            End If

        End With

    End Function

    ''' <summary>
    ''' Drops and recreates LABELSEQ_999 as a cycling sequence from 1 to 99999. It returns True only
    ''' when both statements give 0 from oraWrite, and CREATE is skipped if DROP fails.
    ''' </summary>
    Public Function ResetLabelSEQ_999() As Boolean
        Dim blnCmp As Boolean = False

        Dim strSQL As String = ""

        strSQL = "DROP SEQUENCE LABELSEQ_999"
        If oraWrite(strSQL) = 0 Then
            strSQL = "CREATE SEQUENCE  LABELSEQ_999 MINVALUE 1 MAXVALUE 99999 CYCLE"
            If oraWrite(strSQL) = 0 Then
                blnCmp = True
            End If
        End If
        Return blnCmp
    End Function

    ''' <summary>
    ''' Runs one statement on the shared command of gobjCommDB and returns ExecuteNonQuery's result,
    ''' or -1 after logging the SQL under the product name if it throws.
    ''' </summary>
    Public Function oraWrite(ByVal strSQL As String) As Integer

        Dim lngRET As Integer = 0

        Try
            With gobjCommDB.mcmdMate
                .CommandType = CommandType.Text
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
            End With

            lngRET = gobjCommDB.mcmdMate.ExecuteNonQuery()
        Catch Ex As Exception
            gobjCommDB.psbログ出力ERR_LOG(Application.ProductName, strSQL)
            lngRET = -1
        End Try
        Return lngRET
    End Function

#End Region

#Region "定数宣言"

    ''' <summary>1:項目数</summary>
    Public Const C_MAX_項目 As Integer = 12

    ''' <summary>10:表示行数</summary>
    Public Const C_MAX_SUB As Integer = 10

    ''' <summary>24:Ｆキー数</summary>
    Public Const C_MAX_Fkey As Integer = 24

    ''' <summary>5:特殊キー数（F1,F2,F3,F4,ESC）</summary>
    Public Const C_SIZE_INIT As Integer = 5

    ''' <summary>99999:本部店舗ｺｰﾄﾞ</summary>
    Public Const C_本部店舗 As Integer = 99999

    Public Const C_OFSET_PATERN As Integer = 700

    '共通ＦキーText
    ''' <summary>"終了"</summary>
    Public Const F終了 As Integer = 1
    ''' <summary>"中止"</summary>
    Public Const F中止 As Integer = 3
    ''' <summary>"フリー"</summary>
    Public Const Fフリー As Integer = 5
    ''' <summary>"新規"</summary>
    Public Const F新規 As Integer = 6
    ''' <summary>"変更"</summary>
    Public Const F変更 As Integer = 7
    ''' <summary>"削除"</summary>
    Public Const F削除 As Integer = 8
    ''' <summary>"印刷"</summary>
    Public Const F印刷 As Integer = 9
    ''' <summary>"検索"</summary>
    Public Const F検索 As Integer = 11
    ''' <summary>"実行"</summary>
    Public Const F実行 As Integer = 12
    ''' <summary>"担当"</summary>
    Public Const F担当 As Integer = 13
    ''' <summary>"印刷クリア"</summary>
    Public Const F印刷ｸﾘｱ As Integer = 15

    ''' <summary>"設定"</summary>
    Public Const F設定 As Integer = 17

#End Region '定数宣言

#Region "変数宣言"

    Public gstrName As String = "SAMPLE_APP"       '会社名

    Public gstrVER As String = ""
    Public gstrPGMID As String = "MT0322"        'プログラムＩＤ

    ''' <summary>
    ''' Stays Nothing until Main creates it; fncStartMain and everything after it depend on that.
    ''' </summary>
    Public gobjCommDB As mclsCommDB = Nothing

    ''' <summary>
    ''' These master objects exist from module load, but they get their connection and common object
    ''' only in fncInitDB.
    ''' </summary>
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjSYOHN As New clsSYOHN.mclsSYOHN
    Public gobjSiire As New clsSIIRE.mclsSIIRE

    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjSETMF As New clsSETMF.mclsSETMF
    Public gobjTaxmf As New clsTAXMF.mclsTAXMF

    Public gobjSystem As New clsSYSTM.mclsSYSTM
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjSName As New clsSNAME.mclsSNAME

    Public gobjHinban As New clsHINBAN.mclsHINBAN
    Public gobjTag As New clsTAGTR.mclsTAGTR

    ''' <summary>
    ''' Its mudtKey selects the slip in fncMakeNowSQL and supplies the supplier and date digits for
    ''' fncGetNewJAN.
    ''' </summary>
    Public gobjSITZ As New clsSITZ.ClsSITZ
    Public gobjHACY As New clsHACY.ClsHACY

    Public gFrmMs_Get As New frmMASTER_GET.mfrmMASTER_GET
    Public gobjPassWord As New cls共通.mFrmPassWord
    Public gobj共通TAX As New cls共通.mclsTAX
    Public gobj共通JAN As New cls共通.mClsＪＡＮ管理
    Public gobj共通4Out5in As New cls共通.mcls4Out5in
    Public mobjDENP_Get As New frmDENP_GET.mFrmDENP_GET
    Public gFrmSyohn_Get As New frmMT2_SYOHN_GET.mFrmMT2_SYOHN_GET

    ''' <summary>
    ''' The Ini values are filled by fncStartMain from the XML settings and are read-only after that
    ''' in this module.
    ''' </summary>
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    '20120308 追加-s
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    '20120308 追加-e

    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gstrIniプリンター As String = ""
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gintIni週開始曜日 As Integer
    Public gintIni合計検証 As Integer
    Public gintIni複数実行 As Integer
    Public gintIni履歴実行 As Integer
    Public gintIniMATE As Integer
    Public gintIni発仕分配 As Integer
    Public gintIni伝票変更Pass As Integer
    Public gintIni伝票削除Pass As Integer

    Public gintIni下代表示 As Integer


    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer          ' 稼働日付
    Public gintSTART_Time As Integer          ' 稼働時刻

    '定数（ＤＢ処理用）----------------------------------------------------------
    Public gudtMeisai() As clsSITZ.ClsSITZ.Data_M
    Public gudtIniValue() As MasterInfo
    Public gudtGoukei As clsSITZ.ClsSITZ.Data_T

    Public Structure MasterInfo

        Public decDKIN As Decimal
        Public decDKINS As Decimal
        Public decDKINN As Decimal
        Public decUKIN As Decimal
        Public decUKINS As Decimal
        Public decUKINN As Decimal
        Public strJAN_NM As String
        Public strBUMON_NM As String
        Public decNowSIIRE As Decimal
        Public decH_KOSU As Decimal
        Public intCM1 As Integer
        Public intCM2 As Integer
    End Structure

    ' <summary>新規:0、変更:1、削除:2</summary>
    Public Enum 処理Mode
        新規 = 0
        変更 = 1
        削除 = 2
    End Enum

    Public genmMode As 処理Mode '実行モード
    Public gblnFlgGuidMsg残す As Boolean = False   '処理Mode
    ''' <summary>
    ''' Default of 100 lines per slip, replaced only by a positive value from the system master.
    ''' </summary>
    Public gintMAX仕入伝票行 As Integer = 100

    Public gblnUse As Boolean = True
    ''' <summary>数量小数点可変</summary>
    Public gbln数量小数桁 As Boolean = False

    ''' <summary>
    ''' Sub 40 of the name master; 1 makes set and product look-ups and the print product join use
    ''' store 0.
    ''' </summary>
    Public gintSyohnTenpoLock As Integer = 0
    Public gint小数端数計算 As Integer = 0
    ''' <summary>発注済表示</summary>
    Public gblnSyohnFlag As Boolean = False
    ''' <summary>0:全開放,1:同日,2:前後5日</summary>
    Public gintTagNDATE As Integer = 0
    ''' <summary>仕入伝票の見出し情報エリア</summary>
    Public gstr委託印 As String = ""

    Public glstLayOut As New List(Of String)

    ''' <summary>きちんと明細全表示</summary>
    Public gblnDiffSiire As Boolean = True

    Public gintPricePrint As Integer = 0

    ''' <summary>1:当日以降</summary>
    Public gintS_DateMode As Integer = 0

    ''' <summary>
    ''' Sub 301; stays 0 unless the master holds a positive value.
    ''' </summary>
    Public gintCheck差額 As Integer = 0

    Public gstrCompany As String = ""

    ''' <summary>0:禁止,1:可能</summary>
    Public gintMakerZero As Integer = 0

    ''' <summary>0:自動振分,1:最新取得</summary>
    Public gintJan1Type As Integer = 0

    Public gblnEnableLockDate_SDate As Boolean = True   '参照：処理日付
    Public gblnEnableLockDate_DDate As Boolean = True   '参照：伝票日付

    Public gbln部門名優先 As Boolean = False    '画面表示、印字順を制御する(マーク付き)
    Public gbln原価小数桁 As Boolean = False    '小数点表示

    Public gblnMultiSelect As Boolean = False   '見出し行　一括処理　実行可能

    Public gblnUpdateHedda As Boolean = False   '明細のみ修正可能（印字済）

    Public gstrフリー処理 As String = ""
    Public gstr新規処理 As String = "[ 新規処理 ]"
    Public gstr変更処理 As String = "[ 変更処理 ]"
    Public gstr削除処理 As String = "[ 削除処理 ]"
    Public gstr印字処理 As String = "[ 印字処理 ]"

    ''' <summary>
    ''' Filled from name-master subs 101 to 114 in fncInitDB and copied to gFrmMs_Get only for
    ''' versions of 2000 and above.
    ''' </summary>
    Public gintDispSort_03 As Integer = 0
    Public gintDispSort_07 As Integer = 0
    Public gintDispSort_06 As Integer = 0
    Public gintDispSort_05 As Integer = 0
    Public gintDispSort_08 As Integer = 0
    Public gintDispSort_09 As Integer = 0
    Public gintDispSort_14 As Integer = 0
    Public gintDispSort_22 As Integer = 0
    Public gintDispSort_23 As Integer = 0
    Public gintDispSort_1308 As Integer = 0
    Public gintDispSort_1306 As Integer = 0
    Public gintDispSort_1303 As Integer = 0
    Public gintDispSort_10 As Integer = 0
    Public gintDispSort_04 As Integer = 0

#Region "細部設定"
    ''' <summary>
    ''' Text and back colors for each processing mode, paired with the bracketed mode labels above.
    ''' </summary>
    Public gcolFフリー As Color = Color.Black
    Public gcolF新規 As Color = Color.FromArgb(40, 255, 40)    'Color.Lime
    Public gcolF変更 As Color = Color.FromArgb(255, 130, 0)
    Public gcolF削除 As Color = Color.FromArgb(255, 0, 130)
    Public gcolF印字 As Color = Color.FromArgb(0, 130, 255)
    Public gcolBフリー As Color = System.Drawing.Color.FromArgb(235, 235, 235)
    Public gcolB新規 As Color = System.Drawing.Color.FromArgb(190, 255, 190)
    Public gcolB変更 As Color = System.Drawing.Color.FromArgb(255, 255, 190)
    Public gcolB削除 As Color = System.Drawing.Color.FromArgb(255, 190, 255)
    Public gcolB印字 As Color = System.Drawing.Color.FromArgb(190, 255, 255)
#End Region

    ''' <summary>
    ''' 画面制御用項目のLevel、Init、インデックス等が入っている
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure 項目
        Public strName As String '項目名
        Public intLevel As Integer 'DBレベル
        Public intInit As Integer '初期値
        Public intIndex As Integer '画面項目インデックス
        Public intTabStop As Integer 'TABストップ[0；移動しない 1；移動する]
        Public intFocus As Integer 'フォーカス[0:移動しない 1:移動する]
        Public strNewSet As String '新規処理時の表示テキスト１
        Public strMemo1 As String '変更、削除時の表示テキスト１
        Public strMemo2 As String '印字処理時の表示テキスト１
    End Structure

    ''' <summary>
    ''' Declared with upper bound C_MAX_項目, so it has 13 slots, 0 to 12. KeyCtrl below runs from 区分
    ''' = 2 up to 発注伝番 = 12, the last slot.
    ''' </summary>
    Public gudt項目(C_MAX_項目) As 項目

    Public Enum KeyCtrl '項目テーブルのインデックス
        区分 = 2
        委託仕入 = 3
        伝票印刷 = 4
        店舗 = 5
        仕入先
        備考
        担当者
        処理日付
        伝票日付
        伝票番号
        発注伝番
    End Enum

    'add start 20130821 税区分の計算誤差対策（2重計算防止）
    Public gintTAXKUBN As Integer
    Public gintTAXCOMP As Integer
    ''' <summary>
    ''' Filled from the system master's lock date in fncInitDB.
    ''' </summary>
    Public gintLockDate As Integer
    'add end 20130821

    Public gintReadMax As Integer      '読込総件数
    Public gint端数処理 As Integer
    Public gint発注区分 As Integer
    Public gint発注方法 As Integer
    Public gintLastMGYO As Integer          ' ヘッダーの次にくる行数（１５行）の行数保存用
    'Jan1欄（05/10/09） 2104 追加-s
    Public gintJan1Hedda As Integer         'Jan１の先頭２桁
    ''' <summary>
    ''' Both prefixes come from sub 48 in fncInitDB, and only the first is used by fncGetNewJAN.
    ''' </summary>
    Public gintJan2Hedda As Integer         'Jan2の先頭２桁
    'Jan1欄（05/10/09） 2104 追加-e
    '色名変換（05/05/23) 1709対応-s
    Public gblnColorNameType As Boolean     '色名テーブルの使用・未使用
    ''' <summary>
    ''' False makes subSetColorSizeNM replace printed size text with the name-master value.
    ''' </summary>
    Public gblnSizeNameType As Boolean

    ''' <summary>
    ''' Created on the first fncPrint call and kept for later prints.
    ''' </summary>
    Public gdtbPrint As DataTable = Nothing

#End Region '変数宣言

End Module
