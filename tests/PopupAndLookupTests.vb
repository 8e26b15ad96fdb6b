''' <summary>
''' Calls the page's JSON page methods as the browser script would and checks the HTML they return:
''' a PO's lines, an item's last three purchase receipts, and the store and supplier lookups. Each
''' method answers Session Expired without a session. ViewPODetails returns nothing for a session of
''' another hospital, even when the request carries this hospital's code.
''' </summary>
Public Class PopupAndLookupTests
    <Fact>
    Public Sub PODetailsHoldTheLinesAndTotalWithTheDecimalsPassed()
        ' QtyDecimal and RateRound are the decimals the figures are formatted with, and the
        ' expected 100.00 and 1.500 carry two and three places.
        Const PO1 = "{""paramData"":{""pocslno"":""1"",""hocode"":""H1"",""QtyDecimal"":""2"",""RateRound"":""3""}}"
        Dim html = Browser.SignedIn().PageMethod("ViewPODetails", PO1)
        ' The item's description holds an apostrophe: encoded, it keeps the title and data attributes whole.
        For Each part In {"PO/1001", "MEDICO DISTRIBUTORS", "PCM500", "AMX250", ">100.00<", ">1.500 <", "<span>387.45</span>", "Capsule 10&#39;S'>Amoxicillin", "Capsule 10&#39;S</td>", "data-itemName='AMOXICILLIN 250MG CAPSULE 10&#39;S'>"}
            Assert.Contains(part, html)
        Next
        ' A serial number with no lines gets the not-found text rather than an empty table.
        Assert.Contains("Item Details Not Found.", Browser.SignedIn().PageMethod("ViewPODetails", "{""paramData"":{""pocslno"":""99"",""hocode"":""H1"",""QtyDecimal"":""2"",""RateRound"":""3""}}"))
        ' No session, or a session of another hospital asking with this one's code: no PO comes back.
        Assert.Contains("Session Expired", New Browser().PageMethod("ViewPODetails", PO1))
        Assert.Contains("Item Details Not Found.", Browser.SignedIn(hoCode:="H2").PageMethod("ViewPODetails", PO1))
    End Sub

    <Fact>
    Public Sub LastThreePurchasesAreTheNewestFirst()
        Dim b = Browser.SignedIn()
        Dim html = b.PageMethod("lastThreePurchaseDetails", "{""ItmCode"":""I1"",""ItemName"":""Paracetamol"",""QtyRound"":2,""RateRound"":3}")
        ' The trailing < keeps GRN/10 or similar numbers from matching GRN/1.
        Assert.DoesNotContain("GRN/1<", html)
        ' The last check matters because IndexOf returns -1 for a missing GRN/4, which would
        ' otherwise pass the ordering comparisons.
        Assert.True(html.IndexOf("GRN/4") < html.IndexOf("GRN/3") AndAlso html.IndexOf("GRN/3") < html.IndexOf("GRN/2") AndAlso html.IndexOf("GRN/4") >= 0)
        ' An item with no receipts gets an empty string rather than a message.
        Assert.Equal("", b.PageMethod("lastThreePurchaseDetails", "{""ItmCode"":""I3"",""ItemName"":""Saline"",""QtyRound"":2,""RateRound"":3}"))
        Dim noSession = New Browser().PageMethod("lastThreePurchaseDetails", "{""ItmCode"":""I1"",""ItemName"":""Paracetamol"",""QtyRound"":2,""RateRound"":3}")
        Assert.Contains("Session Expired", noSession)
        Assert.DoesNotContain("GRN/", noSession)
    End Sub

    <Fact>
    Public Sub StoreAndSupplierLookups()
        Dim b = Browser.SignedIn()
        Dim html = b.PageMethod("LoadAjax", "{""paramData"":{""Type"":""STORE"",""sFilter"":""ot"",""HoCode"":""H1""}}")
        Assert.Contains("InsertStore('Ot Store','S2')", html)
        ' The filter matches regardless of case, and the typed text, not the stored casing, is
        ' wrapped in the red span.
        Assert.Contains("<span style='color:red'>ot</span> Store", html)
        Assert.Contains("No Data Found", b.PageMethod("LoadAjax", "{""paramData"":{""Type"":""STORE"",""sFilter"":""pharmacy"",""HoCode"":""H1""}}"))
        Assert.Contains("InsertSupplier('City Pharma Agencies','SU2')", b.PageMethod("LoadAjax", "{""paramData"":{""Type"":""SUPPLIER"",""sFilter"":""pharma"",""HoCode"":""H1""}}"))
        Assert.Contains("Session Expired", New Browser().PageMethod("LoadAjax", "{""paramData"":{""Type"":""STORE"",""sFilter"":""ot"",""HoCode"":""H1""}}"))
    End Sub
End Class
