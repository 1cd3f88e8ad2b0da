Imports System.Data.OracleClient

''' <summary>
''' Shared test setup: a fresh database made from the schema and seed, opened through the program's own start path.
''' </summary>
Public Module TestEnv
    Public ReadOnly DbFile As String = IO.Path.Combine(Application.StartupPath, "MT0322_test.db")

    ''' <summary>
    ''' Deletes the test database and starts as Main does (fncStartMain, fncInitDB) on a new one. The common settings
    ''' are first copied again from src/INI, because closing the main window writes them back.
    ''' </summary>
    Public Sub Start()
        If gobjCommDB IsNot Nothing Then gobjCommDB.mcnnMate.Close()
        IO.File.Delete(DbFile)
        IO.File.Copy(IO.Path.Combine(Application.StartupPath, "..", "..", "..", "..", "src", "INI", "共通設定.xml"),
                     IO.Path.Combine(Application.StartupPath, "INI", "共通設定.xml"), True)
        gobjCommDB = New clsCommDB.mclsCommDB
        Assert.True(fncStartMain())
        gobjCommDB.Xml初期設定.Xmlオラクル = "Data Source=" & DbFile
        Assert.Equal("", fncInitDB())
    End Sub

    ''' <summary>Runs one statement (Oracle SQL, through the stand-in) on the program's connection.</summary>
    Public Function Exec(strSQL As String) As Integer
        Return New OracleCommand(strSQL, gobjCommDB.mcnnMate).ExecuteNonQuery()
    End Function

    ''' <summary>First column of the first row, or Nothing.</summary>
    Public Function Scalar(strSQL As String) As Object
        Return New OracleCommand(strSQL, gobjCommDB.mcnnMate).ExecuteScalar()
    End Function
End Module
