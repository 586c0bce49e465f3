Namespace Cylaza.Mediware.CAS.Core
    Public Class GenFunction
        ''' <summary>
        ''' The redirect passes True, which ends the response, so nothing after a redirecting call
        ''' runs for that request.
        ''' </summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect(WebConfigurationManager.AppSettings("SignInUrl"), True)
            End If
        End Sub

        ''' <summary>
        ''' Only text matching the format exactly is accepted, under the invariant culture:
        ''' "05/04/2026" with "dd/MM/yyyy" gives 5 April 2026. On failure the result is False and
        ''' the date holds DateTime.MinValue.
        ''' </summary>
        Public Function ConvertToDate(ByVal text As String, ByRef result As DateTime, ByVal format As String) As Boolean
            Return DateTime.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, result)
        End Function

        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception)
            ' The LogFile app setting wins; without it the log goes to App_Data/error.log under
            ' the site root.
            Dim path As String = If(WebConfigurationManager.AppSettings("LogFile"), HttpContext.Current.Server.MapPath("~/App_Data/error.log"))
            ' Creating the folder first keeps AppendAllText from failing on a missing directory;
            ' an existing folder is left as it is.
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
            IO.File.AppendAllText(path, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub

        Public Sub RunScript(ByVal page As Page, ByVal script As String)
            ' A fresh GUID key each time keeps several scripts registered in one request from
            ' replacing one another. True adds the script tags.
            ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
        End Sub
    End Class
End Namespace
