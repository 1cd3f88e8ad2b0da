' Stand-in for the maker's header panel control cntHaedPanel.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.cntHaedPanel
    Public Class cntHeadPanel
        Inherits UserControl
        Public mcntHP_NAME() As String
        Public Sub mcntHP_Init()
        End Sub
        Public Sub mcntHP_Disp()
        End Sub
    End Class
End Namespace
