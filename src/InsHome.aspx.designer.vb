Partial Class INS_InsHome
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''hidden_button control.
    '''</summary>
    Protected WithEvents hidden_button As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''hdn_banner control.
    '''</summary>
    Protected WithEvents hdn_banner As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdn_value control.
    '''</summary>
    Protected WithEvents hdn_value As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdn_url control.
    '''</summary>
    Protected WithEvents hdn_url As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''hdnPeriodRange control.
    '''</summary>
    Protected WithEvents hdnPeriodRange As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''btn_addnewrequest control.
    '''</summary>
    Protected WithEvents btn_addnewrequest As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''litData control.
    '''</summary>
    Protected WithEvents litData As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Profile property.
    '''</summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
