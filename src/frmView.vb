Option Strict Off
Option Explicit On

Public Class frmView
    Inherits Form
    Friend Viewer1 As Global.DataDynamics.ActiveReports.Viewer.Viewer
End Class
