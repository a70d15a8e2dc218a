Option Strict On
Option Explicit On


Partial Public Class FichasP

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
    '''Control divApplication.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents divApplication As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control Alerta_BO.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents Alerta_BO As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control dependencia.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents dependencia As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control tipo_ficha.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents tipo_ficha As Global.System.Web.UI.HtmlControls.HtmlInputHidden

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
    '''Control iTimeOut.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents iTimeOut As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''Control fecha_alerta.
    '''</summary>
    '''<remarks>
    '''Campo generado automáticamente.
    '''Para modificarlo, mueva la declaración del campo del archivo del diseñador al archivo de código subyacente.
    '''</remarks>
    Protected WithEvents fecha_alerta As Global.System.Web.UI.HtmlControls.HtmlInputHidden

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
