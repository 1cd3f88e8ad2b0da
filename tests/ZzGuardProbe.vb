Public Class ZzGuardProbe
    Inherits FormTest
    <Fact>
    Public Sub Probe()
        Dim dtm As Date = Now
        mfrm.mrsMEISAI.MaxMRows = 1
        mfrm.mrsMEISAI.ActiveCellKey = "CM"
        fncCall("mrsSITZM_CellNotify", mfrm.mrsMEISAI, New GrapeCity.Win.ElTabelle.MCellNotifyEventArgs With {.Name = GrapeCity.Win.ElTabelle.CellNotifyEvents.ButtonClick})
        Assert.InRange((Now - dtm).TotalSeconds, 9, 13)
    End Sub
End Class
