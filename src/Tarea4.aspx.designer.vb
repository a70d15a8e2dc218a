Partial Public Class Tarea4

    '''<summary>
    '''Control frmRegistry.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents frmRegistry As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Control desempeno.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents desempeno As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control guardar1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents guardar1 As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''Control divDetalle.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents divDetalle As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control tb_T4_ASIGNATURA.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents tb_T4_ASIGNATURA As Global.System.Web.UI.HtmlControls.HtmlTable

    '''<summary>
    '''Control rec_T4_ASIGNATURA_EAEMCN.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_ASIGNATURA_EAEMCN As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''Control rec_T4_CURSO.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_CURSO As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Control rec_T4_CANTIDAD.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_CANTIDAD As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Control rec_T4_OB_CURRICULAR.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_OB_CURRICULAR As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Control rec_T4_OB_CLASE.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_OB_CLASE As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Control rec_T4_SITUACION.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_SITUACION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Control TablaRecursos.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents TablaRecursos As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control divDetalleTP.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents divDetalleTP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control rec_T4_TP_CURSO.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_TP_CURSO As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Control rec_T4_TP_CANTIDAD.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_TP_CANTIDAD As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''Control rec_T4_TP_MODULO.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_TP_MODULO As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Control rec_T4_TP_OB_CURRICULAR.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_TP_OB_CURRICULAR As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Control rec_T4_TP_APREN_ESP_TXT.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_TP_APREN_ESP_TXT As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Control rec_T4_TP_CRITE_CLASE.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_TP_CRITE_CLASE As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Control rec_T4_TP_OB_CLASE.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_TP_OB_CLASE As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Control rec_T4_TP_CONTEX_CLASE.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_TP_CONTEX_CLASE As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Control rec_T4_TP_SITUACION.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_T4_TP_SITUACION As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''Control TablaRecursosTP.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents TablaRecursosTP As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control guardar2.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents guardar2 As Global.System.Web.UI.HtmlControls.HtmlImage

    '''<summary>
    '''Control rec_ID_PERIODO.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_ID_PERIODO As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control rec_RUT_DOCENTE.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_RUT_DOCENTE As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control rec_ID_EVALUACION.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_ID_EVALUACION As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control boRegistryMode.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents boRegistryMode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control ErrorMessage.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents ErrorMessage As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control MyRowstamp.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents MyRowstamp As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control Cod_Nivel.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Cod_Nivel As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control rec_NOMBRE_TABLA.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_NOMBRE_TABLA As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control rec_ID_TABLA.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_ID_TABLA As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control rec_NOMBRE_CAMPO.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_NOMBRE_CAMPO As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control rec_ID_DOCUMENTO.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents rec_ID_DOCUMENTO As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control DesEsp.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents DesEsp As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control DesEspWidth.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents DesEspWidth As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control DesEspHeight.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents DesEspHeight As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control Cod_Subsector.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Cod_Subsector As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control acceso.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents acceso As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control Id_Aplicacion.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Id_Aplicacion As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
