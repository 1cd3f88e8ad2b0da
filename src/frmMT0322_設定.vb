Option Strict Off
Option Explicit On

Public Class frmMT0322_設定
    Inherits Form
End Class
