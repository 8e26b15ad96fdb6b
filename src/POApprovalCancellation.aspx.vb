Imports System.Data
Imports System.Web
Imports System.Web.Script.Serialization
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.CAS.Core
Imports System.Text
Imports System.Web.UI.HtmlControls

Partial Class PharmacyStore_POApprovalCancellation
    Inherits System.Web.UI.Page
    Dim _genFn As New GenFunction

    ''' <summary>
    ''' Number of decimal places for quantities, read from column HON_DECIMAL of the hospital
    ''' inventory settings. It is set only on the first, non-postback request, so on a postback the
    ''' new page instance leaves it at 0.
    ''' </summary>
    Public QtyDecimal As Integer
    ''' <summary>
    ''' Number of decimal places from HON_INVENTORYDECIMAL. It is loaded under the same
    ''' first-request condition as QtyDecimal.
    ''' </summary>
    Public invdecimal As Integer

    ''' <summary>
    ''' The session check, the client script and the rights check run on every request. The date
    ''' defaults, the settings lookup and the first search run only when the page is not posting
    ''' back.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim Objgen As New GenFunction
            Objgen.CheckSession()
            If Not IsPostBack Then
                ' The default search window runs from one month before today to today. It is
                ' written as dd/MM/yyyy with the invariant culture so FillRepeater can parse it
                ' back with the same pattern, whatever the server culture is.
                txtFrmDate.Value = Date.Now.AddMonths(-1).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                txtToDate.Value = Date.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                Dim DtSettings = New PharmacyStoreBLL().GetInventorySettingsForHospital

                ' Only row 0 of the settings table is read. If that table is empty, the indexer
                ' throws, and the Catch below logs the error.
                QtyDecimal = DtSettings.Rows(0)("HON_DECIMAL")
                invdecimal = DtSettings.Rows(0)("HON_INVENTORYDECIMAL")
                ' Calling the button handler directly, with Nothing for both arguments, fills the
                ' repeater with the default date range on first display. The handler passes
                ' nothing through, so the null arguments are harmless.
                SearchBtn_ServerClick(Nothing, Nothing)
            End If
            ' This is registered on every request, postbacks included, so the client pagination
            ' and height scripts run again after each round trip that redraws the repeater.
            ScriptManager.RegisterClientScriptBlock(Page, Me.GetType(), "getscript", "setPageNation(); pageHeight();", True)
            ' LoadRights runs on postbacks too, so spnStoreselect visibility is worked out again
            ' on each request.
            LoadRights()
        Catch ex As Exception
            Dim Objgen As New GenFunction
            ' Errors are only logged. The page still renders, with whatever controls were filled
            ' before the failure.
            Objgen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub


    ''' <summary>
    ''' LoadAjax is a page method for the store and supplier pick lists. paramData must hold Type,
    ''' sFilter and HoCode. It returns an HTML UL fragment, and a Type other than STORE or SUPPLIER
    ''' yields an empty string.
    ''' </summary>
    <WebMethod()>
    Public Shared Function LoadAjax(ByVal paramData As Dictionary(Of String, String)) As String
        Dim Dt As New DataTable

        Dim sResultset As New Text.StringBuilder("")
        Dim sFilter As String = ""

        Try
            ' Len of a missing session value is 0, so an expired session gets a one-item "Session
            ' Expired" list instead of data.
            If Len(HttpContext.Current.Session("UserCode")) <= 0 Then
                sResultset.AppendLine("<Ul>")
                sResultset.AppendLine("<li><a><span style='color:red'>Session Expired</span></a><li>")
                sResultset.AppendLine("</Ul>")
                Return sResultset.ToString()
            End If
            Select Case paramData("Type")
                Case "STORE"
                    ' The typed text is upper-cased and each single quote is doubled before it
                    ' goes into the LIKE clause. For example, o'ne becomes O''NE, which gives
                    ' PSC_DESC like '%O''NE%'.
                    sFilter = " PSC_DESC like '%" & paramData("sFilter").ToUpper.Replace("'", "''") & "%' "
                    Dt = New PharmacyStoreBLL().GetStore(paramData("HoCode"), "", sFilter, "")
                    If Dt.Rows.Count > 0 Then
                        sResultset.AppendLine("<Ul style='white-space: nowrap;'>")
                        Dim i As Integer = 0
                        For Each drw As DataRow In Dt.Rows
                            ' The check runs before the append and i starts at 0, so rows with i
                            ' from 0 to 50 are written. That is at most 51 entries.
                            If i > 50 Then Exit For
                            ' Each entry calls the client function InsertStore with the
                            ' proper-cased name and ST_CODE. In the shown text the typed filter is
                            ' highlighted: Regex.Escape makes the typed text literal, IgnoreCase
                            ' matches any casing, and "$" is doubled so the replacement has no
                            ' substitution tokens. For example, typing pha against MAIN PHARMACY
                            ' gives "Main <span>pha</span>rmacy", with the typed casing.
                            sResultset.AppendLine("<li><a href='javascript:void(0)' onclick=""" + "javascript:InsertStore('" + StrConv(drw("PSC_DESC"), VbStrConv.ProperCase) + "','" & drw("ST_CODE") & "');" + """>" & System.Text.RegularExpressions.Regex.Replace(StrConv(drw("PSC_DESC"), VbStrConv.ProperCase), System.Text.RegularExpressions.Regex.Escape(paramData("sFilter")), "<span style='color:red'>" & HttpUtility.HtmlEncode(paramData("sFilter")).Replace("$", "$$") & "</span>", System.Text.RegularExpressions.RegexOptions.IgnoreCase) & "</a></li>")
                            i = i + 1
                        Next
                        sResultset.AppendLine("</Ul>")
                    Else
                        ' When nothing matches, the reply is a single red "No Data Found" item in
                        ' the same UL shape, so the client can render every reply the same way.
                        sResultset.AppendLine("<Ul>")
                        sResultset.AppendLine("<li><a><span style='color:red'>No Data Found</span></a><li>")
                        sResultset.AppendLine("</Ul>")
                    End If
                Case "SUPPLIER"
                    ' The supplier branch works like the store branch but searches SUC_NAME. The
                    ' filter goes through the same upper-casing and quote doubling.
                    sFilter = " SUC_NAME like '%" & paramData("sFilter").ToUpper.Replace("'", "''") & "%' "
                    Dt = New PharmacyStoreBLL().GetSupplier(paramData("HoCode"), sFilter)
                    If Dt.Rows.Count > 0 Then
                        sResultset.AppendLine("<Ul style='white-space: nowrap;'>")
                        Dim i As Integer = 0
                        For Each drw As DataRow In Dt.Rows
                            If i > 50 Then Exit For
                            ' Entries call InsertSupplier with the proper-cased name and SU_CODE.
                            ' They use the same 51-row limit and the same highlight replacement as
                            ' the store list.
                            sResultset.AppendLine("<li><a href='javascript:void(0)' onclick=""" + "javascript:InsertSupplier('" + StrConv(drw("SUC_NAME"), VbStrConv.ProperCase) + "','" & drw("SU_CODE") & "');" + """>" & System.Text.RegularExpressions.Regex.Replace(StrConv(drw("SUC_NAME"), VbStrConv.ProperCase), System.Text.RegularExpressions.Regex.Escape(paramData("sFilter")), "<span style='color:red'>" & HttpUtility.HtmlEncode(paramData("sFilter")).Replace("$", "$$") & "</span>", System.Text.RegularExpressions.RegexOptions.IgnoreCase) & "</a></li>")
                            i = i + 1
                        Next
                        sResultset.AppendLine("</Ul>")
                    Else
                        sResultset.AppendLine("<Ul>")
                        sResultset.AppendLine("<li><a><span style='color:red'>No Data Found</span></a><li>")
                        sResultset.AppendLine("</Ul>")
                    End If

            End Select
            Return sResultset.ToString
        Catch ex As Exception
            Dim Objgen As New GenFunction
            Objgen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            ' On an exception the caller gets the plain text "Initializing Error" rather than an
            ' HTML list.
            Return "Initializing Error"
        End Try
    End Function

    ''' <summary>
    ''' ViewPODetails builds the HTML detail view for one purchase order. paramData must hold
    ''' pocslno, QtyDecimal and RateRound, while HoCode is taken from the session. Header fields
    ''' come from row 0 and each row of the table adds one item line, so every row is expected to
    ''' carry the header columns as well.
    ''' </summary>
    <WebMethod()>
    Public Shared Function ViewPODetails(ByVal paramData As Dictionary(Of String, String)) As String

        Try
            ' The inner Catch logs the error and returns an empty string, so the caller gets ""
            ' rather than an exception. The outer Finally is empty.
            Try
                Dim bll As New PharmacyStoreBLL
                Dim Dt As New DataTable
                Dim sResultSet As String = ""
                Dim strFullItemDesc = ""
                Dim strItemDesc As String = ""
                If Len(HttpContext.Current.Session("UserCode")) <= 0 Then
                    Return "<div style='margin-top:10px' class='cssNoContent'>" & "Session Expired" & "</div>"
                End If

                ' Looks up the item rows for the chosen PO serial number within the current
                ' session's hospital.
                Dt = bll.GetPOINDetl(paramData("pocslno"), HttpContext.Current.Session("HoCode"))

                If Not IsNothing(Dt) AndAlso Dt.Rows.Count > 0 Then
                    sResultSet = "<table id='tblIssItem' class='CommonTable' style='width:100%;height:100%;colour:black; border:none;font-size: 16px;'>"
                    sResultSet &= "<tr>"
                    ' IIf evaluates both branches. That is harmless here, because reading a DBNull
                    ' column returns DBNull rather than throwing. A null field shows as an empty
                    ' cell.
                    sResultSet &= "<td><b>PO.#</b></td><td><b>:</b></td><td><b>" & IIf(IsDBNull(Dt.Rows(0)("PO_NO")), "", Dt.Rows(0)("PO_NO")) & "</b></td> "
                    sResultSet &= "<td><b>PO. Date</b></td><td><b>:</b></td><td><b>" & IIf(IsDBNull(Dt.Rows(0)("POD_DATE")), "", Dt.Rows(0)("POD_DATE")) & "</b></td> "
                    sResultSet &= "</tr>"
                    sResultSet &= "<tr>"
                    sResultSet &= "<td><b>Store</b></td><td><b>:</b></td><td><b>" & IIf(IsDBNull(Dt.Rows(0)("PSC_DESC")), "", Dt.Rows(0)("PSC_DESC")) & "</b></td> "
                    sResultSet &= "<td><b>Entered By</b></td><td><b>:</b></td><td><b>" & IIf(IsDBNull(Dt.Rows(0)("USC_NAME")), "", Dt.Rows(0)("USC_NAME")) & "</b></td> "
                    sResultSet &= "</tr> "
                    sResultSet &= "<tr>"
                    sResultSet &= "<td><b>Supplier</b></td><td><b>:</b></td><td><b>" & IIf(IsDBNull(Dt.Rows(0)("SUC_NAME")), "", Dt.Rows(0)("SUC_NAME")) & "</b></td> "
                    sResultSet &= "<td><b>Order Type</b></td><td><b>:</b></td><td><b>" & IIf(IsDBNull(Dt.Rows(0)("TYPEDESC")), "", Dt.Rows(0)("TYPEDESC")) & "</b></td> "
                    sResultSet &= "</tr> "
                    ' The Remarks row is added only when POC_REMARK is not null and not just
                    ' whitespace. The row's remark cell spans the other four columns.
                    If Not IsDBNull(Dt.Rows(0)("POC_REMARK")) Then
                        If Dt.Rows(0)("POC_REMARK").ToString.Trim.Length > 0 Then
                            sResultSet &= "<tr>"
                            sResultSet &= "<td><b>Remarks</b></td><td><b>:</b></td><td colspan='4'><b>" & IIf(IsDBNull(Dt.Rows(0)("POC_REMARK")), "", Dt.Rows(0)("POC_REMARK")) & "</b></td> "
                            sResultSet &= "</tr> "
                        End If
                    End If
                    ' The item grid is nested inside one cell that spans all six header columns.
                    sResultSet &= "<tr><td colspan='6' >"
                    sResultSet &= "<table id='tblIssItem' class='CommonTable' style='width:100%;height:100%;colour:black; border:none;font-size: 16px;'>"
                    sResultSet &= "<tr class='header' style='background: rgb(90, 203, 199);' > <th style='background-color: #00719a;color: white;' > "
                    sResultSet &= "<span>Sl#</span>"
                    sResultSet &= "</th>"
                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Item Alias </span>"
                    sResultSet &= "</th>"
                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Item</span>"
                    sResultSet &= "</th>"
                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Qty</span>"
                    sResultSet &= "</th>"
                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Qty Type</span>"
                    sResultSet &= "</th>"

                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Free Qty</span>"
                    sResultSet &= "</th>"

                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Free Qty Type</span>"
                    sResultSet &= "</th>"
                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Purc. Rate</span>"
                    sResultSet &= "</th>"
                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>MRP</span>"
                    sResultSet &= "</th>"
                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Disc. </span>"
                    sResultSet &= "</th>"
                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Tax Amount</span>"
                    sResultSet &= "</th>"
                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Tax</span>"
                    sResultSet &= "</th>"
                    sResultSet &= "<th style='background-color: #00719a;color: white;' align='left' >"
                    sResultSet &= "<span>Amount</span>"
                    sResultSet &= "</th><th></th></tr>"
                    ' Writes one table row for each DataRow, in the order the BLL returned them.
                    For i = 0 To Dt.Rows.Count - 1
                        With Dt
                            sResultSet &= "<tr style='border: none;'>"
                            sResultSet &= "<td style='border: none;'>" & .Rows(i)("SL")
                            ' Each row carries its item code in a hidden input inside the
                            ' serial-number cell.
                            sResultSet &= "<input type='hidden' id='hdnItCode' value='" & .Rows(i)("IT_CODE") & "'/>"
                            sResultSet &= "</td>"
                            ' Apostrophes are removed from the alias. A null alias shows as blank.
                            sResultSet &= "<td style='border: none;'>" & IIf(IsDBNull(.Rows(i)("ITC_ALIAS")), "", .Rows(i)("ITC_ALIAS").ToString.Replace("'", "")) & "</td> "
                            'For Long Product Name
                            If Len(StrConv(.Rows(i)("ITC_DESC"), VbStrConv.ProperCase)) > 30 Then
                                ' Names longer than 30 characters are cut to their first 27
                                ' characters plus "...", which gives exactly 30. The full name
                                ' goes into the title tooltip. For example, a 40-character name
                                ' shows its first 27 characters and "...".
                                strFullItemDesc = StrConv(.Rows(i)("ITC_DESC"), VbStrConv.ProperCase)
                                strItemDesc = Left(StrConv(.Rows(i)("ITC_DESC"), VbStrConv.ProperCase), 27) & "..."
                            Else
                                strFullItemDesc = StrConv(.Rows(i)("ITC_DESC"), VbStrConv.ProperCase)
                                strItemDesc = StrConv(.Rows(i)("ITC_DESC"), VbStrConv.ProperCase)
                            End If
                            ' Both the tooltip and the cell text are HTML-encoded after
                            ' proper-casing.
                            sResultSet &= "<td style='border: none;' title='" & HttpUtility.HtmlEncode(strFullItemDesc) & "'>" & HttpUtility.HtmlEncode(strItemDesc) & "</td> "
                            ' FormatNumber uses the QtyDecimal digit count sent by the client, and
                            ' TriState.False for grouping means no thousands separators. For
                            ' example, 1234.5 with QtyDecimal 2 gives "1234.50".
                            sResultSet &= "<td style='border: none;' align='right' >" & IIf(IsDBNull(.Rows(i)("PDN_QTY")), "", FormatNumber(.Rows(i)("PDN_QTY"), paramData("QtyDecimal"), TriState.UseDefault, TriState.UseDefault, TriState.False)) & "</td>"
                            sResultSet &= "<td style='border: none;' >" & IIf(IsDBNull(.Rows(i)("ITC_PURTYPE")), "", .Rows(i)("ITC_PURTYPE")) & "  </td>"
                            sResultSet &= "<td style='border: none;' align='right' >" & IIf(IsDBNull(.Rows(i)("PDN_FREE")), "", FormatNumber(.Rows(i)("PDN_FREE"), paramData("QtyDecimal"), TriState.UseDefault, TriState.UseDefault, TriState.False)) & "  </td>"
                            sResultSet &= "<td style='border: none;'>" & IIf(IsDBNull(.Rows(i)("ITC_FRETYPE")), "", .Rows(i)("ITC_FRETYPE")) & "  </td>"
                            ' Purchase rate and MRP use RateRound. Discount, tax amount and line
                            ' value below use QtyDecimal, so the two can be set independently by
                            ' the caller.
                            sResultSet &= "<td style='border: none;' align='right' >" & IIf(IsDBNull(.Rows(i)("PDN_RATE")), "", FormatNumber(.Rows(i)("PDN_RATE"), paramData("RateRound"), TriState.UseDefault, TriState.UseDefault, TriState.False)) & " </td>"
                            sResultSet &= "<td style='border: none;' align='right' >" & IIf(IsDBNull(.Rows(i)("PDN_MRP")), "", FormatNumber(.Rows(i)("PDN_MRP"), paramData("RateRound"), TriState.UseDefault, TriState.UseDefault, TriState.False)) & " </td>"
                            sResultSet &= "<td style='border: none;' align='right' >" & IIf(IsDBNull(.Rows(i)("PDN_DISAMT")), "", FormatNumber(.Rows(i)("PDN_DISAMT"), paramData("QtyDecimal"), TriState.UseDefault, TriState.UseDefault, TriState.False)) & " </td>"
                            sResultSet &= "<td style='border: none;' align='right' >" & IIf(IsDBNull(.Rows(i)("PDN_TAXAMT")), "", FormatNumber(.Rows(i)("PDN_TAXAMT"), paramData("QtyDecimal"), TriState.UseDefault, TriState.UseDefault, TriState.False)) & " </td>"
                            sResultSet &= "<td style='border: none;'>" & IIf(IsDBNull(.Rows(i)("TXC_DESC")), "", .Rows(i)("TXC_DESC")) & " </td>"
                            sResultSet &= "<td style='border: none;' align='right' >" & IIf(IsDBNull(.Rows(i)("PDN_VALUE")), "", FormatNumber(.Rows(i)("PDN_VALUE"), paramData("QtyDecimal"), TriState.UseDefault, TriState.UseDefault, TriState.False)) & "</td>"
                            ' The view icon's data-itemCode and data-itemName values match the
                            ' ItmCode and ItemName parameters of lastThreePurchaseDetails. The
                            ' name is HTML-encoded for the attribute.
                            sResultSet &= "<td style='border: none;'><img src='../Img/view.png' title='View Last Three Purchases' alt='' class='GetItem' data-itemCode='" & .Rows(i)("IT_CODE") & "' data-itemName='" & HttpUtility.HtmlEncode(.Rows(i)("ITC_DESC")) & "'>" & "</td>"
                            sResultSet &= "</tr>"
                        End With
                    Next
                    ' The total row puts the "Total Amount" label and the value in the cells that
                    ' follow a ten-column spacer.
                    sResultSet &= "<tr>"
                    sResultSet &= "<td style='border: none;' colspan='10' ><td>"
                    sResultSet &= "<td style='background-color: #00719a;color: white;border: none;' align='right'  >"
                    sResultSet &= "Total Amount :"
                    sResultSet &= "</td>"
                    sResultSet &= "<td style='background-color: #00719a;color: white;border: none;'  align='right' >"
                    ' The total is read from PON_AMOUNT on row 0 only, not summed from the item
                    ' rows. It is formatted with QtyDecimal.
                    sResultSet &= "<span>" & IIf(IsDBNull(Dt.Rows(0)("PON_AMOUNT")), "", FormatNumber(Dt.Rows(0)("PON_AMOUNT"), paramData("QtyDecimal"), TriState.UseDefault, TriState.UseDefault, TriState.False)) & "</span>"
                    sResultSet &= "</td>"
                    sResultSet &= "</tr>"
                    sResultSet &= "</table></td></tr>"
                    sResultSet &= "</table>"
                Else
                    ' A null or empty result gives a "not found" message block instead of a table.
                    sResultSet = "<div style='margin-top:10px' class='cssNoContent'>" & "Item Details Not Found." & "</div>"
                End If
                Return sResultSet
            Catch ex As Exception
                Dim Objgen As New GenFunction
                Objgen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
                Return ""
            End Try
        Finally

        End Try

    End Function
    ''' <summary>
    ''' Returns HTML for the recent purchases of one item. QtyRound sets the digits for quantities
    ''' and stock value, and RateRound sets the digits for rates. If the lookup returns Nothing or
    ''' no rows, the result is an empty string. The number of rows written is whatever
    ''' GetlastThreePurchaseDetails returns.
    ''' </summary>
    <WebMethod()>
    Public Shared Function lastThreePurchaseDetails(ByVal ItmCode As String, ItemName As String, QtyRound As Integer, RateRound As Integer) As String
        Try
            Try
                Dim bll As New IndentPreparationBLL
                Dim Dt As New DataTable
                Dim sb As New System.Text.StringBuilder
                If Len(HttpContext.Current.Session("UserCode")) <= 0 Then
                    Return "<div style='margin-top:10px' class='cssNoContent'>" & "Session Expired" & "</div>"
                End If
                ' Only the item code is passed, with no hospital code from the session.
                Dt = bll.GetlastThreePurchaseDetails(ItmCode)
                If Not IsNothing(Dt) Then
                    If Dt.Rows.Count > 0 Then
                        sb.Append("<div>")
                        sb.Append("<table class='CommonTable' style='width:100%;height:100%;colour:black; border:none;font-size: 16px;     font-family: Arial, Helvetica, sans-serif;'><tr><td>" &
                                  "Last 3 Purchase details of <b style='color: rgb(255, 255, 255);background-color: #FF6600;padding: 5px;text-shadow: 1px 1px 2px #2F2626;'>" & HttpUtility.HtmlEncode(ItemName) & "</b>" & "</td></tr></table>")
                        sb.Append("<table style='width:100%;' class='RulledTable'>")
                        sb.Append("<tr>")
                        sb.Append("<th style='background-color: #00719a;color: white;' align='left'>Doc#</th>")
                        sb.Append("<th style='background-color: #00719a;color: white;' align='left'>Bill#</th>")
                        sb.Append("<th style='background-color: #00719a;color: white;' align='left'>Pur.Date</th>")
                        sb.Append("<th style='background-color: #00719a;color: white;' align='left'>Party</th>")
                        sb.Append("<th style='background-color: #00719a;color: white;' align='left'>Batch</th>")
                        sb.Append("<th style='background-color: #00719a;color: white;' align='right'>Purch.Rate</th>")
                        sb.Append("<th style='background-color: #00719a;color: white;' align='right'>Stock Value</th>")
                        ' The Qty and Free headers each span two columns. They cover the number
                        ' cell and the unit-type cell (purchtype or freetype) written for each
                        ' row.
                        sb.Append("<th colspan='2' align='center' style='text-align: right;background-color: #00719a;color: white;'>Qty</th>")
                        sb.Append("<th colspan='2' align='center' style='text-align: right;background-color: #00719a;color: white;'>Free</th>")
                        sb.Append("</tr>")
                        For Each drw As DataRow In Dt.Rows
                            sb.Append("<tr>")
                            sb.Append("<td>" & drw("doc") & "</td>")
                            sb.Append("<td>" & drw("bill") & "</td>")
                            ' CDate needs DAY to hold a date. A DBNull there throws, and the Catch
                            ' then returns an empty string for the whole table.
                            sb.Append("<td>" & CDate(drw("DAY")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "</td>")
                            If Not IsDBNull(drw("Suplier")) Then
                                ' A null supplier gives an empty cell, so the column count stays
                                ' the same for every row.
                                sb.Append("<td>" & StrConv(drw("Suplier"), VbStrConv.ProperCase) & "</td>")
                            Else
                                sb.Append("<td>" & "</td>")
                            End If
                            sb.Append("<td>" & drw("itc_batchno") & "</td>")
                            If Not IsDBNull(drw("rates")) Then
                                ' Val parses the value's text. FormatNumber then forces a leading
                                ' zero, turns off parentheses for negatives and turns off
                                ' grouping. For example, 0.5 with RateRound 2 gives "0.50".
                                sb.Append("<td style='text-align: right;'>" & FormatNumber(Val(drw("rates")), RateRound, TriState.True, TriState.False, TriState.False) & "</td>")
                            Else
                                sb.Append("<td style='text-align: right;'>" & "</td>")
                            End If
                            If Not IsDBNull(drw("stkvalue")) Then
                                ' Stock value is formatted with QtyRound, not RateRound.
                                sb.Append("<td style='text-align: right;'>" & FormatNumber(Val(drw("stkvalue")), QtyRound, TriState.True, TriState.False, TriState.False) & "</td>")
                            Else
                                sb.Append("<td style='text-align: right;'>" & "</td>")
                            End If
                            If Not IsDBNull(drw("qty")) Then
                                ' Null quantity or free values give empty right-aligned cells
                                ' instead of 0.
                                sb.Append("<td style='text-align: right;'>" & FormatNumber(Val(drw("qty")), QtyRound, TriState.True, TriState.False, TriState.False) & "</td>")
                            Else
                                sb.Append("<td style='text-align: right;'>" & "</td>")
                            End If
                            sb.Append("<td>" & drw("purchtype") & "</td>")
                            If Not IsDBNull(drw("free")) Then
                                sb.Append("<td style='text-align: right;'>" & FormatNumber(Val(drw("free")), QtyRound, TriState.True, TriState.False, TriState.False) & "</td>")
                            Else
                                sb.Append("<td style='text-align: right;'>" & "</td>")
                            End If
                            sb.Append("<td>" & drw("freetype") & "</td>")
                            sb.Append("</tr>")
                        Next
                        sb.Append("</table>")
                        sb.Append("</div>")
                    End If
                End If
                Return sb.ToString
            Catch ex As Exception
                Dim Objgen As New GenFunction
                Objgen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
                Return ""
            End Try
        Finally

        End Try

    End Function
    ''' <summary>
    ''' The search button and the first page load both lead here. The event arguments are not used.
    ''' </summary>
    Protected Sub SearchBtn_ServerClick(sender As Object, e As EventArgs) Handles SearchBtn.ServerClick
        FillRepeater()
    End Sub

    ''' <summary>
    ''' FillRepeater checks the date range, asks the BLL for approved POs in that range for the
    ''' session's hospital, store selection and chosen supplier, and binds the result to the
    ''' repeater.
    ''' </summary>
    Sub FillRepeater()
        Try
            Dim Dt As New DataTable
            ' These are untyped locals. A blank date box leaves its value as Nothing, and that
            ' Nothing is what gets passed to the BLL.
            Dim FrmDate, ToDate
            Dim Storeselcnt
            Dim sSupplierCode As String = hidSuCode.Value.Trim()

            If txtFrmDate.Value.Trim.Length > 0 Then
                ' Only non-blank text is parsed, using the dd/MM/yyyy pattern also used in
                ' Page_Load. On failure a warning is shown, focus moves to the box, and no query
                ' runs.
                If Not _genFn.ConvertToDate(txtFrmDate.Value.Trim, FrmDate, "dd/MM/yyyy") Then
                    _genFn.RunScript(Me, "ShowError('Warning','Invalid From Date ');", True)
                    txtFrmDate.Focus()
                    Exit Sub
                End If
            End If

            If txtToDate.Value.Trim.Length > 0 Then
                If Not _genFn.ConvertToDate(txtToDate.Value.Trim, ToDate, "dd/MM/yyyy") Then
                    _genFn.RunScript(Me, "ShowError('Warning','Invalid To Date ');", True)
                    txtToDate.Focus()
                    Exit Sub
                End If
            End If

            ' A From date later than the To date stops the search before the query. For example, a
            ' From date one day after the To date shows the warning and keeps the previous grid
            ' contents.
            If FrmDate > ToDate Then
                _genFn.RunScript(Me, "ShowError('Warning','From Date Cannot be Greater than To Date ');", True)
                txtFrmDate.Focus()
                Exit Sub
            End If

            ' StoreCounter is read from the session and passed on as the store selection.
            Storeselcnt = Session("StoreCounter")

            ' The supplier code comes from the trimmed hidden field. An empty string is passed
            ' when no supplier is set.
            Dt = New PharmacyStoreBLL().POApprovedList(FrmDate, ToDate, Storeselcnt, Session("HoCode"), sSupplierCode)
            If Dt.Rows.Count > 0 Then
                rptPOApprovedSearch.DataSource = Dt
                rptPOApprovedSearch.DataBind()
            Else
                ' Binding Nothing clears rows left from an earlier search, so an empty result
                ' shows no stale orders.
                rptPOApprovedSearch.DataSource = Nothing
                rptPOApprovedSearch.DataBind()
            End If

        Catch ex As Exception
            Dim Objgen As New GenFunction
            Objgen.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' The save handler cancels approval for every checked repeater row. Each checked row needs a
    ''' remark, and the whole list goes to the BLL in one call together with the page name, user
    ''' code and client IP.
    ''' </summary>
    Protected Sub btnSave_ServerClick(sender As Object, e As EventArgs) Handles btnSave.ServerClick
        Try
            Dim chkEnabled As Boolean = False
            Dim Gen As GenFunction
            Dim bll As New PharmacyStoreBLL

            Dim popprove As POApprove
            Dim rsltCode As Object

            Dim polist As New List(Of POApprove)
            Dim sFilePath, sFileName, sUsercode, sClientIP As String

            Gen = New GenFunction
            ' The page file name, the user code and the client IP are collected once and passed
            ' with the list to CancelPOApprDisp.
            sFilePath = Request.Path
            sFileName = System.IO.Path.GetFileName(sFilePath)
            sUsercode = Session("UserCode")
            sClientIP = Gen.GetClientIPAddress()

            With rptPOApprovedSearch
                For item As Integer = 0 To .Items.Count - 1
                    ' Rows are checked in repeater order, and only checked rows build a POApprove.
                    If DirectCast(.Items(item).FindControl("chkAppprove"), CheckBox).Checked = True Then
                        chkEnabled = True
                        popprove = New POApprove
                        ' The PO serial number comes from each row's hidden field, and the
                        ' approving user is the current session user.
                        popprove.POC_SLNO = DirectCast(.Items(item).FindControl("hidpocslno"), HtmlInputHidden).Value
                        popprove.PO_APPR_USR = Session("UserCode")
                        popprove.POC_APPREMARK = DirectCast(.Items(item).FindControl("txtRemarks"), TextBox).Text
                        ' The first checked row with a blank remark stops the handler before any
                        ' BLL call. No order is cancelled, including checked rows that came before
                        ' it.
                        If DirectCast(.Items(item).FindControl("txtRemarks"), TextBox).Text.Trim.Length <= 0 Then
                            Gen.RunScript(Me, "ShowError('Warning','Reason cannot be blank ');", True)
                            CType(.Items(item).FindControl("txtRemarks"), TextBox).Focus()
                            Exit Sub
                        End If
                        polist.Add(popprove)
                    End If

                Next
            End With

            ' With nothing checked there is no BLL call and no grid refresh.
            If Not chkEnabled Then
                Gen.RunScript(Me, "ShowError('Warning','Please select any Purchase Order')", False)
                Exit Sub
            End If
            rsltCode = bll.CancelPOApprDisp(polist, sFileName, sUsercode, sClientIP)
            ' Success is reported only when the result is the String "Success". Any other string
            ' shows the failure warning, and a result that is not a String shows no message.
            If TypeOf rsltCode Is String Then
                If rsltCode = "Success" Then
                    Gen.RunScript(Me, "ShowError('Information','PO Approval Cancellation Succesfull')", False)
                Else
                    Gen.RunScript(Me, "ShowError('Warning','PO Approval Cancellation Failed')", False)
                End If
            End If
            ' The grid is reloaded after the call, whatever the outcome, so it shows the current
            ' approved list.
            FillRepeater()
        Catch ex As Exception
            _genFn.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod.Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
            ' Errors are logged, and a generic "Save Failed" error is shown.
            _genFn.RunScript(Me, "ShowError('Error','Save Failed');", False)
        End Try
    End Sub
    ''' <summary>
    ''' LoadRights shows the store selection span when the user's menu data for the PS module holds
    ''' the ALLOW_STORE_SELECTION_POAPPROVAL entry.
    ''' </summary>
    Sub LoadRights()
        Dim Menubll As New MenuBLL
        Dim dt As New DataTable
        dt = Menubll.GetUserMenuData(Session("HoCode"), Session("UserCode"), Session("UserName"), "PS", "S", "")
        ' This only makes the span visible. When the entry is absent, the span keeps the
        ' visibility it already had.
        If dt.Select("CMENU_UNIQUEID='ALLOW_STORE_SELECTION_POAPPROVAL'").Count > 0 Then
            spnStoreselect.Visible = True
        End If
    End Sub
End Class
