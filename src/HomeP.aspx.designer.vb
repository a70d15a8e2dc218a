Option Strict On
Option Explicit On

Partial Public Class HomeP

    '''<summary>
    '''Control form1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Control label_bienvenido.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents label_bienvenido As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control label_evidencia.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents label_evidencia As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control AE.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents AE As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control T1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents T1 As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control T2.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents T2 As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control T3.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents T3 As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control T4.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents T4 As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control T5.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents T5 As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control banner6.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents banner6 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control btn_manual_pf.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents btn_manual_pf As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control btn_obj_curr.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents btn_obj_curr As Global.System.Web.UI.HtmlControls.HtmlButton

    '''<summary>
    '''Control banner2.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents banner2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control banner3.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents banner3 As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control btnDescargaPDF.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents btnDescargaPDF As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''Control Alerta_BO.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Alerta_BO As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control LISTA_CAMPOS_SELECT.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents LISTA_CAMPOS_SELECT As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control LISTA_CAMPOS_FORMATOS.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents LISTA_CAMPOS_FORMATOS As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control LISTA_CAMPOS_LARGOS.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents LISTA_CAMPOS_LARGOS As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control LISTA_CAMPOS_ALINEACION.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents LISTA_CAMPOS_ALINEACION As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control iCurrentRow.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents iCurrentRow As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control iLinkColum.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents iLinkColum As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control stRefrescarBoset.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents stRefrescarBoset As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control stPreFilter.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents stPreFilter As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control stMode.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents stMode As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control iTimeOut.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents iTimeOut As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control stServerPageLoadError.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents stServerPageLoadError As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control stReturnURL.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents stReturnURL As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control onDialog.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents onDialog As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control primeraVez.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents primeraVez As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control primeraVezMod.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents primeraVezMod As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control manual_PF_Cli.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents manual_PF_Cli As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control manual_PF_Serv.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents manual_PF_Serv As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control manual_AE_Cli.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents manual_AE_Cli As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control manual_AE_Serv.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents manual_AE_Serv As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control Obj_curr_Cli.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Obj_curr_Cli As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control Obj_curr_Serv.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Obj_curr_Serv As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control nivel.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents nivel As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control C1_1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents C1_1 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control C1_2.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents C1_2 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control C2_1.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents C2_1 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control C2_2.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents C2_2 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control Art_70.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Art_70 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control idEvaluacion.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents idEvaluacion As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control uso_datos.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents uso_datos As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control dependencia.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents dependencia As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control mostrarInfoCierrePF.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents mostrarInfoCierrePF As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control MostrarAlertaCierrePortafolio.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents MostrarAlertaCierrePortafolio As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control MostrarFormAutorizacion.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents MostrarFormAutorizacion As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control MostarBotonFormulario.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents MostarBotonFormulario As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control MostrarBotonCopia.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents MostrarBotonCopia As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control MostrarBotonCopiaPSAD.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents MostrarBotonCopiaPSAD As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control contenidoalerta.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents contenidoalerta As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control modo.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents modo As Global.System.Web.UI.HtmlControls.HtmlInputHidden
End Class
