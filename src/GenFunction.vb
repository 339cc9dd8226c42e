Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Web
Imports System.Web.Hosting
Imports System.Web.UI

Public Class GenFunction

    Private Const SignInUrl As String = "~/Login.aspx"

    ''' <summary>
    ''' Sends the user to sign in when there is no session, or when UserCode or HoCode is missing.
    ''' Passing True ends the response, so the caller's code after this call does not run.
    ''' </summary>
    Public Sub CheckSession()
        Dim context As HttpContext = HttpContext.Current
        If context.Session Is Nothing OrElse context.Session("UserCode") Is Nothing OrElse context.Session("HoCode") Is Nothing Then
            context.Response.Redirect(SignInUrl, True)
        End If
    End Sub

    ''' <summary>
    ''' The script text also serves as the registration key, so the same script registered twice on
    ''' one page is emitted once. Startup scripts are placed at the end of the form; other blocks
    ''' are placed near its start.
    ''' </summary>
    Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal startup As Boolean)
        If startup Then
            ScriptManager.RegisterStartupScript(page, page.GetType(), script, script, True)
        Else
            ScriptManager.RegisterClientScriptBlock(page, page.GetType(), script, script, True)
        End If
    End Sub

    ''' <summary>
    ''' Succeeds only when text matches format exactly under the invariant culture; on failure,
    ''' result is left at DateTime.MinValue.
    ''' </summary>
    Public Function ConvertToDate(ByVal text As String, ByRef result As DateTime, ByVal format As String) As Boolean
        Return DateTime.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, result)
    End Function

    Public Function GetDateString(ByVal value As DateTime, ByVal format As String) As String
        Return value.ToString(format, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Appends one timestamped line to the file that the LogFile app setting names as a virtual
    ''' path. The lock on the type keeps writers in this process from interleaving.
    ''' </summary>
    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal source As String, ByVal detail As String)
        Dim line As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & " " & message
        If ex IsNot Nothing Then line = line & " " & ex.ToString()
        Dim logFile As String = HostingEnvironment.MapPath(ConfigurationManager.AppSettings("LogFile"))
        SyncLock GetType(GenFunction)
            File.AppendAllText(logFile, line & Environment.NewLine)
        End SyncLock
    End Sub

End Class
