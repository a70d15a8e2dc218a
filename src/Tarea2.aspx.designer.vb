Partial Public Class Tarea2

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
    '''rec_T2_TIPO_EVALUACION_OPCION1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_TIPO_EVALUACION_OPCION1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_T2_TIPO_EVALUACION_OPCION2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_TIPO_EVALUACION_OPCION2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''divPregA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregA As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T2_OBJ_EVALUACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_OBJ_EVALUACION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''divPregB1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregB1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T2_ACTIVIDAD_EVALUACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_ACTIVIDAD_EVALUACION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''divPregB2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregB2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''T2_PRUEBA_GUIA_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents T2_PRUEBA_GUIA_TABLA As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divPregC1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregC1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''T2A_PAUTA_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents T2A_PAUTA_TABLA As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divPregC2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregC2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''T2B_PAUTA_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents T2B_PAUTA_TABLA As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divPregD1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregD1 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T2_INSTRUCCION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_INSTRUCCION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''divPregD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregD As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T2_ANALISIS_RESULT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_ANALISIS_RESULT As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T2_DESAF_ESTRATEG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_DESAF_ESTRATEG As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''divDetalleTP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divDetalleTP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T2_TP_TIPO_EVALUACION_OPCION1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_TP_TIPO_EVALUACION_OPCION1 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''rec_T2_TP_TIPO_EVALUACION_OPCION2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_TP_TIPO_EVALUACION_OPCION2 As Global.System.Web.UI.HtmlControls.HtmlInputRadioButton

    '''<summary>
    '''divPregATP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregATP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T2_TP_OBJ_EVALUACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_TP_OBJ_EVALUACION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''divPregB1TP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregB1TP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T2_TP_ACTIVIDAD_EVALUACION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_TP_ACTIVIDAD_EVALUACION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''divPregB2TP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregB2TP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''T2_TP_PRUEBA_GUIA_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents T2_TP_PRUEBA_GUIA_TABLA As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divPregC1TP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregC1TP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''T2A_TP_PAUTA_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents T2A_TP_PAUTA_TABLA As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divPregC2TP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregC2TP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''T2B_TP_PAUTA_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents T2B_TP_PAUTA_TABLA As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''divPregD1TP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregD1TP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T2_TP_INSTRUCCION control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_TP_INSTRUCCION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''divPregDTP control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents divPregDTP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''rec_T2_TP_ANALISIS_RESULT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_TP_ANALISIS_RESULT As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''rec_T2_TP_DESAF_ESTRATEG control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_T2_TP_DESAF_ESTRATEG As Global.System.Web.UI.HtmlControls.HtmlTextArea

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
    '''rec_NOMBRE_CAMPO control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_NOMBRE_CAMPO As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''rec_ID_TABLA control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rec_ID_TABLA As Global.System.Web.UI.HtmlControls.HtmlInputHidden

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
