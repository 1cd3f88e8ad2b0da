' 
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Data.OracleClient

Module modMyTool
    Public Function fncCheck_CInt(ByVal strValue As String) As Integer
        Throw New NotImplementedException()
    End Function
    Public Function fncCheck_CLng(ByVal strValue As String) As Long
        Throw New NotImplementedException()
    End Function
    Public Function fncRound(ByVal decValue As Decimal, ByVal intDigits As Integer, ByVal intMode As Integer) As Decimal
        Throw New NotImplementedException()
    End Function
    Public Function fncTrimByteSize(ByVal strValue As String, ByVal intBytes As Integer) As String
        Throw New NotImplementedException()
    End Function
    Public Function fncGet税込額(ByVal decAmount As Decimal, ByVal intHasu As Integer, ByVal intBUMON As Integer, ByVal intDate As Integer) As Decimal
        Throw New NotImplementedException()
    End Function
    Public Function fncGet税抜額(ByVal decAmount As Decimal, ByVal intHasu As Integer, ByVal intBUMON As Integer, ByVal intDate As Integer) As Decimal
        Throw New NotImplementedException()
    End Function
    Public Function fncCheckJAN_Tool(ByVal strJAN As String, ByVal blnNoMsg As Boolean) As Integer
        Throw New NotImplementedException()
    End Function
    Public Function fncCheck_2ByteStr(ByVal strValue As String) As Boolean
        Throw New NotImplementedException()
    End Function
End Module

