Partial Public Class Plugins_CheckSQLSec

	'''<summary>
	'''PluginName control.
	'''</summary>
	Protected WithEvents PluginName As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''txtHostName control.
	'''</summary>
	Protected WithEvents txtHostName As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''DivHostName control.
	'''</summary>
	Protected WithEvents DivHostName As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''TextBox2 control.
	'''</summary>
	Protected WithEvents TextBox2 As Global.System.Web.UI.WebControls.TextBox

	'''<summary>
	'''RequiredField control.
	'''</summary>
	Protected WithEvents RequiredField As Global.System.Web.UI.WebControls.RequiredFieldValidator

	'''<summary>
	'''rangeValInteger control.
	'''</summary>
	Protected WithEvents rangeValInteger As Global.System.Web.UI.WebControls.RangeValidator

	'''<summary>
	'''UcFrequency1 control.
	'''</summary>
	Protected WithEvents UcFrequency1 As Global.UserControls_ucFrequency

	'''<summary>
	'''CheckBox1 control.
	'''</summary>
	Protected WithEvents CheckBox1 As Global.System.Web.UI.WebControls.CheckBox

	'''<summary>
	'''CheckBox2 control.
	'''</summary>
	Protected WithEvents CheckBox2 As Global.System.Web.UI.WebControls.CheckBox

	'''<summary>
	'''CheckBox4 control.
	'''</summary>
	Protected WithEvents CheckBox4 As Global.System.Web.UI.WebControls.CheckBox

	'''<summary>
	'''chkSMSNotify control.
	'''</summary>
	Protected WithEvents chkSMSNotify As Global.System.Web.UI.WebControls.CheckBox

	'''<summary>
	'''btnSave control.
	'''</summary>
	Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button

	'''<summary>
	'''btnAssignTo control.
	'''</summary>
	Protected WithEvents btnAssignTo As Global.System.Web.UI.WebControls.Button

	'''<summary>
	'''statusLabel control.
	'''</summary>
	Protected WithEvents statusLabel As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''AjaxPanelSave control.
	'''</summary>
	Protected WithEvents AjaxPanelSave As Global.Telerik.WebControls.RadAjaxPanel

	'''<summary>
	'''hdnConfigType control.
	'''</summary>
	Protected WithEvents hdnConfigType As Global.System.Web.UI.HtmlControls.HtmlInputHidden

	'''<summary>
	'''hdnConfigName control.
	'''</summary>
	Protected WithEvents hdnConfigName As Global.System.Web.UI.HtmlControls.HtmlInputHidden

	'''<summary>
	'''Image2 control.
	'''</summary>
	Protected WithEvents Image2 As Global.System.Web.UI.WebControls.Image

	'''<summary>
	'''LoadingPanel1 control.
	'''</summary>
	Protected WithEvents LoadingPanel1 As Global.Telerik.WebControls.AjaxLoadingPanel

	'''<summary>
	'''form1 control.
	'''</summary>
	Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
