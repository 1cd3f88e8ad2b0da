' 
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Partial Public Class frmMT0322
    Private mFrmMCalender As MCalenderForm                 ' type name (invented)
    Private Sub subShowCalendar(ByVal objTarget As Object)
    End Sub
End Class
Public Class MCalenderForm                                  ' (invented) type of mFrmMCalender
    Public mblnOutFlag As Boolean
End Class

' Project forms that no file defines.
Public Class frmView
    Inherits Form
    Friend Viewer1 As Global.DataDynamics.ActiveReports.Viewer.Viewer
End Class
Public Class frmMT0322_設定
    Inherits Form
End Class
Public Class frmCM
    Inherits Form
    Public Sub New(ByVal dtbCM As DataTable)
    End Sub
    Friend txtCM1 As System.Windows.Forms.TextBox
    Friend txtCM2 As System.Windows.Forms.TextBox
End Class
Public Class frmJanList
    Inherits Form
    Public Sub New(ByVal strHINBAN As String, ByVal dtbJan As DataTable)
    End Sub
    Public glngSelectedJan As Long
End Class
Public Class frmLabelList
    Inherits Form
    Public gintOutLabel As Integer
End Class

