Imports System.IO
Imports System.Web.Security

Namespace Cylaza.Mediware.CAS.Core
    Public Class GenFunction
        ' No signed-in user: to the sign-in page that Web.config names, with the way back to the page asked for.
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            ' Len of a session value that is Nothing is 0, so a missing UserCode and an empty one
            ' both count as signed out.
            If Len(context.Session("UserCode")) = 0 Then
                ' Redirect with no second argument ends the response here, so the page's own load
                ' code does not run. The tests see this as a 302 to the sign-in path.
                context.Response.Redirect(FormsAuthentication.LoginUrl & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal unusedText1 As String, ByVal unusedText2 As String)
            Dim folder As String = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            Directory.CreateDirectory(folder)
            ' Each entry is a sortable timestamp, the message and then the exception's full text.
            ' ex.ToString() is called, so ex must not be Nothing.
            File.AppendAllText(Path.Combine(folder, "error.log"), Now.ToString("s") & " " & message & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub

        Public Sub RunScript(ByVal page As Page, ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
            If addScriptTag Then
                ' Wrapping the script in $(document).ready delays it until the page has loaded, so
                ' it needs jQuery on the page.
                Script = "$(document).ready(function() {   " & Script & "});"
            End If
            ' A block whose type and key are already registered is skipped. The key is the time to
            ' the second plus a random number, so two scripts sent in the same response both run.
            ScriptManager.RegisterClientScriptBlock(page, page.GetType, DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
        End Sub
    End Class
End Namespace
