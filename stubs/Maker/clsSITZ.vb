' Stand-in for the maker's purchase-slip class clsSITZ.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.clsSITZ
    Public Class ClsSITZ
        Public Structure Data_Key
            Public intKAISYA As Integer
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intKUBN As Integer
            Public intSIIRE As Integer
            Public intDDATE As Integer
            Public intDENP As Integer
            Public intSEQ As Integer
            Public intCYOUAI As Integer
        End Structure
        Public Structure Data_M
            Public intLine As Integer
            Public intGYO As Integer
            Public intBGYO As Integer
            Public intMKUBN As Integer
            Public lngTANTO As Long
            Public intMAKER As Integer
            Public intBUMON As Integer
            Public lngJAN As Long
            Public intTOKUBAI As Integer
            Public intHAHOU As Integer
            Public intITAK As Integer
            Public intTAXKUBN As Integer
            Public intSIRTAX As Integer
            Public intPBAISU As Integer
            Public decKOSU As Decimal
            Public decDKIN As Decimal
            Public decDKINS As Decimal
            Public decDKINN As Decimal
            Public decUKIN As Decimal
            Public decUKINS As Decimal
            Public decUKINN As Decimal
            Public decDKEI As Decimal
            Public decDKEIS As Decimal
            Public decDKEIN As Decimal
            Public decUKEI As Decimal
            Public decUKEIS As Decimal
            Public decUKEIN As Decimal
            Public decKKEI As Decimal
            Public decKKEIS As Decimal
            Public decKKEIN As Decimal
            Public decPKEIN As Decimal
            Public decTEIKA As Decimal
            Public decTAGTEIKA As Decimal
            Public decTAGKOSU As Decimal
            Public intZKOSIN As Integer
            Public intGENKA As Integer
            Public intPRES As Integer
            Public strNAME As String
            Public strHINBAN As String
            Public intCOLONO As Integer
            Public intSIZENO As Integer
            Public strCOLONAME As String
            Public strSIZENAME As String
            Public intSIZEPAT As Integer
            Public intKISETU As Integer
            Public strHINKUBNNM As String
            Public strKISETUNM As String
            Public strBUMONNM As String
            Public intNDATE As Integer
            Public intNDATE1 As Integer
            Public intHSDate As Integer
            Public intHDenp As Integer
            Public intHGyo As Integer
            Public intMGyo As Integer
            Public intHTenpo As Integer
            Public intHSiire As Integer
            Public intHSIDate As Integer
            Public intHSIKosu As Integer
            Public intHSIDenp As Integer
            Public intHSIENDDate As Integer
            Public intSIENDDATE As Integer
            Public intLABELNO As Integer
            Public intCM1 As Integer
            Public intCM2 As Integer
            Public intchkDelete As Integer
            Public intERR As Integer
            Public intJAN_Flag As Integer
            Public intTAG_Flag As Integer
            Public intALL_DKIN_Chg As Integer
            Public intHINBAN_Flag As Integer
            Public intKIKAKCD1 As Integer
            Public intKIKAKCD2 As Integer
            Public intKIKAKCD3 As Integer
            Public intKIKAKCD4 As Integer
            Public intKIKAKCD5 As Integer
            Public intKIKAKCD6 As Integer
            Public intHINKUBN1 As Integer
            Public intHINKUBN2 As Integer
            Public lngJan_Old As Long
            Public decZKOSU_Old As Decimal
            Public decZDKEI_Old As Decimal
            Public decZUKEI_Old As Decimal
        End Structure
        Public Structure Data_T
            Public intGYO As Integer
            Public lngTANTO As Long
            Public decTKOSU As Decimal
            Public decTDKEI As Decimal
            Public decTDKEIS As Decimal
            Public decTDKEIN As Decimal
            Public decTUKEI As Decimal
            Public decTUKEIS As Decimal
            Public decTUKEIN As Decimal
            Public decTKKEI As Decimal
            Public decTKKEIS As Decimal
            Public decTKKEIN As Decimal
            Public decTPKEIN As Decimal
            Public decSZEI_TAISYO_D As Decimal
            Public decSZEI_TAISYO_U As Decimal
            Public decSZEI_TAISYO_K As Decimal
            Public decUZEI_TAISYO_D As Decimal
            Public decUZEI_TAISYO_U As Decimal
            Public decHZEI_TAISYO_D As Decimal
            Public decHZEI_TAISYO_U As Decimal
            Public decNEBIKI As Decimal
            Public decSORYO As Decimal
            Public decTAXKIN As Decimal
            Public decTAXKKIN As Decimal
            Public intITAK As Integer
            Public decSKEI As Decimal
            Public lngTEGATA As Long
            Public intTEDATE As Integer
            Public decTESURYO As Decimal
            Public lngZAN As Long
            Public strMEMO As String
            Public intDENPR As Integer
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mstrPGMID As String
        Public mintTNMTNO As Integer
        Public mlngTANTO As Long
        Public mintM_udt_Max As Integer
        Public mintMB_udt_Max As Integer
        Public mintM_Raed_Max As Integer
        Public mudtKey As Data_Key                         ' must be a field (members are assigned through it)
        Public mudtT As Data_T
        Public mudtM() As Data_M
        Public mudtMB() As Data_M
        Public mtrnOracle As OracleTransaction

        Public Function FncSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable) As Integer
            Throw New NotImplementedException()
        End Function
        Public Function FncSITZ_Update_DENPR(ByVal intTNMTNO As Integer) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function FncSITZ_Insert_Syori() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function FncSITZ_Insert_NonCmmit(ByVal intSEQ As Integer) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function FncSITZ_Update_Syori() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function FncSITZ_Delete_Syori(Optional ByVal blnCommit As Boolean = True) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function FncSITZ_DATA_Get() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function FncSITZ_SEQ_Get() As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function FncSITZ_Check_SEQ() As Integer
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
