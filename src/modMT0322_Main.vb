Module modMT0322_Main

    '*******************************************************************
    '*  機能：起動時処理
    '*
    '*  機能説明
    '*      1.共通処理の初期処理を呼び込む
    '*      2.初期処理情報よりは一部を取得する
    '*
    '*  戻り値：True  ：初期処理成功
    '*          False ：初期処理失敗
    '*******************************************************************
    Sub Main()
        Dim strMSG As String = ""

        gobjCommDB = New clsCommDB.mclsCommDB
        'start message
        If fncStartMain() = False Then Exit Sub

        'DB open
        strMSG = fncInitDB()
        If strMSG <> "" Then
            MessageBox.Show(strMSG, gstrPGMID & ":確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Blocks until frmMT0322 closes.
        Application.Run(New frmMT0322)

    End Sub

End Module
