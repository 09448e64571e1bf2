Namespace Cylaza.Mediware.CAS.Core
    ' Helpers shared by the pages.
    Public Class GenFunction

        ' Sends a request without a signed-in user to the sign-in page, which returns to it.
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect("~/Login.aspx?ReturnUrl=" + HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        ' Registers the script with the page's ScriptManager, so that it runs after a full load and after an
        ' UpdatePanel postback alike; onReady waits for the page to be ready first.
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal onReady As Boolean)
            If onReady Then script = "$(function () { " + script + " });"
            ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
        End Sub

        ' Reads text in the given format into result.
        Public Function ConvertToDate(ByVal text As String, ByRef result As DateTime, ByVal format As String) As Boolean
            Return DateTime.TryParseExact(text, format, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, result)
        End Function

        Public Function GetDateString(ByVal day As DateTime, ByVal format As String) As String
            Return day.ToString(format)
        End Function

        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal fileName As String, ByVal folder As String)
            Call New AppSettings().SaveTextToFile(message, ex, fileName, folder)
        End Sub

        Public Function GetClientIPAddress() As String
            Return HttpContext.Current.Request.UserHostAddress
        End Function
    End Class
End Namespace
