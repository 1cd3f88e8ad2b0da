Option Strict Off
Option Explicit On

''' <summary>
''' modMyTool の関数（端数処理、伝票日付の税率での税込・税抜）。
''' </summary>
Public Class ToolTests

    <Fact>
    Public Sub fncRound_は切捨_四捨五入_切上()
        Assert.Equal(12D, fncRound(12.5D, 0, C_端数_切捨))
        Assert.Equal(13D, fncRound(12.5D, 0, C_端数_四捨五入))
        ' A half rounds away from zero, so -12.5 goes to -13. Rounding up at two digits takes
        ' 12.341 to 12.35.
        Assert.Equal(-13D, fncRound(-12.5D, 0, C_端数_四捨五入))
        Assert.Equal(12.35D, fncRound(12.341D, 2, C_端数_切上))
    End Sub

    <Fact>
    Public Sub 税込額と税抜額は伝票日付の税率()
        ' Starts the database, since these functions take the department code and the slip date to
        ' find the rate.
        TestEnv.Start()
        '部門 10 は税区分 0：20191001 から 8% → 10%
        Assert.Equal(1080D, fncGet税込額(1000D, C_端数_切捨, 10, 20190930))
        Assert.Equal(1100D, fncGet税込額(1000D, C_端数_切捨, 10, 20191001))
        ' Reversing works too: 1100 at 10% gives back 1000.
        Assert.Equal(1000D, fncGet税抜額(1100D, C_端数_切捨, 10, 20191001))
    End Sub
End Class
