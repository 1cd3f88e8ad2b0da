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

