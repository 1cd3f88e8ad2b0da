' Stand-in for the maker's master-table classes (clsTANTO ... clsTAGTR): each reads its table by key through mcnnMate.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient
Imports System.Text.RegularExpressions

' マスター・伝票の読込の共通部分
Friend Module modMasterDB
    ' intS_DATE → S_DATE、mdecTEIKA → TEIKA、strCOLONAME → COLOR、strSIZENAME → SSIZE
    Friend Function fnc列名(ByVal strField As String) As String
        Dim str列 As String = Regex.Replace(strField, "^m?(int|lng|dec|str)", "").ToUpper()
        If str列 = "COLONAME" Then Return "COLOR"
        If str列 = "SIZENAME" Then Return "SSIZE"
        Return str列
    End Function

    ' :P0, :P1 ... に objKeys を入れて SELECT する
    Friend Function fncSelect(ByVal cnn As OracleConnection, ByVal strSQL As String, ByVal ParamArray objKeys() As Object) As OracleDataReader
        Dim cmd As New OracleCommand(strSQL, cnn)
        For i As Integer = 0 To objKeys.Length - 1
            cmd.Parameters.AddWithValue("P" & i.ToString(), objKeys(i))
        Next
        Return cmd.ExecuteReader()
    End Function

    ' 1行目を objTarget（構造体は箱に入れて渡す）へ入れて返す。行が無いか失敗（objDB のログへ）なら Nothing
    Friend Function fncGetRow(ByVal cnn As OracleConnection, ByVal objDB As Global.clsCommDB.mclsCommDB, ByVal objTarget As Object,
                              ByVal strSQL As String, ByVal ParamArray objKeys() As Object) As Object
        Try
            Dim rdr As OracleDataReader = fncSelect(cnn, strSQL, objKeys)
            If Not rdr.Read() Then Return Nothing
            Return fncFill(objTarget, rdr)
        Catch ex As Exception
            objDB.psbログ出力ERR(objDB.mstrPGMID, strSQL, ex)
            Return Nothing
        End Try
    End Function

    ' 列は fnc列名 の名前のものを入れる（mdecTEIKA ← TEIKA、strCOLONAME ← COLOR）
    Friend Function fncFill(ByVal objTarget As Object, ByVal rdr As OracleDataReader) As Object
        ' 構造体は ValueType で持って箱のまま書き換える（Object のままだと VB が写しを作る）
        Dim vt As ValueType = TryCast(objTarget, ValueType)
        For Each fld As Reflection.FieldInfo In objTarget.GetType().GetFields()
            Dim strCol As String = fnc列名(fld.Name)
            For i As Integer = 0 To rdr.FieldCount - 1
                If String.Compare(rdr.GetName(i), strCol, True) <> 0 Then Continue For
                Dim objValue As Object = If(fld.FieldType Is GetType(String), "", Activator.CreateInstance(fld.FieldType))
                If Not rdr.IsDBNull(i) Then objValue = Convert.ChangeType(rdr(i), fld.FieldType)
                If vt IsNot Nothing Then fld.SetValue(vt, objValue) Else fld.SetValue(objTarget, objValue)
            Next
        Next
        If vt IsNot Nothing Then Return vt
        Return objTarget
    End Function
End Module

Namespace Global.clsTANTO
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mintPassWord As Integer
        Public mstrTANTO_Name As String
        Public mintLevel As Integer
        '担当者：名前・パスワード・レベル
        Public Function fncTANTO_Check() As Boolean
            Return fncGetRow(mcnnMate, mobjcommDB, Me, "SELECT NM AS TANTO_Name, PASSWORD AS PassWord, TLEVEL AS Level FROM TANTO WHERE KAISYA = :P0 AND CD = :P1", mintKAISYA, mlngCD) IsNot Nothing
        End Function
    End Class
End Namespace

