' Stand-in for the maker's purchase-order class clsHACY.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.clsHACY
    Public Class ClsHACY
        Public Structure Data_Key                          ' (invented name, by analogy with ClsSITZ)
            Public intKAISYA As Integer
            Public intS_DATE As Integer
            Public intTENPO As Integer
            Public intKUBN As Integer
            Public intSIIRE As Integer
            Public intDENP As Integer
        End Structure
        Public Structure Data_M                            ' (invented name, by analogy with ClsSITZ)
            Public intGYO As Integer
            Public intMGYO As Integer
            Public lngTANTO As Long
            Public intMAKER As Integer
            Public intBUMON As Integer
            Public lngJAN As Long
            Public intTOKUBAI As Integer
            Public intHAHOU As Integer
            Public intITAK As Integer
            Public intTAXKUBN As Integer
            Public decKOSU As Decimal
            Public decSIKOSU As Decimal
            Public decDKIN As Decimal
            Public decDKINS As Decimal
            Public decUKIN As Decimal
            Public decUKINS As Decimal
            Public strHINBAN As String
            Public intCOLONO As Integer
            Public intSIZENO As Integer
            Public intKISETU As Integer
            Public intNDATE As Integer
            Public intNDATE1 As Integer
            Public strCOLONAME As String
            Public strSIZENAME As String
            Public intSIZEPAT As Integer
            Public intSIDATE As Integer
            Public intSIDENP As Integer
            Public intSIENDDATE As Integer
            Public intGENKA As Integer
            Public intPRES As Integer
            Public intLABELNO As Integer
            Public strMEMO1 As String
        End Structure
        Public mcnnMate As OracleConnection
        Public mobjcommDB As Global.clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintM_Raed_Max As Integer
        Public mudtKey As Data_Key                         ' must be a field (members are assigned through it)
        Public mudtM() As Data_M
        Public Function FncHACYU_Check(ByVal blnFlag As Boolean) As Integer
            Throw New NotImplementedException()
        End Function
        Public Function FncHACYU_DATA_Get(ByVal intGYO As Integer) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Function FncSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable) As Integer
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
