Option Strict On
Option Explicit On


Partial Public Class licensing_dalmetro_license

    '''<summary>
    '''div_noscript control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_noscript As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''hid_SoftphoneSession control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_SoftphoneSession As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_SoftphoneApi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_SoftphoneApi As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_License control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_License As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''div_overlay control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_overlay As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_loading control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_loading As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_loading_wrapper control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_loading_wrapper As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''span_check control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents span_check As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_check_wrapper control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_check_wrapper As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_footer_terminate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_footer_terminate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_footer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_footer As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_wrapper control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_wrapper As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