Namespace Global.clsTENPO
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace Global.clsSYOHN
    Public Class mclsSYOHN
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintTENPO As Integer
            Public mlngCD As Long
            Public mstrNM As String
            Public mintSETKUB As Integer
            Public mintMAKER As Integer
            Public mintBUMON As Integer
            Public mintITAK As Integer
            Public mintSIRTAX As Integer
            Public mintSSDATE As Integer
            Public mintDELDATE As Integer
            Public mintPBAISU As Integer
            Public mintSIIRE As Integer
            Public mdecTEIKA As Decimal
            Public mdecDKIN As Decimal
            Public mdecDKINS As Decimal
            Public mdecUKIN As Decimal
            Public mdecUKINS As Decimal
            Public mstrHINBAN As String
            Public mintCOLONO As Integer
            Public mintSIZENO As Integer
            Public mintKISETU As Integer
            Public mintKIKAKCD1 As Integer
            Public mintKIKAKCD2 As Integer
            Public mintKIKAKCD3 As Integer
            Public mintKIKAKCD4 As Integer
            Public mintKIKAKCD5 As Integer
            Public mintKIKAKCD6 As Integer
            Public mintHINKUBN1 As Integer
            Public mintHINKUBN2 As Integer
            Public mintGENKA As Integer
            Public mintPRES As Integer
            Public mstrCOLOR As String
            Public mstrSSIZE As String
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mudtSYOHN(0) As Data
        Public mintSyohnTenpoLock As Integer              ' 1: 商品は店舗 0 のものを共用
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long
        Public Sub sub商品_Clear_All()
            ReDim mudtSYOHN(0)
        End Sub
        '商品：キー（会社・店舗・コード）は mudtSYOHN(0)、結果も mudtSYOHN(0)
        Public Function fnc商品_get() As Boolean
            With mudtSYOHN(0)
                Dim obj As Object = fncGetRow(mcnnMate, mobjcommDB, mudtSYOHN(0), "SELECT * FROM SYOHN WHERE KAISYA = :P0 AND TENPO = :P1 AND CD = :P2",
                                              .mintKAISYA, If(mintSyohnTenpoLock = 1, 0, .mintTENPO), .mlngCD)
                If obj Is Nothing Then Return False
                mudtSYOHN(0) = obj
            End With
            Return True
        End Function
        Public Function fncSyohn_Check() As Boolean
            Dim rdr As OracleDataReader = fncSelect(mcnnMate, "SELECT CD FROM SYOHN WHERE KAISYA = :P0 AND TENPO = :P1 AND CD = :P2",
                                                    mintKaisya, If(mintSyohnTenpoLock = 1, 0, mintTenpo), mlngCd)
            Return rdr.Read()
        End Function
    End Class
End Namespace

Namespace Global.clsSIIRE
    Public Class mclsSIIRE
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mstrNM As String
            Public mintSOUGAKU As Integer
            Public mintTAXKUBN As Integer
            Public mintTAXCOMP As Integer
            Public mintHAKUBN As Integer
            Public mintHAHOU As Integer
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mudtSIIRE(0) As Data
        '仕入先：キー（会社・コード）も結果も mudtSIIRE(0)
        Public Function fnc仕入先_get() As Boolean
            Dim obj As Object = fncGetRow(mcnnMate, mobjcommDB, mudtSIIRE(0), "SELECT * FROM SIIRE WHERE KAISYA = :P0 AND CD = :P1", mudtSIIRE(0).mintKAISYA, mudtSIIRE(0).mintCD)
            If obj Is Nothing Then Return False
            mudtSIIRE(0) = obj
            Return True
        End Function
    End Class
End Namespace

Namespace Global.clsBUMON
    Public Class mclsBUMON
        Public Structure Data
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mstrNM As String
            Public mintSIRTAX As Integer
            Public mintPBAISU As Integer
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mudtBUMON(0) As Data
        '部門：キー（会社・コード）も結果も mudtBUMON(0)
        Public Function fnc部門_get() As Boolean
            Dim obj As Object = fncGetRow(mcnnMate, mobjcommDB, mudtBUMON(0), "SELECT * FROM BUMON WHERE KAISYA = :P0 AND CD = :P1", mudtBUMON(0).mintKAISYA, mudtBUMON(0).mintCD)
            If obj Is Nothing Then Return False
            mudtBUMON(0) = obj
            Return True
        End Function
    End Class
End Namespace

Namespace Global.clsSETMF
    Public Class mclsSETMF
        Public Structure Data                              ' (invented name) element type of mudtSETMF
            Public mlngJAN As Long
            Public mintGYO As Integer
            Public mdecKOSU As Decimal
            Public mdecDKIN As Decimal
            Public mdecDKINS As Decimal
            Public mdecUKIN As Decimal
            Public mdecUKINS As Decimal
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long
        Public mudtSETMF(0) As Data
        'セット mlngCd の構成品を mudtSETMF(1..件数) に。戻り値は件数（失敗は -1）
        Public Function fncGetAll() As Integer
            Dim strSQL As String = "SELECT * FROM SETMF WHERE KAISYA = :P0 AND TENPO = :P1 AND CD = :P2 ORDER BY GYO"
            Try
                Dim rdr As OracleDataReader = fncSelect(mcnnMate, strSQL, mintKaisya, mintTenpo, mlngCd)
                Dim lst As New List(Of Data) From {New Data}
                Do While rdr.Read()
                    lst.Add(fncFill(New Data, rdr))
                Loop
                mudtSETMF = lst.ToArray()
                Return lst.Count - 1
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR(mobjcommDB.mstrPGMID, strSQL, ex)
                Return -1
            End Try
        End Function
    End Class
