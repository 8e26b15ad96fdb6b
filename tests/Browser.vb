' Drives the running site (README: start.sh) over HTTP as a browser does: cookies, the page's fields for postbacks, JSON for page methods.
Public Class Browser
    Public Const PagePath = "src/POApprovalCancellation.aspx"
    Public ReadOnly Client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Public Html As String

    Public Shared Function SignedIn(Optional userCode As String = "U1", Optional storeCode As String = "S1", Optional hoCode As String = "H1") As Browser
        Dim b As New Browser
        b.Html = b.Send("stubs/Login.aspx?ReturnUrl=/" & PagePath, New FormUrlEncodedContent(New Dictionary(Of String, String) From {
            {"UserCode", userCode}, {"UserName", userCode}, {"HoCode", hoCode}, {"StoreCounter", storeCode}}))
        Return b
    End Function

    Public Function Send(path As String, Optional content As HttpContent = Nothing) As String
        Dim response = If(content Is Nothing, Client.GetAsync(path), Client.PostAsync(path, content)).Result
        Return response.Content.ReadAsStringAsync().Result
    End Function

    ' Posts the page's form back as a click on the target would, with its inputs (ticked boxes only as given) and the fields given.
    Public Function PostBack(target As String, Optional fields As Dictionary(Of String, String) = Nothing) As String
        Dim form As New Dictionary(Of String, String) From {{"__EVENTTARGET", target}}
        For Each input As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim name = Regex.Match(input.Value, "name=""([^""]+)""").Groups(1).Value
            If name <> "" AndAlso Not Regex.IsMatch(input.Value, "type=""(checkbox|button)""") AndAlso Not form.ContainsKey(name) Then
                form(name) = WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
            End If
        Next
        For Each field In If(fields, New Dictionary(Of String, String))
            form(field.Key) = field.Value
        Next
        Html = Send(PagePath, New FormUrlEncodedContent(form))
        Return Html
    End Function

    Public Function PageMethod(name As String, json As String) As String
        Dim answer = Send(PagePath & "/" & name, New StringContent(json, Text.Encoding.UTF8, "application/json"))
        Return Text.Json.JsonDocument.Parse(answer).RootElement.GetProperty("d").GetString()
    End Function

    ' The repeater row's name prefix for the PO with that serial number.
    Public Function RowOf(pocSlno As Integer) As String
        Return Regex.Match(Html, "name=""([^""]+)\$hidpocslno""[^>]*value=""" & pocSlno & """").Groups(1).Value
    End Function

    Public Shared Function Day(daysBack As Integer) As String
        Return Date.Today.AddDays(-daysBack).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function
End Class
