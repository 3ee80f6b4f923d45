Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.UI

''General functions shared by the pages
Public Class GenFunction
    ''Dates are written and read in one culture, so that both agree
    Private Shared ReadOnly DateCulture As CultureInfo = CultureInfo.InvariantCulture

    ''Sends a request without a signed-in user to the sign-in page, which comes back here after
    Public Sub CheckSession()
        Dim context As HttpContext = HttpContext.Current
        If IsNothing(context.Session("UserCode")) Then
            context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl), True)
        End If
    End Sub

    Public Function GetDateString(ByVal value As Date, ByVal format As String) As String
        Return value.ToString(format, DateCulture)
    End Function

    Public Function ConvertToDate(ByVal value As String, ByRef result As Date, ByVal format As String) As Boolean
        Return Date.TryParseExact(value, format, DateCulture, DateTimeStyles.None, result)
    End Function

    ''Registers the script with the page's ScriptManager under a key of its own, so that every call runs,
    ''after a full postback and after the UpdatePanel's partial one
    Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal addScriptTags As Boolean)
        ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, addScriptTags)
    End Sub

    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal formName As String, ByVal userCode As String)
        Dim logFolder As String = Path.Combine(HttpRuntime.AppDomainAppPath, "Log")
        Directory.CreateDirectory(logFolder)
        File.AppendAllText(Path.Combine(logFolder, "ErrorLog.txt"),
                           Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & formName & " " & userCode & " " & message & Environment.NewLine &
                           If(IsNothing(ex), "", ex.ToString() & Environment.NewLine))
    End Sub
End Class
