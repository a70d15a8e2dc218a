Option Strict On
Option Explicit On


Partial Public Class cambiarcontrasena

    '''<summary>
    '''frmLogin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmLogin As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''new_pass control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents new_pass As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''in_RUT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents in_RUT As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''in_NOMBRE control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents in_NOMBRE As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''in_CONTRASENA1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents in_CONTRASENA1 As Global.System.Web.UI.HtmlControls.HtmlInputPassword

    '''<summary>
    '''in_CONTRASENA2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents in_CONTRASENA2 As Global.System.Web.UI.HtmlControls.HtmlInputPassword

    '''<summary>
    '''btn_ACEPTAR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_ACEPTAR As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''btn_CANCELAR control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_CANCELAR As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''loginLabel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents loginLabel As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''no_pass control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents no_pass As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''tr_banner2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tr_banner2 As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''banner_cllamados control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents banner_cllamados As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''loginVersion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents loginVersion As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''aux control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents aux As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''ap control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ap As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''correo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents correo As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''localurl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents localurl As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
