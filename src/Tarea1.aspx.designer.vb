Option Strict On
Option Explicit On

Partial Public Class Tarea1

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
    '''tb_T1_ASIGNATURA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tb_T1_ASIGNATURA As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''rec_T1_ASIGNATURA_EAEMCN control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_ASIGNATURA_EAEMCN As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''rec_T1_CURSO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_CURSO As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_OBJ_CURR_TXT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_OBJ_CURR_TXT As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_1_FECHA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_1_FECHA As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_1_DURACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_1_DURACION As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_1_OBJETIVOS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_1_OBJETIVOS As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_1_DESCRIPCION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_1_DESCRIPCION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_2_FECHA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_2_FECHA As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_2_DURACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_2_DURACION As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_2_OBJETIVOS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_2_OBJETIVOS As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_2_DESCRIPCION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_2_DESCRIPCION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_3_FECHA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_3_FECHA As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_3_DURACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_3_DURACION As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_3_OBJETIVOS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_3_OBJETIVOS As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_3_DESCRIPCION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_3_DESCRIPCION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''divDetalleTP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divDetalleTP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T1_TP_CURSO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_CURSO As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_TP_MODULO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_MODULO As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_TP_OBJ_APRE_TXT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_OBJ_APRE_TXT As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_TP_APRE_ESP_TXT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_APRE_ESP_TXT As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_TP_CRITE_ACTIV_TXT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_CRITE_ACTIV_TXT As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_TP_1_FECHA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_1_FECHA As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_TP_1_DURACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_1_DURACION As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_TP_1_OBJETIVOS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_1_OBJETIVOS As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_TP_1_DESCRIPCION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_1_DESCRIPCION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_TP_2_FECHA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_2_FECHA As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_TP_2_DURACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_2_DURACION As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_TP_2_OBJETIVOS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_2_OBJETIVOS As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_TP_2_DESCRIPCION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_2_DESCRIPCION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_TP_3_FECHA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_3_FECHA As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_TP_3_DURACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_3_DURACION As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''rec_T1_TP_3_OBJETIVOS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_3_OBJETIVOS As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T1_TP_3_DESCRIPCION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T1_TP_3_DESCRIPCION As Global.System.Web.UI.HtmlControls.HtmlTextArea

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
    '''rec_NOMBRE_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_NOMBRE_TABLA As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_ID_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_ID_TABLA As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''acceso control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents acceso As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Cod_Subsector control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Cod_Subsector As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Cod_Nivel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Cod_Nivel As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
