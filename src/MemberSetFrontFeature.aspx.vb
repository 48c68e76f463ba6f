'Stand-in for the back office's sign-in and permissions, which this project does not hold:
'opening this page signs in a staff member and grants the member expiration setting editor to the session.
Partial Public Class Preferences_MemberSetFrontFeature
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        System.Web.Security.FormsAuthentication.SetAuthCookie("staff", False)
        Session("Member_SetFrontFeature") = True
    End Sub

End Class
