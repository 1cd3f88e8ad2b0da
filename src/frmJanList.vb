Option Strict Off
Option Explicit On

Public Class frmJanList
    Inherits Form
    Public Sub New(ByVal strHINBAN As String, ByVal dtbJan As DataTable)
    End Sub
    Public glngSelectedJan As Long
End Class
