' Stand-in for the maker's password dialog FrmPassWard.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.FrmPassWard
    Public Class frmPassW
        Inherits Form
    End Class
End Namespace