End Namespace

Namespace Global.clsTAXMF
    Public Class mclsTAXMF
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace Global.clsSYSTM
    Public Class mclsSYSTM
        Public Structure Data                              ' (invented name) element type of mudtSYSTM
            Public mintKAISYA As Integer
            Public mintSIRLOCK As Integer
            Public mintHASU As Integer
            Public mstrNM As String
            Public mintSIDENGYO As Integer
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As Data
        Public Sub subシステム_Clear_All()
            ReDim mudtSYSTM(0)
        End Sub
        'システム：キー（会社）も結果も mudtSYSTM(0)
        Public Function fncシステム_get() As Boolean
            Dim obj As Object = fncGetRow(mcnnMate, mobjcommDB, mudtSYSTM(0), "SELECT * FROM SYSTM WHERE KAISYA = :P0", mudtSYSTM(0).mintKAISYA)
            If obj Is Nothing Then Return False
            mudtSYSTM(0) = obj
            Return True
        End Function
    End Class
End Namespace

Namespace Global.clsMAKER
    Public Class mclsMAKER
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace Global.clsSNAME
    Public Class mclsSNAME
        Public Structure Data                              ' (invented name) element type of mudtSNAME
            Public mintKAISYA As Integer
            Public mintMAIN As Integer
            Public mlngSUB As Long
            Public mdecVALUE1 As Decimal
            Public mdecVALUE2 As Decimal
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mudtSNAME(0) As Data
        Public mintKaisya As Integer
        Public mintMain As Integer
        Public mlngSub As Long
        Public mstrSname_Name As String
        'その他名の値：キー（会社・MAIN・SUB）は mudtSNAME(0)、VALUE1/VALUE2 も mudtSNAME(0)（無ければ 0）
        Public Function fncその他名_get() As Boolean
            mudtSNAME(0).mdecVALUE1 = 0
            mudtSNAME(0).mdecVALUE2 = 0
            Dim obj As Object = fncGetRow(mcnnMate, mobjcommDB, mudtSNAME(0), "SELECT VALUE1, VALUE2 FROM SNAME WHERE KAISYA = :P0 AND MAIN = :P1 AND SUB = :P2",
                                          mudtSNAME(0).mintKAISYA, mudtSNAME(0).mintMAIN, mudtSNAME(0).mlngSUB)
            If obj Is Nothing Then Return False
            mudtSNAME(0) = obj
            Return True
        End Function
        'その他名の名称：mintKaisya/mintMain/mlngSub → mstrSname_Name
        Public Function fncSname_Check() As Boolean
            mstrSname_Name = ""
            Return fncGetRow(mcnnMate, mobjcommDB, Me, "SELECT NM AS Sname_Name FROM SNAME WHERE KAISYA = :P0 AND MAIN = :P1 AND SUB = :P2", mintKaisya, mintMain, mlngSub) IsNot Nothing
        End Function
    End Class
End Namespace

Namespace Global.clsHINBAN
    Public Class mclsHINBAN
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
    End Class
End Namespace

Namespace Global.clsTAGTR
    Public Class mclsTAGTR
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mdecKOSU As Decimal
        Public mintHDATE As Integer
        Public mintKAISYA As Integer
        Public mintS_DATE As Integer
        Public mintTENPO As Integer
        Public mintDENPNO As Integer
        Public mintKUBN As Integer
        Public mintSIIRE As Integer
        Public mintDENP As Integer
        Public mintSEQ As Integer
        Public mintGYO As Integer
        Public mintMGYO As Integer
        Public mintLABELNO As Integer
        Public mintCM1 As Integer
        Public mintCM2 As Integer
        Public mdecTEIKA As Decimal
        'スリップ行のタグ：ラベルNo・枚数・コメント・定価・発行日
        Public Function FncTAG_KOSU_Check() As Boolean
            Return fncGetRow(mcnnMate, mobjcommDB, Me, "SELECT LABELNO, KOSU, CM1, CM2, TEIKA, HDATE FROM TAGTR WHERE KAISYA = :P0 AND S_DATE = :P1 AND TENPO = :P2 AND DENPNO = :P3" &
                             " AND KUBN = :P4 AND SIIRE = :P5 AND DENP = :P6 AND SEQ = :P7 AND GYO = :P8 AND MGYO = :P9",
                             mintKAISYA, mintS_DATE, mintTENPO, mintDENPNO, mintKUBN, mintSIIRE, mintDENP, mintSEQ, mintGYO, mintMGYO) IsNot Nothing
        End Function
    End Class
End Namespace
