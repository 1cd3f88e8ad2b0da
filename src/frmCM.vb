Option Strict Off
Option Explicit On

Public Class frmCM
    Inherits Form
    Public Sub New(ByVal dtbCM As DataTable)
    End Sub
    Friend txtCM1 As System.Windows.Forms.TextBox
    Friend txtCM2 As System.Windows.Forms.TextBox
End Class
