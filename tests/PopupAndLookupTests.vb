Public Class PopupAndLookupTests
    <Fact>
    Public Sub PODetailsHoldTheLinesAndTotalWithTheDecimalsPassed()
        Dim html = Browser.SignedIn().PageMethod("ViewPODetails", "{""paramData"":{""pocslno"":""1"",""hocode"":""H1"",""QtyDecimal"":""2"",""RateRound"":""3""}}")
        For Each part In {"PO/1001", "MEDICO DISTRIBUTORS", "PCM500", "AMX250", ">100.00<", ">1.500 <", "<span>387.45</span>"}
            Assert.Contains(part, html)
        Next
        Assert.Contains("Item Details Not Found.", Browser.SignedIn().PageMethod("ViewPODetails", "{""paramData"":{""pocslno"":""99"",""hocode"":""H1"",""QtyDecimal"":""2"",""RateRound"":""3""}}"))
    End Sub

    <Fact>
    Public Sub LastThreePurchasesAreTheNewestFirst()
        Dim b = Browser.SignedIn()
        Dim html = b.PageMethod("lastThreePurchaseDetails", "{""ItmCode"":""I1"",""ItemName"":""Paracetamol"",""QtyRound"":2,""RateRound"":3}")
        Assert.DoesNotContain("GRN/1<", html)
        Assert.True(html.IndexOf("GRN/4") < html.IndexOf("GRN/3") AndAlso html.IndexOf("GRN/3") < html.IndexOf("GRN/2") AndAlso html.IndexOf("GRN/4") >= 0)
        Assert.Equal("", b.PageMethod("lastThreePurchaseDetails", "{""ItmCode"":""I3"",""ItemName"":""Saline"",""QtyRound"":2,""RateRound"":3}"))
    End Sub

    <Fact>
    Public Sub StoreAndSupplierLookups()
        Dim b = Browser.SignedIn()
        Dim html = b.PageMethod("LoadAjax", "{""paramData"":{""Type"":""STORE"",""sFilter"":""ot"",""HoCode"":""H1""}}")
        Assert.Contains("InsertStore('Ot Store','S2')", html)
        Assert.Contains("<span style='color:red'>ot</span> Store", html)
        Assert.Contains("No Data Found", b.PageMethod("LoadAjax", "{""paramData"":{""Type"":""STORE"",""sFilter"":""pharmacy"",""HoCode"":""H1""}}"))
        Assert.Contains("InsertSupplier('City Pharma Agencies','SU2')", b.PageMethod("LoadAjax", "{""paramData"":{""Type"":""SUPPLIER"",""sFilter"":""pharma"",""HoCode"":""H1""}}"))
        Assert.Contains("Session Expired", New Browser().PageMethod("LoadAjax", "{""paramData"":{""Type"":""STORE"",""sFilter"":""ot"",""HoCode"":""H1""}}"))
    End Sub
End Class
