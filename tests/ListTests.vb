''' <summary>
''' Checks the list the page renders: the redirect to sign-in without a session, the default month
''' of approved POs for the session's store, search by supplier and dates, the date checks, and the
''' store picker that only a user with the right sees. Each test signs in afresh through Browser, so
''' the list starts from the page's defaults.
''' </summary>
Public Class ListTests
    <Fact>
    Public Sub WithoutSessionThePageRedirectsToSignIn()
        Dim response = New Browser().Client.GetAsync(Browser.PagePath).Result
        ' HttpClient follows the redirect, so the final request's address is the login stub's.
        Assert.Contains("/stubs/Login.aspx?ReturnUrl=", response.RequestMessage.RequestUri.ToString())
    End Sub

    <Fact>
    Public Sub DefaultListHoldsLastMonthsApprovedPOsOfTheSessionsStore()
        Dim html = Browser.SignedIn().Html
        Assert.Contains("PO/1001", html)
        Assert.Contains("PO/1002", html)
        Assert.DoesNotContain("PO/1003", html) ' other store
        Assert.DoesNotContain("PO/1005", html) ' older than a month
        Assert.DoesNotContain("PO/1006", html) ' not approved
    End Sub

    <Fact>
    Public Sub SearchNarrowsBySupplierAndDates()
        Dim b = Browser.SignedIn()
        b.PostBack("SearchBtn", New Dictionary(Of String, String) From {{"txtFrmDate", Browser.Day(6)}, {"txtToDate", Browser.Day(0)}, {"hidSuCode", "SU2"}})
        Assert.Contains("PO/1002", b.Html)
        Assert.DoesNotContain("PO/1001", b.Html)
        ' An empty hidSuCode drops the supplier bound, so PO/1002 falls out by date alone, because
        ' it lies earlier than four days back.
        b.PostBack("SearchBtn", New Dictionary(Of String, String) From {{"txtFrmDate", Browser.Day(4)}, {"hidSuCode", ""}})
        Assert.Contains("PO/1001", b.Html)
        Assert.DoesNotContain("PO/1002", b.Html)
    End Sub

    <Fact>
    Public Sub InvalidOrReversedDatesWarn()
        Dim b = Browser.SignedIn()
        ' February has no 31st, so the from date fails to parse.
        Assert.Contains("ShowError('Warning','Invalid From Date ')", b.PostBack("SearchBtn", New Dictionary(Of String, String) From {{"txtFrmDate", "31/02/2026"}}))
        ' The to date here is not in day/month/year form.
        Assert.Contains("ShowError('Warning','Invalid To Date ')", b.PostBack("SearchBtn", New Dictionary(Of String, String) From {{"txtFrmDate", Browser.Day(3)}, {"txtToDate", "2026-12-01"}}))
        ' Today as the from date and three days back as the to date are reversed.
        Assert.Contains("ShowError('Warning','From Date Cannot be Greater than To Date ')", b.PostBack("SearchBtn", New Dictionary(Of String, String) From {{"txtFrmDate", Browser.Day(0)}, {"txtToDate", Browser.Day(3)}}))
    End Sub

    <Fact>
    Public Sub StoreSelectionShowsOnlyForTheUserWithTheRight()
        Assert.Contains("id=""spnStoreselect""", Browser.SignedIn("U1").Html)
        ' U2, signed in to store S2, lacks the right, so the picker's span is not rendered.
        Assert.DoesNotContain("id=""spnStoreselect""", Browser.SignedIn("U2", "S2").Html)
    End Sub
End Class
