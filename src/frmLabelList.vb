Option Strict Off
Option Explicit On

Public Class frmLabelList
    Inherits Form
    Public gintOutLabel As Integer
End Class
