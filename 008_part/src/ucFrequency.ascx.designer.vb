Option Strict On
Option Explicit On


Partial Public Class UserControls_ucFrequency

    '''<summary>
    '''Radio10minutes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Radio10minutes As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Radio30minutes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Radio30minutes As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Radio1hour control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Radio1hour As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Radio2hours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Radio2hours As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Radio6hours control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Radio6hours As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''Radio1day control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Radio1day As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''RadioCustomSeconds control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RadioCustomSeconds As Global.System.Web.UI.WebControls.RadioButton

    '''<summary>
    '''CheckTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CheckTime As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''reqValCheckTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents reqValCheckTime As Global.System.Web.UI.WebControls.RequiredFieldValidator

    '''<summary>
    '''rangeValCheckTime control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rangeValCheckTime As Global.System.Web.UI.WebControls.RangeValidator

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Application property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,Global.ASP.global_asax)
        End Get
    End Property
End Class
