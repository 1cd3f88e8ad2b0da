' 
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Module modMT0322MF_Get
    Public gdtbTENPO As DataTable
    Public gdtbSIIRE As DataTable
    Public gdtbTANTO As DataTable
    Public gdtbBUMON As DataTable
    Public gdtbMAKER As DataTable
    Public gdtbColor As DataTable
    Public gdtbSIZE As DataTable
    Public gdtb季節 As DataTable
    Public gdtbCM As DataTable
    Public Sub subMF_Index_Get_Tenpo(ByVal cbo As ComboBox)
    End Sub
    Public Sub subMF_Index_Get_Siire(ByVal cbo As ComboBox)
    End Sub
    Public Sub subMF_Index_Get_Tanto(ByVal cbo As ComboBox)
    End Sub
    Public Sub subMF_Index_Get_Bumon(ByVal cbo As ComboBox)
    End Sub
    Public Sub subMF_Index_Get_Maker(ByVal cbo As ComboBox)
    End Sub
    Public Sub subMF_Index_Get_その他名(ByRef dtb As DataTable, ByVal intMain As Integer, ByVal cbo As ComboBox)
    End Sub
    Public Function fncGetNM_MyTable(ByVal dtb As DataTable, ByVal objCD As Object) As String
        Throw New NotImplementedException()
    End Function
End Module

