' Stand-in for the maker's product search dialog frmMT2_SYOHN_GET.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Namespace Global.frmMT2_SYOHN_GET
    Public Class mFrmMT2_SYOHN_GET
        Inherits Form
        Public mcnnMate As OracleConnection
        Public mobjCmn As Global.clsCommDB.mclsCommDB
        Public mintInKaisya As Integer
        Public mintInTenpo As Integer
        Public mblnInColorNameType As Boolean
        Public mblnInSizeNameType As Boolean
        Public mbln初期表示 As Boolean
        Public mblnMultiSelect As Boolean
        Public mblnOutFlag As Boolean
        Public mlstOutCD As List(Of Long)
        Public mlngOutCD As Long
    End Class
End Namespace
