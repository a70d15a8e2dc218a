Partial Public Class AvancePortafolio

    '''<summary>
    '''frmRegistry control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmRegistry As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Mostrar_Avance_PDF_PF control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Mostrar_Avance_PDF_PF As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''TablaAvancePF control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TablaAvancePF As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btnGuardar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnGuardar As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnImprimir control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnImprimir As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnGuardar2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnGuardar2 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''btnImprimir2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnImprimir2 As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Rut_Docente control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Rut_Docente As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
