Imports Solex.Base.Comun
Imports Solex.Base.DataAccess
Imports Newtonsoft.Json
Imports System.Web
Imports System.Web.Services
Public Class Tarea4
    Inherits System.Web.UI.Page

#Region "Global Variables"
    Dim myBoSession As BOSession
    Dim myBoSet As BOSET
    Dim myBoSetDocumento As BOSET
    ''' <summary>
    ''' Application id of the main BOSET; "294_Boset" is the session key under which that BOSET is
    ''' cached, and SaveData repeats the same value as a constant because a Shared method cannot
    ''' read this field.
    ''' </summary>
    Private Aplicacion_Id As Integer = 294
    ''' <summary>
    ''' Application id of the document BOSET; cargarTabla reads it back from session under the key
    ''' "296_Boset".
    ''' </summary>
    Private Aplicacion_Id_Documento As Integer = 296
    Private TablaMaestra As String = "PD_T4"
    Private tablaMaestraDocumento As String = "PD_DOCUMENTO"
#End Region

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Se obtiene la validacion de acceso solo lectura/escritura dentro de la variable de sesion de validacion de acceso segun rol y estado vigente/historico.
        Try
            ' Formatting Now as "yyyy/MM/dd" and converting it back to DateTime drops the time of
            ' day, so the opening-date check compares whole days only.
            Dim FechaActual As DateTime = DateTime.Now.ToString("yyyy/MM/dd")
            If Page.IsPostBack = False Then
                '----------------------------------------------------------------
                '                      BoSet de Planificador
                '----------------------------------------------------------------
                myBoSession = Session.Item("MySession")
                ' The BOSET is built only once per session and cached there with filtering and top
                ' limits turned off. Later loads and the Shared web methods reuse the same object,
                ' so whatever row and filter it holds is shared by every request in the session.
                If CType(Session(Aplicacion_Id & "_Boset"), BOSET) Is Nothing Then
                    Session(Aplicacion_Id & "_Boset") = CType(Session.Item("MySession"), BOSession).GetBoset(Aplicacion_Id, True)
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyFilter = False
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyTop = False
                End If
                myBoSet = CType(HttpContext.Current.Session(Aplicacion_Id & "_Boset"), BOSET)
                myBoSet.CurrentTable = TablaMaestra
                ' The opening date is read from the parameter table as text in day/month/year form
                ' (style 103) and converted to datetime, giving midnight of that day.
                Dim fechaApertura As DateTime = CType(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro = 'APERTURA_ELABORACION_PF'"), DateTime)
                FechaActual = DateTime.Now.ToString("yyyy/MM/dd")
                ' The save buttons are disabled only while today is strictly before the opening
                ' date. On the opening day itself FechaActual equals fechaApertura, so the buttons
                ' stay enabled.
                If FechaActual < fechaApertura Then
                    guardar1.Disabled = True
                    guardar2.Disabled = True
                End If

                '----------------------------------------------------------------
                '                    BoSet de Documento
                '----------------------------------------------------------------
                If CType(Session(Aplicacion_Id_Documento & "_Boset"), BOSET) Is Nothing Then
                    Session(Aplicacion_Id_Documento & "_Boset") = CType(Session.Item("MySession"), BOSession).GetBoset(Aplicacion_Id_Documento, True)
                    CType(Session(Aplicacion_Id_Documento & "_Boset"), BOSET).ApplyFilter = False
                    CType(Session(Aplicacion_Id_Documento & "_Boset"), BOSET).ApplyTop = False
                End If

                ' The access type for this page's table comes from the session hashtable keyed by
                ' rec_NOMBRE_TABLA. cargarTabla uses the same lookup and shows replace/delete
                ' actions only when the value is "E".
                acceso.Value = CType(HttpContext.Current.Session.Item("TipoAcceso"), System.Collections.Hashtable)(rec_NOMBRE_TABLA.Value)

                'Carga el registro activo de Tarea4 o crea uno nuevo según corresponda.
                If CargarRegistro() Then
                    ' The mode stored here is what the client later sends as [mode] to SaveData,
                    ' which accepts only "update".
                    boRegistryMode.Value = "update"
                Else
                    boRegistryMode.Value = "new"
                End If

                MostrarDesempenoEsperado()
                ComboNivel()
                ' These hidden fields expose the session's subsector and level to client script.
                Cod_Subsector.Value = Session("CodSubsector")
                Cod_Nivel.Value = Session("CodNivel")
            End If
        Catch ex As System.Exception
            ' Any failure during load is logged with the evaluation id, and the user sees only a
            ' generic connection message in ErrorMessage.
            cLog.WriteMessage("Load T4-" & Session("IdEvaluacion") & "-" & ex.Message)
            ErrorMessage.Value = "Error de conexión a Internet."
        End Try
    End Sub

    Sub ComboNivel()
        Dim hsDatosDesempeno As New Hashtable
        Dim strSubsector As String = ""
        strSubsector = Session("CodSubSector")
    End Sub

    Sub MostrarDesempenoEsperado()
        Dim hsDatosDesempeno As New Hashtable
        ' Example: with rec_NOMBRE_TABLA "T4", CodNivel "EMTP" and AnoPeriodo "P", the
        ' level-specific image is ../../Archivos/QME_T4EMTP_P.png. If that file is missing, the
        ' fallback is QME_T4_P.png. If neither exists on disk, DesEsp is left empty.
        Dim strImg As String = "../../Archivos/QME_" & rec_NOMBRE_TABLA.Value & Session.Item("CodNivel") & "_" & Session.Item("AnoPeriodo") & ".png"
        Dim strImgDefault As String = "../../Archivos/QME_" & rec_NOMBRE_TABLA.Value & "_" & Session.Item("AnoPeriodo") & ".png"
        If System.IO.File.Exists(Server.MapPath(strImg)) Then
            DesEsp.Value = strImg
        Else
            If System.IO.File.Exists(Server.MapPath(strImgDefault)) Then
                DesEsp.Value = strImgDefault
            Else
                DesEsp.Value = String.Empty
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when a row for the session's evaluation exists or has just been created, and
    ''' False when none could be loaded or saved. Before returning True it fills the form controls,
    ''' ID_TABLA and the rowstamp that SaveData checks later.
    ''' </summary>
    Function CargarRegistro() As Boolean
        'Guarda el id de la evaluacion en control de tarea hiddel , con esto se busca el id de la tarea.
        rec_ID_EVALUACION.Value = Session.Item("IdEvaluacion")
        rec_ID_PERIODO.Value = Session.Item("idPeriodo")
        rec_RUT_DOCENTE.Value = Session.Item("RUT_DOCENTE")
        ' Cod_Nivel is set here, before Page_Load sets it again, because the field mapping below
        ' branches on its value.
        Cod_Nivel.Value = Session.Item("CodNivel")

        'Carga el registro de Proyecto asociado al Documento, si es que existe.
        myBoSet.SearchFilter = ""
        ' The row is looked up only by the evaluation id held in session, so each evaluation has
        ' at most the one T4 row this page loads.
        myBoSet.SearchFilter = "ID_EVALUACION = " & Session.Item("IdEvaluacion")

        myBoSet.FillBoset()

        ' When no row exists yet, a new one is built with the evaluation id, the teacher flag,
        ' creation and update dates from the database clock, and the current user. It is then
        ' saved immediately so the page always works in update mode.
        If myBoSet.RowCount = 0 Then
            Dim newrow As System.Data.DataRow = myBoSet.NewRow()
            myBoSet.SetNewRow(newrow, "ID_EVALUACION", Session.Item("IdEvaluacion"))
            myBoSet.SetNewRow(newrow, "ES_DOCENTE", Session.Item("es_docente"))
            myBoSet.SetNewRow(newrow, "FECHA_CREACION", myBoSet.GetDBDate())
            myBoSet.SetNewRow(newrow, "FECHA_ACTUALIZACION", myBoSet.GetDBDate())
            myBoSet.SetNewRow(newrow, "ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID)
            If myBoSet.AddRowToDataset(newrow) Then
                If myBoSet.Save Then
                    'inserta estado avance para el id de Evaluacion actual
                    Dim params(0) As BoParameter
                    params(0) = New BoParameter("@ID_EVALUACION", BoType.Number, 32, Session.Item("IdEvaluacion"))
                    ' After the first save, the two stored procedures run with the same single
                    ' evaluation-id parameter array: first to insert the progress record, then to
                    ' recalculate it for T4.
                    myBoSet.ExecuteSp("PD_INS_ESTADO_AVANCE", params)
                    '----------------------------------------------------------------
                    'Porcentaje de Avance Viernes 18 Enero 2013 Herencia para Reporte
                    myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_T4", params)
                    '----------------------------------------------------------------
                Else
                    ' If the save fails, the pending row is discarded so it does not stay in the
                    ' session BOSET. Nothing is inserted into the progress procedures in that
                    ' case.
                    myBoSet.RejectChanges()
                End If
            End If
        End If

        ' EMTP rows are shown in the rec_T4_TP_* controls and other levels in the rec_T4_*
        ' controls. Both read the same database columns, so only the controls differ.
        If myBoSet.RowCount > 0 Then
            If Cod_Nivel.Value = "EMTP" Then
                rec_T4_TP_CURSO.Value = myBoSet.GetString("T4_CURSO")
                rec_T4_TP_CANTIDAD.Value = myBoSet.GetString("T4_CANTIDAD")
                rec_T4_TP_MODULO.Value = myBoSet.GetString("T4_MODULO")
                rec_T4_TP_OB_CURRICULAR.Value = myBoSet.GetString("T4_OB_CURRICULAR")
                rec_T4_TP_APREN_ESP_TXT.Value = myBoSet.GetString("T4_APREN_ESP_TXT")
                rec_T4_TP_CRITE_CLASE.Value = myBoSet.GetString("T4_CRITE_CLASE")
                rec_T4_TP_OB_CLASE.Value = myBoSet.GetString("T4_OB_CLASE")
                rec_T4_TP_CONTEX_CLASE.Value = myBoSet.GetString("T4_CONTEX_CLASE")
                rec_T4_TP_SITUACION.Value = myBoSet.GetString("T4_SITUACION")
            Else
                rec_T4_CURSO.Value = myBoSet.GetString("T4_CURSO")
                rec_T4_CANTIDAD.Value = myBoSet.GetString("T4_CANTIDAD")
                rec_T4_OB_CURRICULAR.Value = myBoSet.GetString("T4_OB_CURRICULAR")
                rec_T4_OB_CLASE.Value = myBoSet.GetString("T4_OB_CLASE")
                rec_T4_SITUACION.Value = myBoSet.GetString("T4_SITUACION")
                rec_T4_ASIGNATURA_EAEMCN.SelectedValue = myBoSet.GetString("T4_ASIGNATURA_EAEMCN")
            End If
            ' ID_T4 and the rowstamp are kept in hidden fields. SaveData compares the posted
            ' MyRowstamp with the BOSET's current rowstamp before writing.
            rec_ID_TABLA.Value = myBoSet.GetInteger("ID_T4")
            MyRowstamp.Value = Solex.Base.Comun.Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))
            Return True
        End If
        Return False
    End Function

    <WebMethod()> _
    Public Shared Function SaveData(ByVal [mode] As String, ByVal formVars As NameValue()) As String
        Const Aplicacion_Id = 294
        Const TablaMaestra As String = "PD_T4"
        Dim jsonBody As String = String.Empty
        Dim rowstamp As String = String.Empty
        Dim strError = String.Empty
        Dim CodNivel As String = ""
        Dim CodSubsector As String = ""
        Dim myBoSet As BOSET
        Dim ut As New Utilities
        Try
            'Lee las variables de sesion
            CodNivel = HttpContext.Current.Session.Item("CodNivel")
            CodSubsector = HttpContext.Current.Session.Item("CodSubsector")
            ' If Page_Load never ran in this session, the lookup yields Nothing and the request
            ' falls into the session-expired branch below.
            myBoSet = CType(HttpContext.Current.Session(Aplicacion_Id & "_Boset"), BOSET)
            Select Case [mode]
                Case "update"
                    If Not myBoSet Is Nothing Then
                        myBoSet.CurrentTable = TablaMaestra
                        ' Optimistic concurrency check: the save goes ahead only if the posted
                        ' rowstamp exactly equals the one currently on the row. A mismatch means
                        ' the row changed since this page loaded it, for example after a save from
                        ' another tab of the same session.
                        If String.Compare(Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP")), formVars.Form("MyRowstamp")) = 0 Then
                            myBoSet.SetInteger("ID_EVALUACION", HttpContext.Current.Session.Item("IdEvaluacion"))
                            myBoSet.SetBoolean("ES_DOCENTE", HttpContext.Current.Session.Item("es_docente"))
                            ' For EMTP, the TP form fields fill the shared columns and
                            ' T4_ASIGNATURA_EAEMCN is cleared. For other levels, the regular
                            ' fields are used and the TP-only columns still take whatever the TP
                            ' fields posted.
                            If CodNivel = "EMTP" Then
                                myBoSet.SetString("T4_CURSO", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_CURSO")))
                                ' The quantity fields are stored as posted, without the
                                ' special-character replacement applied to the free-text fields.
                                myBoSet.SetString("T4_CANTIDAD", formVars.Form("rec_T4_TP_CANTIDAD"))
                                myBoSet.SetString("T4_MODULO", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_MODULO")))
                                myBoSet.SetString("T4_OB_CURRICULAR", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_OB_CURRICULAR")))
                                myBoSet.SetString("T4_APREN_ESP_TXT", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_APREN_ESP_TXT")))
                                myBoSet.SetString("T4_CRITE_CLASE", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_CRITE_CLASE")))
                                myBoSet.SetString("T4_OB_CLASE", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_OB_CLASE")))
                                myBoSet.SetString("T4_CONTEX_CLASE", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_CONTEX_CLASE")))
                                myBoSet.SetString("T4_SITUACION", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_SITUACION")))
                                myBoSet.SetString("T4_ASIGNATURA_EAEMCN", String.Empty)
                            Else
                                myBoSet.SetString("T4_CURSO", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_CURSO")))
                                myBoSet.SetString("T4_CANTIDAD", formVars.Form("rec_T4_CANTIDAD"))
                                myBoSet.SetString("T4_OB_CURRICULAR", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_OB_CURRICULAR")))
                                myBoSet.SetString("T4_OB_CLASE", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_OB_CLASE")))
                                myBoSet.SetString("T4_SITUACION", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_SITUACION")))
                                'Guarda campo temporal para lo tp
                                myBoSet.SetString("T4_MODULO", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_MODULO")))
                                myBoSet.SetString("T4_APREN_ESP_TXT", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_APREN_ESP_TXT")))
                                myBoSet.SetString("T4_CRITE_CLASE", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_CRITE_CLASE")))
                                myBoSet.SetString("T4_CONTEX_CLASE", ut.ReplaceCharEspeciales(formVars.Form("rec_T4_TP_CONTEX_CLASE")))

                                ' The subject column is kept only for subsector EAEMCN. The
                                ' placeholder option "Seleccione" counts as no selection and is
                                ' stored as an empty string, as are all other subsectors.
                                If CodSubsector = "EAEMCN" Then
                                    If formVars.Form("rec_T4_ASIGNATURA_EAEMCN") = "Seleccione" Then
                                        myBoSet.SetString("T4_ASIGNATURA_EAEMCN", String.Empty)
                                    Else
                                        myBoSet.SetString("T4_ASIGNATURA_EAEMCN", formVars.Form("rec_T4_ASIGNATURA_EAEMCN"))
                                    End If
                                Else
                                    myBoSet.SetString("T4_ASIGNATURA_EAEMCN", String.Empty)
                                End If
                            End If
                            ' Update date and user are refreshed on every save, using the database
                            ' clock rather than the web server's.
                            myBoSet.SetDateTime("FECHA_ACTUALIZACION", myBoSet.GetDBDate())
                            myBoSet.SetString("ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID)
                            If myBoSet.Save() Then
                                'Actualizacion del Estado de Avance Viernes 18 Enero 2013 Para Reporte
                                Dim params(0) As BoParameter
                                params(0) = New BoParameter("@ID_EVALUACION", BoType.Number, 32, HttpContext.Current.Session.Item("IdEvaluacion"))
                                ' The T4 progress procedure is re-run after each successful save,
                                ' so progress reflects the saved content.
                                myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_T4", params)
                                ' Example success body:
                                ' {"d":{"__error":"","__rowindex":"0","__ID_T4":"5","ROWSTAMP":"..."}}.
                                ' The client should keep the returned ROWSTAMP, because the next
                                ' save is compared against it.
                                jsonBody = "{""d"":{""__error"":"""","
                                jsonBody &= """__rowindex"":""" & myBoSet.CurrRow & ""","
                                jsonBody &= """__ID_T4"":""" & myBoSet.GetInteger("ID_T4") & ""","
                                rowstamp = Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))
                                jsonBody &= """ROWSTAMP"":""" & rowstamp & """}}"
                            Else
                                strError = myBoSet.ErrorMessage
                                cLog.WriteMessage("Save T4-" & myBoSet.GetString("ID_EVALUACION") & "-" & strError)
                                ' A save error whose text contains "interbloqueo" is shown as a
                                ' generic retry message; any other database message is returned to
                                ' the user as-is, HTML-escaped.
                                If strError.IndexOf("interbloqueo") > 0 Then
                                    jsonBody = "{""d"":{""__error"":" & Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz", StringEscapeHandling.EscapeHtml) & "}}"
                                Else
                                    jsonBody = "{""d"":{""__error"":" & Utilities.Serialize(strError, StringEscapeHandling.EscapeHtml) & "}}"
                                End If
                            End If
                        Else
                            ' The evaluation id in this log line is read from the row, not from
                            ' session.
                            cLog.WriteMessage("Save T4-" & myBoSet.GetString("ID_EVALUACION") & "- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                            jsonBody = "{""d"":{""__error"":" & Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.", StringEscapeHandling.EscapeHtml) & "}}"
                        End If
                    Else
                        cLog.WriteMessage("Save T4- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                        jsonBody = "{""d"":{""__error"":" & Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.", StringEscapeHandling.EscapeHtml) & "}}"
                    End If
                Case Else
                    ' Any mode other than "update", including "new", is rejected with an interface
                    ' error and nothing is written.
                    jsonBody = "{""d"":{""__error"":" & Utilities.Serialize("Error de interfaz. Modo de registro no válido.", StringEscapeHandling.EscapeHtml) & "}}"
            End Select
        Catch ex As Exception
            cLog.WriteMessage("Save T4-" & HttpContext.Current.Session.Item("IdEvaluacion") & "-" & ex.Message)
            ' Exceptions get the same treatment as failed saves: logged with the session's
            ' evaluation id, with the "interbloqueo" case replaced by a generic retry message.
            If ex.Message.IndexOf("interbloqueo") > 0 Then
                jsonBody = "{""d"":{""__error"":" & Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz", StringEscapeHandling.EscapeHtml) & "}}"
            Else
                jsonBody = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
            End If
        Finally
            ut = Nothing
        End Try
        Return jsonBody
    End Function

    <WebMethod()> _
    Public Shared Function cargarTabla(ByVal nombreTabla As String, ByVal idTabla As Integer, ByVal tipoMaterial As String) As String

        Const Aplicacion_Id_Documento As Integer = 296

        Dim jsonBody As String = String.Empty
        Dim htmlTabla As String = String.Empty
        Dim acceso As System.Collections.Hashtable = New Hashtable
        Dim param As String = String.Empty
        Dim CodNivel As String = ""
        Dim tablaDocumento As BOSET
        Try
            CodNivel = System.Web.HttpContext.Current.Session.Item("CodNivel")
            tablaDocumento = CType(System.Web.HttpContext.Current.Session(Aplicacion_Id_Documento & "_Boset"), BOSET)

            ' The two string arguments are cleaned before being quoted into SearchFilter text;
            ' idTabla is an Integer and is concatenated directly.
            nombreTabla = tablaDocumento.CleanSqlInyection(nombreTabla)
            tipoMaterial = tablaDocumento.CleanSqlInyection(tipoMaterial)
            tablaDocumento.SearchFilter = ""
            tablaDocumento.SearchFilter = "ID_TABLA =" & idTabla
            tablaDocumento.SearchFilter = "NOMBRE_TABLA ='" & nombreTabla & "'"
            tablaDocumento.SearchFilter = "TIPO_MATERIAL='" & tipoMaterial & "'"
            tablaDocumento.FillBoset()

            ' With no matching documents, htmlTabla stays empty, and the response still carries an
            ' empty "__error" and an empty "__body".
            If tablaDocumento.RowCount > 0 Then

                htmlTabla = String.Empty

                htmlTabla &= "<table class='ui-widget ResultadosTabla'>"
                htmlTabla &= "<tr>"
                htmlTabla &= "<td class='ResultadoEncabezado' style='width: 300px;'>Mis recursos de aprendizaje subidos</td>"
                htmlTabla &= "<td class='ResultadoEncabezado' colspan='3'></td>"
                htmlTabla &= "</tr>"

                If CodNivel = "EMTP" Then
                    ' param becomes the argument list that the replace and delete callbacks pass
                    ' to cargar_tabla to redraw this table. Example: tipoMaterial X at level EMTP
                    ' gives "X","TablaRecursosTP"; any other level gives "X","TablaRecursos".
                    param = """" & tipoMaterial & """,""TablaRecursosTP"""
                Else
                    param = """" & tipoMaterial & """,""TablaRecursos"""
                End If

                ' One table row is emitted per record, with NextRow advancing the BOSET each pass.
                ' The index i makes each button id unique within the table.
                For i As Integer = 0 To tablaDocumento.RowCount - 1
                    htmlTabla &= "<tr class='ResultadoFilaNormal'>"
                    ' The displayed document name is HTML-encoded because it is stored data placed
                    ' straight into markup.
                    htmlTabla &= "<td class='ResultadoDetalle'>" & HttpUtility.HtmlEncode(tablaDocumento.GetString("NOMBRE_DOCUMENTO_REAL_FORMATEADO")) & "</td>"
                    htmlTabla &= "<td class='ResultadoDetalle' align='center' style='width: 100px;'>"
                    htmlTabla &= "<img alt='Ver' title='Ver' class='adjunto' id='imgBtn_View_" & i & "' src='../../Imagenes/Lookup.png' style='cursor:hand' onclick='javascript:descargar_documento(" & tablaDocumento.GetString("ID_DOCUMENTO") & ")' />"
                    ' Replace and delete buttons appear only when the session access type for
                    ' nombreTabla is "E"; otherwise only the view button is rendered.
                    If CType(System.Web.HttpContext.Current.Session.Item("TipoAcceso"), System.Collections.Hashtable)(nombreTabla) = "E" Then
                        htmlTabla &= "&nbsp;&nbsp;&nbsp;<img alt='Reemplazar' title='Reemplazar' class='adjunto' id='imgBtn_Update_" & i & "' src='../../Imagenes/Edit.png' style='cursor:hand' onclick='javascript:cargar_documento(" & tablaDocumento.GetString("ID_DOCUMENTO") & ",""" & tipoMaterial & """, function () {cargar_tabla(" & param & ");})' />"
                        ' The delete call passes "T4" and the same application id as
                        ' Aplicacion_Id, together with the document and table ids, then reloads
                        ' the table through the callback.
                        htmlTabla &= "&nbsp;&nbsp;&nbsp;<img alt='Eliminar' title='Eliminar' class='adjunto' id='imgBtn_Delete_" & i & "' src='../../Imagenes/Delete.png' style='cursor:hand' onclick='javascript:eliminar_documento(" & tablaDocumento.GetString("ID_DOCUMENTO") & "," & tablaDocumento.GetString("ID_TABLA") & ",""T4"",294,""" & tipoMaterial & """, function () {cargar_tabla(" & param & ");})' />"
                    End If
                    htmlTabla &= "</td>"
                    htmlTabla &= "</tr>"
                    tablaDocumento.NextRow()
                Next

                htmlTabla &= "</table>"
            End If

            ' The HTML is serialized with HTML escaping so it can be embedded as a JSON string
            ' value.
            jsonBody = "{""d"":{""__error"":" & Utilities.Serialize("", StringEscapeHandling.EscapeHtml) & ","
            jsonBody &= """__body"":" & Utilities.Serialize(htmlTabla, StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            ' Errors return only the exception text, so the client gets no "__body" in that case.
            jsonBody = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return jsonBody

    End Function

End Class
