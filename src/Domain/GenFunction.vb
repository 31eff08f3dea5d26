Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>The general functions that the CRM pages call.</summary>
    Public Class GenFunction

        ''' <summary>Sends a visitor with no user in the session to the sign-in page that Web.config names (CRMLoginPage); the page does not run on.</summary>
        Public Sub CheckCRMSession()
            Dim context As System.Web.HttpContext = System.Web.HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect(System.Web.Configuration.WebConfigurationManager.AppSettings("CRMLoginPage"), True)
            End If
        End Sub

        ''' <summary>Runs the script in the browser after a full or a partial (UpdatePanel) postback.
        ''' With runOnce, the same script registered again in one response runs once; else each registration runs.</summary>
        Public Sub RunScript(ByVal page As System.Web.UI.Page, ByVal script As String, ByVal runOnce As Boolean)
            Dim key As String = If(runOnce, script, Guid.NewGuid().ToString())
            System.Web.UI.ScriptManager.RegisterStartupScript(page, page.GetType(), key, script, True)
        End Sub

        ''' <summary>True, with the date, when the text is exactly in the format.</summary>
        Public Function ConvertToDate(ByVal text As String, ByRef value As Date, ByVal format As String) As Boolean
            Return Date.TryParseExact(text, format, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, value)
        End Function

        ''' <summary>Appends an entry to App_Data/CRMLog.txt.</summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal source As String, ByVal detail As String)
            Dim folder As String = System.Web.HttpRuntime.AppDomainAppPath & "App_Data"
            IO.Directory.CreateDirectory(folder)
            IO.File.AppendAllText(IO.Path.Combine(folder, "CRMLog.txt"), String.Join(" | ", Now.ToString("yyyy-MM-dd HH:mm:ss"), message, source, detail) & Environment.NewLine & Convert.ToString(ex) & Environment.NewLine)
        End Sub

    End Class

End Namespace
