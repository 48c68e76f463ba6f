Partial Public Class Preferences_MemberSetFrontExpiration_Edit

    '''<summary>
    '''Head1 control.
    '''</summary>
    Protected WithEvents Head1 As Global.System.Web.UI.HtmlControls.HtmlHead

    '''<summary>
    '''dvAccessDenied control.
    '''</summary>
    Protected WithEvents dvAccessDenied As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblHeader control.
    '''</summary>
    Protected WithEvents lblHeader As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''settingForValue control.
    '''</summary>
    Protected WithEvents settingForValue As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''settingIDValue control.
    '''</summary>
    Protected WithEvents settingIDValue As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''dvUpdateText control.
    '''</summary>
    Protected WithEvents dvUpdateText As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lblSettingDescription control.
    '''</summary>
    Protected WithEvents lblSettingDescription As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''txtSettingDescription control.
    '''</summary>
    Protected WithEvents txtSettingDescription As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lblExpireDateType control.
    '''</summary>
    Protected WithEvents lblExpireDateType As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''optExpireDateManualSetting control.
    '''</summary>
    Protected WithEvents optExpireDateManualSetting As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''optExpireDateAutoSetting control.
    '''</summary>
    Protected WithEvents optExpireDateAutoSetting As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''txtNumberExpireDate control.
    '''</summary>
    Protected WithEvents txtNumberExpireDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''cboExpireDateType control.
    '''</summary>
    Protected WithEvents cboExpireDateType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkEndOfMonthYear control.
    '''</summary>
    Protected WithEvents chkEndOfMonthYear As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkIsDefaultSetting control.
    '''</summary>
    Protected WithEvents chkIsDefaultSetting As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''cmdUpdate control.
    '''</summary>
    Protected WithEvents cmdUpdate As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cmdCancel control.
    '''</summary>
    Protected WithEvents cmdCancel As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''mainForm control.
    '''</summary>
    Protected WithEvents mainForm As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''dvErrorMsg control.
    '''</summary>
    Protected WithEvents dvErrorMsg As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''showContent control.
    '''</summary>
    Protected WithEvents showContent As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Gets a strongly typed reference to the Profile object.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Gets a strongly typed reference to the HttpApplication object.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.GlobalParam
        Get
            Return CType(Context.ApplicationInstance, Global.ASP.GlobalParam)
        End Get
    End Property
End Class
