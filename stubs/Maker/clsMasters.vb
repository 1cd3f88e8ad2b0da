' Stand-in for the maker's master-table classes (clsTANTO ... clsTAGTR).
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.clsTANTO
    Public Class mclsTANTO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mintPassWord As Integer
        Public mstrTANTO_Name As String
        Public mintLevel As Integer
        Public Function fncTANTO_Check() As Boolean
            Throw New NotImplementedException()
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
            Public mintGENKA As Integer
            Public mintPRES As Integer
            Public mstrCOLOR As String
            Public mstrSSIZE As String
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mudtSYOHN() As Data
        Public mintSyohnTenpoLock As Integer
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long
        Public Sub sub商品_Clear_All()
        End Sub
        Public Function fnc商品_get() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function fncSyohn_Check() As Boolean
            Throw New NotImplementedException()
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
        Public mudtSIIRE() As Data
        Public Function fnc仕入先_get() As Boolean
            Throw New NotImplementedException()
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
        Public mudtBUMON() As Data
        Public Function fnc部門_get() As Boolean
            Throw New NotImplementedException()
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
        Public mudtSETMF() As Data
        Public Function fncGetAll() As Integer
            Throw New NotImplementedException()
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
        Public mudtSYSTM() As Data
        Public Sub subシステム_Clear_All()
        End Sub
        Public Function fncシステム_get() As Boolean
            Throw New NotImplementedException()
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
        Public mudtSNAME() As Data
        Public mintKaisya As Integer
        Public mintMain As Integer
        Public mlngSub As Long
        Public mstrSname_Name As String
        Public Function fncその他名_get() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function fncSname_Check() As Boolean
            Throw New NotImplementedException()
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
        Public Function FncTAG_KOSU_Check() As Boolean
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
