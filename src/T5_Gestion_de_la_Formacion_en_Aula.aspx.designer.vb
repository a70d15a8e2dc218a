Option Strict On
Option Explicit On


Partial Public Class Tarea5

    '''<summary>
    '''frmRegistry control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmRegistry As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''desempeno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents desempeno As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''guardar1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents guardar1 As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''divDetalle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divDetalle As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''T5_TABLA_OPCION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents T5_TABLA_OPCION As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''rec_T5_M3_OPCION1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T5_M3_OPCION1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_T5_M3_OPCION2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T5_M3_OPCION2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_T5_TC_GENERAL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T5_TC_GENERAL As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T5_TC_MOTIVACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T5_TC_MOTIVACION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T5_TC_EXPERIENCIA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T5_TC_EXPERIENCIA As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''T5_TC_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents T5_TC_TABLA As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T5_TC_BALANCE control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T5_TC_BALANCE As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''guardar2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents guardar2 As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''rec_ID_PERIODO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_ID_PERIODO As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_RUT_DOCENTE control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_RUT_DOCENTE As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_ID_EVALUACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_ID_EVALUACION As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''boRegistryMode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents boRegistryMode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''ErrorMessage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''MyRowstamp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MyRowstamp As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_NOMBRE_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_NOMBRE_TABLA As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''ID_T5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ID_T5 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_ID_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_ID_TABLA As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_NOMBRE_CAMPO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_NOMBRE_CAMPO As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_ID_DOCUMENTO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_ID_DOCUMENTO As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''DesEsp control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DesEsp As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''DesEspWidth control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DesEspWidth As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''DesEspHeight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DesEspHeight As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Cod_Subsector control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Cod_Subsector As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''acceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents acceso As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Id_Aplicacion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Id_Aplicacion As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Cod_Nivel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Cod_Nivel As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
