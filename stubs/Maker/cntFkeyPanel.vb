' Stand-in for the maker's function-key panel control cntFkeyPanel.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.cntFkeyPanel
    Public Class cntFkeyPanel
        Inherits UserControl
        Public Event cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer)
        Public Event cntFkey_Down(ByVal e As Integer)
        Public mcntFPstrMsg As String
        Public mcntFPintPbar() As Integer
        Public mcntFPintF_FUNC() As Boolean
        Public mcntFPstrL_NAME() As String
        Public mcntFPstrB_NAME() As String
        Public mcntFPcolBColor() As Color
        Public mcntFPcolFColor() As Color
        Public Sub mcntFP_Init()
        End Sub
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
        End Sub
        Public Sub cntsubFP_Focus(ByVal intKey As Integer)
        End Sub
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
        End Sub
    End Class
End Namespace
