''' <summary>
''' Checks that the tax rate is looked up by the date it applies to, and how GetPriceWithTax rounds
''' the taxed price according to its last argument.
''' </summary>
Public Class TaxTests

    <Fact>
    Sub TheRateIsTheOneStartedLatestOnOrBeforeTheDate()
        Dim objDB = Settings()
        objDB.pfcDBOpen()
        Dim objTaxmf As New clsTAXMF.mclsTAXMF With {.mcnnMate = objDB.mcnnMate}
        Assert.Equal(8D, objTaxmf.GetTaxInfo(1, 20190930).RITU)
        Assert.Equal(10D, objTaxmf.GetTaxInfo(1, 20191001).RITU)
        objDB.mcnnMate.Close()
    End Sub

    ' 105 + 10% = 115.5 and 101 + 8% = 109.08
    <Theory>
    <InlineData(105, 10, 0, 115)>
    <InlineData(105, 10, 1, 116)>
    <InlineData(101, 8, 1, 109)>
    <InlineData(101, 8, 2, 110)>
    <InlineData(105, 10, 9, 115)>
    Sub GetPriceWithTaxRoundsAsTheSystemSettingSays(ByVal intPrice As Integer, ByVal intRITU As Integer, ByVal intHASU As Integer, ByVal intExpected As Integer)
        ' 115.5 gives 115 with setting 0 or 9 and 116 with setting 1. 109.08 gives 109 with
        ' setting 1 and 110 with setting 2.
        Assert.Equal(CDec(intExpected), New cls共通.mclsTAX().GetPriceWithTax(intPrice, intRITU, 0, intHASU))
    End Sub
End Class
