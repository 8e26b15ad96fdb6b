''' <summary>
''' Posts the Save button with repeater rows ticked and remarked through their RowOf prefixes, then
''' checks the warning or success text and the list the page renders again.
''' </summary>
Public Class CancelTests
    <Fact>
    Public Sub TickedPOWithReasonLeavesTheList()
        Dim b = Browser.SignedIn()
        b.PostBack("btnSave", New Dictionary(Of String, String) From {{b.RowOf(7) & "$chkAppprove", "on"}, {b.RowOf(7) & "$txtRemarks", "Supplier out of stock"}})
        Assert.Contains("PO Approval Cancellation Succesfull", b.Html)
        ' The cancelled PO drops out of the list while an untouched one stays.
        Assert.DoesNotContain("PO/1007", b.Html)
        Assert.Contains("PO/1001", b.Html)
    End Sub

    <Fact>
    Public Sub BlankReasonOrNothingTickedWarns()
        Dim b = Browser.SignedIn()
        b.PostBack("btnSave", New Dictionary(Of String, String) From {{b.RowOf(1) & "$chkAppprove", "on"}, {b.RowOf(1) & "$txtRemarks", " "}})
        Assert.Contains("ShowError('Warning','Reason cannot be blank ')", b.Html)
        ' A new session still lists PO/1001, so the save with a blank reason cancelled nothing.
        Assert.Contains("PO/1001", Browser.SignedIn().Html)
        ' With no fields, PostBack sends no checkbox, so no row is ticked.
        Assert.Contains("ShowError('Warning','Please select any Purchase Order')", b.PostBack("btnSave"))
    End Sub
End Class
