' Stand-in for the larger program's sign-in, which is not rebuilt: it puts UserCode, UserName, HoCode, LbCode
' and OutletCode in the session from what it is given and returns to ReturnUrl.
Public Class StubLogin
    Inherits System.Web.UI.Page
    Protected ReturnUrl As System.Web.UI.HtmlControls.HtmlInputHidden

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ReturnUrl.Value = Request("ReturnUrl")
        If Len(Request("UserCode")) > 0 Then
            For Each key As String In {"UserCode", "UserName", "HoCode", "LbCode", "OutletCode"}
                Session(key) = Request(key)
            Next
            Response.Redirect(If(Len(ReturnUrl.Value) > 0, ReturnUrl.Value, "~/"))
        End If
    End Sub
End Class
