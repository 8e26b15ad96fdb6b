Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Web.UI

Namespace Cylaza.Sysatro.CAS.Core
    Public Class GenFunction
        ' Without a signed-in user the request ends in a redirect to the login page, which comes back here.
        Public Sub CheckSession()
            Dim ctx = HttpContext.Current
            If Len(ctx.Session("UserCode")) <= 0 Then
                ctx.Response.Redirect(VirtualPathUtility.ToAbsolute(ConfigurationManager.AppSettings("LoginPage")) & "?ReturnUrl=" & HttpUtility.UrlEncode(ctx.Request.RawUrl))
            End If
        End Sub

        ' Appends to App_Data/ErrorLog.txt under the site's root.
        Public Sub AddToLogFile(ByVal sMessage As String, ByVal ex As Exception, ByVal sModule As String, ByVal sUser As String)
            Dim sFolder = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            Directory.CreateDirectory(sFolder)
            File.AppendAllText(Path.Combine(sFolder, "ErrorLog.txt"), Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & sMessage & vbCrLf & ex.ToString() & vbCrLf)
        End Sub

        Public Function ConvertToDate(ByVal sDate As String, ByRef dtDate As Date, ByVal sFormat As String) As Boolean
            Return Date.TryParseExact(sDate, sFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, dtDate)
        End Function

        ' Runs the script once the page, or its partial update, has loaded.
        Public Sub RunScript(ByVal oPage As Page, ByVal sScript As String, ByVal bFlag As Boolean)
            ScriptManager.RegisterStartupScript(oPage, oPage.GetType(), sScript, sScript & ";", True)
        End Sub

        Public Function GetClientIPAddress() As String
            Return HttpContext.Current.Request.UserHostAddress
        End Function
    End Class
End Namespace
