' Loads and saves one record of table "PD_T1" for the evaluation id held in the session. On the
' first request, Page_Load gets or creates a BOSET cached in Session under "291_Boset", disables
' both save buttons before a configured opening date, and fills hidden fields from the record
' through CargarRegistro, which first inserts an empty row if none exists. The shared web method
' SaveData has no page instance, so it reads that same session BOSET, checks the posted rowstamp
' against the cached row, writes the form values and returns a hand-built JSON string. The page
' must therefore have loaded in the same session before any save can succeed.
Imports System.Web.Services
Imports System.Web
Imports System
Imports Solex.Base.DataAccess
Imports Solex.Base.Comun
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports System.Web.UI


Partial Class Tarea1
    Inherits System.Web.UI.Page

    Private myBoSession As BOSession
    Private myBoSet As BOSET
    Private myBoSetDocumento As BOSET
    ''' <summary>
    ''' Application id used both to build the session key of the cached BOSET and to fetch it;
    ''' SaveData repeats 291 as a literal, so the two values must change together.
    ''' </summary>
    Private Aplicacion_Id As Integer = 291
    ''' <summary>
    ''' Master table name; SaveData repeats "PD_T1" in its own variable, so both must stay in step.
    ''' </summary>
    Private TablaMaestra As String = "PD_T1"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim SQL As String = ""

        Dim FechaHoy As Date
        Dim FechaApertura As Date
        Dim Nota As String = ""

        Try

            FechaHoy = Date.Now.ToString("yyyy/MM/dd")
            ' Loading runs only on the first request; saves go through the SaveData web method, so
            ' a postback does not refill the fields.
            If Not Page.IsPostBack Then

                myBoSession = CType(Session("MySession"), BOSession)
                ' The set is created only when the session has none for this application id, so a
                ' reload reuses the same set and its current row, which SaveData later updates.
                If CType(Session(Aplicacion_Id & "_Boset"), BOSET) Is Nothing Then
                    Session(Aplicacion_Id & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Aplicacion_Id, True)
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyFilter = False
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyTop = False
                End If

                myBoSet = CType(HttpContext.Current.Session(Aplicacion_Id & "_Boset"), BOSET)
                myBoSet.CurrentTable = TablaMaestra

                ' The opening date is stored as text in bo_parameters and converted with SQL
                ' Server style 103, which reads it as day/month/year.
                FechaApertura = myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro = 'APERTURA_ELABORACION_PF'")
                FechaHoy = Date.Now.ToString("yyyy/MM/dd")
                ' FechaHoy holds today at midnight because it is rebuilt from a date-only string,
                ' so on the opening day itself (when the parameter has no time part) the dates are
                ' equal and the buttons stay enabled.
                If FechaHoy < FechaApertura Then
                    guardar1.Disabled = True
                    guardar2.Disabled = True
                End If

                ' Cod_Nivel must be set before CargarRegistro, which reads it to pick the EMTP or
                ' the general field layout.
                Cod_Subsector.Value = Session("CodSubsector")
                Cod_Nivel.Value = Session("CodNivel")

                ' The access type comes from a Hashtable in the session keyed by the value of
                ' rec_NOMBRE_TABLA; if that Hashtable is missing, the lookup throws and the catch
                ' below reports the error.
                acceso.Value = (DirectCast(HttpContext.Current.Session("TipoAcceso"), Hashtable))(rec_NOMBRE_TABLA.Value)

                ' The mode is "update" whenever a row was found or created; it is "new" only when
                ' CargarRegistro still finds no row after trying to insert one.
                If CargarRegistro() Then
                    boRegistryMode.Value = "update"
                Else
                    boRegistryMode.Value = "new"
                End If

                MostrarDesempenoEsperado()
                ComboNivel()

            End If
        Catch ex As Exception
            ' Any failure during loading is logged with the evaluation id, and the browser only
            ' sees a generic connection message in the ErrorMessage field.
            Solex.Base.Comun.cLog.WriteMessage("Load T1-" & Session("IdEvaluacion") & "-" & ex.Message)
            ErrorMessage.Value = "Error de conexión a Internet."
        End Try
    End Sub
    Sub ComboNivel()
        Dim rowCS As HashTable = New HashTable()
        Dim strSubsector As String = ""

        strSubsector = Session("CodSubSector")
    End Sub
    Public Sub MostrarDesempenoEsperado()
        Dim rowCS As HashTable = New HashTable()
        Dim strSubsector As String = ""

        ' The file name joins the table value and level with no separator between them; for table
        ' value T and level L it is QME_TL_<year>.png, against QME_T_<year>.png for the general
        ' image.
        Dim rutaNivel As String = "../../Archivos/QME_" & rec_NOMBRE_TABLA.Value & Session("CodNivel") & "_" & Session("AnoPeriodo") & ".png"
        Dim rutaGeneral As String = "../../Archivos/QME_" & rec_NOMBRE_TABLA.Value & "_" & Session("AnoPeriodo") & ".png"

        ' Server.MapPath turns the relative URL into a disk path so its existence can be checked;
        ' the level-specific image wins over the general one.
        If IO.File.Exists(Server.MapPath(rutaNivel)) Then
            DesEsp.Value = rutaNivel
        ElseIf IO.File.Exists(Server.MapPath(rutaGeneral)) Then
            DesEsp.Value = rutaGeneral
        Else
            ' An empty value tells the client there is no image for this table, level and year.
            DesEsp.Value = String.Empty
        End If

    End Sub

    ' ============================================================================ '
    Public Function CargarRegistro() As Boolean
        ' Fills the hidden fields from the record of the session's evaluation id, inserting and
        ' saving a new row first when none exists; it returns True when a row is present
        ' afterwards. It relies on myBoSet and Cod_Nivel already being set by Page_Load.
        Dim strCurso As String = String.Empty
        Dim strAsignatura As String = String.Empty
        Dim cmd As String = String.Empty

        'Traemos toda la Información del Rut
        rec_ID_EVALUACION.Value = Session("IdEvaluacion")
        ' These ids are copied from the session into hidden fields before the query, so they are
        ' set even when no row is found.
        rec_ID_PERIODO.Value = Session("idPeriodo")
        rec_RUT_DOCENTE.Value = Session("RUT_DOCENTE")

        ' Organizar la consulta (whhere)
        myBoSet.SearchFilter = ""
        ' The filter is cleared and rebuilt so only the rows of this evaluation are loaded into
        ' the cached set.
        myBoSet.SearchFilter = "ID_EVALUACION = " & Session("IdEvaluacion")
        myBoSet.FillBoset(4)

        ' When no record exists, a row is created with the evaluation id, the es_docente flag, the
        ' database time as both creation and update date, and the current user id.
        If myBoSet.RowCount = 0 Then
            Dim objNewRow As DataRow = myBoSet.NewRow
            myBoSet.SetNewRow(objNewRow, "ID_EVALUACION", Session("IdEvaluacion"))
            myBoSet.SetNewRow(objNewRow, "ES_DOCENTE", Session("es_docente"))
            myBoSet.SetNewRow(objNewRow, "FECHA_CREACION", myBoSet.GetDBDate)
            myBoSet.SetNewRow(objNewRow, "FECHA_ACTUALIZACION", myBoSet.GetDBDate)
            myBoSet.SetNewRow(objNewRow, "ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID)
            If myBoSet.AddRowToDataset(objNewRow, Solex.Base.DataAccess.ARTD.Ninguna, Nothing) Then
                ' The new row is saved at once so the record exists before the user edits it; only
                ' after a successful save are the two stored procedures run, each with the same
                ' one-element parameter array that carries the evaluation id.
                If myBoSet.Save(1, True, Nothing) Then
                    Dim params(0) As BoParameter
                    params(0) = New BoParameter("@ID_EVALUACION", BoType.Numeric, Size:=32, Value:=Session("IdEvaluacion"))
                    myBoSet.ExecuteSp("PD_INS_ESTADO_AVANCE", params)

                    myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_T1", params)
                Else
                    ' A failed save discards the pending row, so the set does not keep an unsaved
                    ' insert; the row count check below then decides the result.
                    myBoSet.RejectChanges()
                End If
            End If
        End If

        'Cargar información del formulario
        If myBoSet.RowCount > 0 Then
            ' EMTP records are shown in the rec_T1_TP_* controls and all others in rec_T1_*, but
            ' both layouts read the same columns; T1_OBJ_CURR_TXT feeds rec_T1_TP_OBJ_APRE_TXT and
            ' T1_APREN_ESP_TXT feeds rec_T1_TP_APRE_ESP_TXT, and SaveData must mirror this
            ' mapping.
            If Cod_Nivel.Value = "EMTP" Then

                rec_T1_TP_CURSO.Value = myBoSet.GetString("T1_CURSO").ToString
                rec_T1_TP_MODULO.Value = myBoSet.GetString("T1_MODULO").ToString
                rec_T1_TP_OBJ_APRE_TXT.Value = myBoSet.GetString("T1_OBJ_CURR_TXT").ToString
                rec_T1_TP_CRITE_ACTIV_TXT.Value = myBoSet.GetString("T1_CRITE_ACTIV_TXT").ToString
                rec_T1_TP_APRE_ESP_TXT.Value = myBoSet.GetString("T1_APREN_ESP_TXT").ToString
                '
                rec_ID_TABLA.Value = myBoSet.GetInteger("ID_T1")
                rec_T1_TP_1_FECHA.Value = myBoSet.GetString("T1_1_FECHA")
                rec_T1_TP_1_DURACION.Value = myBoSet.GetString("T1_1_DURACION")
                rec_T1_TP_1_OBJETIVOS.Value = myBoSet.GetString("T1_1_OBJETIVOS")
                rec_T1_TP_1_DESCRIPCION.Value = myBoSet.GetString("T1_1_DESCRIPCION")
                '
                rec_T1_TP_2_FECHA.Value = myBoSet.GetString("T1_2_FECHA")
                rec_T1_TP_2_DURACION.Value = myBoSet.GetString("T1_2_DURACION")
                rec_T1_TP_2_OBJETIVOS.Value = myBoSet.GetString("T1_2_OBJETIVOS")
                rec_T1_TP_2_DESCRIPCION.Value = myBoSet.GetString("T1_2_DESCRIPCION")
                '
                rec_T1_TP_3_FECHA.Value = myBoSet.GetString("T1_3_FECHA")
                rec_T1_TP_3_DURACION.Value = myBoSet.GetString("T1_3_DURACION")
                rec_T1_TP_3_OBJETIVOS.Value = myBoSet.GetString("T1_3_OBJETIVOS")
                rec_T1_TP_3_DESCRIPCION.Value = myBoSet.GetString("T1_3_DESCRIPCION")
                ' The rowstamp sent to the browser is what SaveData compares against the cached
                ' row to refuse a save based on stale data.
                MyRowstamp.Value = Solex.Base.Comun.Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))

            Else
                rec_T1_CURSO.Value = myBoSet.GetString("T1_CURSO").ToString
                ' This control is set through Text rather than Value, unlike the other fields.
                rec_T1_ASIGNATURA_EAEMCN.Text = myBoSet.GetString("T1_ASIGNATURA_EAEMCN")
                rec_T1_OBJ_CURR_TXT.Value = myBoSet.GetString("T1_OBJ_CURR_TXT")
                '
                rec_ID_TABLA.Value = myBoSet.GetInteger("ID_T1")
                rec_T1_1_FECHA.Value = myBoSet.GetString("T1_1_FECHA")
                rec_T1_1_DURACION.Value = myBoSet.GetString("T1_1_DURACION")
                rec_T1_1_OBJETIVOS.Value = myBoSet.GetString("T1_1_OBJETIVOS")
                rec_T1_1_DESCRIPCION.Value = myBoSet.GetString("T1_1_DESCRIPCION")
                '
                rec_T1_2_FECHA.Value = myBoSet.GetString("T1_2_FECHA")
                rec_T1_2_DURACION.Value = myBoSet.GetString("T1_2_DURACION")
                rec_T1_2_OBJETIVOS.Value = myBoSet.GetString("T1_2_OBJETIVOS")
                rec_T1_2_DESCRIPCION.Value = myBoSet.GetString("T1_2_DESCRIPCION")
                '
                rec_T1_3_FECHA.Value = myBoSet.GetString("T1_3_FECHA")
                rec_T1_3_DURACION.Value = myBoSet.GetString("T1_3_DURACION")
                rec_T1_3_OBJETIVOS.Value = myBoSet.GetString("T1_3_OBJETIVOS")
                rec_T1_3_DESCRIPCION.Value = myBoSet.GetString("T1_3_DESCRIPCION")
                MyRowstamp.Value = Solex.Base.Comun.Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))

            End If
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Método que guarda los datos en la Base de Datos.
    ''' </summary>
    <WebMethod()>
    Public Shared Function SaveData(ByVal mode As String, formVars As NameValue()) As String
        ' Runs as a shared web method, so all state comes from the HTTP session rather than the
        ' page; the result is always a JSON string wrapped in "d", with "__error" empty on success
        ' and holding a serialized message otherwise.
        Dim boTmpSet As BOSET
        Dim strCodNivel As String
        ' Must match Aplicacion_Id on the page, because it picks the same session entry Page_Load
        ' filled.
        Dim intAplicacionId As Integer = 291
        Dim objReturn As String               ' Response de la función.
        Dim strBoSet As String = "PD_T1"       ' Nombre de la tabla.
        Dim strRowstamp As String             ' Rowstamp para identificar al item.
        Dim strMessage As String              ' Mensaje del objeto BOSet.
        Dim stId As String                    ' Identificación de la fila.
        Dim intRow As Integer                 ' Indicador de fila.
        Dim strSubsector As String            ' Variable para crear la consulta.

        objReturn = String.Empty
        strRowstamp = String.Empty
        stId = String.Empty
        intRow = 0
        strMessage = ""
        strCodNivel = ""
        strSubsector = ""
        Dim objUtil As New Utilities               ' Clase para guardar información.
        ' The layout choice below follows the session's level, not anything posted by the browser.
        strCodNivel = HttpContext.Current.Session("CodNivel")
        strSubsector = HttpContext.Current.Session("CodSubsector")

        Try

            ' Nothing here means the page was not loaded in this session or the session expired,
            ' which is reported as an expired session.
            boTmpSet = HttpContext.Current.Session(intAplicacionId & "_Boset")

            ' Only "update" saves; "new" and any other mode fall to Case Else and return an
            ' interface error.
            Select Case mode                   ' Determinar que acción a ejecutar dentro del registro.

                Case "update"                  ' Actualizar el registro.

                    If boTmpSet IsNot Nothing Then

                        boTmpSet.CurrentTable = strBoSet ' Determinar la tabla que se va a actualizar.

                        ' Actualizar un registro existente.
                        If StrComp(Solex.Base.Comun.Utilities.RowstampToString(boTmpSet.GetObject("ROWSTAMP")), formVars.Form("MyRowstamp")) = 0 Then

                            ' Reached only when the rowstamp of the cached current row equals the
                            ' posted MyRowstamp; a mismatch, such as after another save of the
                            ' same row, is answered with the expired-session message.
                            boTmpSet.SetInteger("ID_EVALUACION", HttpContext.Current.Session("IdEvaluacion"))
                            boTmpSet.SetBoolean("ES_DOCENTE", HttpContext.Current.Session("es_docente"))
                            ' Each layout writes its own columns and blanks the columns of the
                            ' other one, so a record never keeps values left from the other
                            ' layout.
                            If strCodNivel = "EMTP" Then
                                ' The course value is stored as posted, while the free-text fields
                                ' below pass through ReplaceCharEspeciales first.
                                boTmpSet.SetString("T1_CURSO", formVars.Form("rec_T1_TP_CURSO"))
                                boTmpSet.SetString("T1_MODULO", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_MODULO")))
                                boTmpSet.SetString("T1_OBJ_CURR_TXT", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_OBJ_APRE_TXT")))
                                boTmpSet.SetString("T1_CRITE_ACTIV_TXT", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_CRITE_ACTIV_TXT")))
                                boTmpSet.SetString("T1_APREN_ESP_TXT", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_APRE_ESP_TXT")))
                                ''
                                boTmpSet.SetString("T1_1_FECHA", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_1_FECHA")))
                                boTmpSet.SetString("T1_1_DURACION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_1_DURACION")))
                                boTmpSet.SetString("T1_1_OBJETIVOS", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_1_OBJETIVOS")))
                                boTmpSet.SetString("T1_1_DESCRIPCION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_1_DESCRIPCION")))
                                ''
                                boTmpSet.SetString("T1_2_FECHA", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_2_FECHA")))
                                boTmpSet.SetString("T1_2_DURACION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_2_DURACION")))
                                boTmpSet.SetString("T1_2_OBJETIVOS", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_2_OBJETIVOS")))
                                boTmpSet.SetString("T1_2_DESCRIPCION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_2_DESCRIPCION")))
                                ''
                                boTmpSet.SetString("T1_3_FECHA", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_3_FECHA")))
                                boTmpSet.SetString("T1_3_DURACION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_3_DURACION")))
                                boTmpSet.SetString("T1_3_OBJETIVOS", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_3_OBJETIVOS")))
                                boTmpSet.SetString("T1_3_DESCRIPCION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_TP_3_DESCRIPCION")))

                                ' The subject column applies only outside EMTP, so it is cleared
                                ' here.
                                boTmpSet.SetString("T1_ASIGNATURA_EAEMCN", String.Empty)
                            Else
                                boTmpSet.SetString("T1_CURSO", formVars.Form("rec_T1_CURSO"))
                                ' The subject is stored only for subsector EAEMCN, and the
                                ' placeholder "Seleccione" is stored as an empty string.
                                If strSubsector = "EAEMCN" Then
                                    If formVars.Form("rec_T1_ASIGNATURA_EAEMCN") = "Seleccione" Then
                                        boTmpSet.SetString("T1_ASIGNATURA_EAEMCN", String.Empty)
                                    Else
                                        boTmpSet.SetString("T1_ASIGNATURA_EAEMCN", formVars.Form("rec_T1_ASIGNATURA_EAEMCN"))
                                    End If
                                Else
                                    boTmpSet.SetString("T1_ASIGNATURA_EAEMCN", String.Empty)
                                End If


                                boTmpSet.SetString("T1_OBJ_CURR_TXT", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_OBJ_CURR_TXT")))
                                ''
                                boTmpSet.SetString("T1_1_FECHA", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_1_FECHA")))
                                boTmpSet.SetString("T1_1_DURACION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_1_DURACION")))
                                boTmpSet.SetString("T1_1_OBJETIVOS", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_1_OBJETIVOS")))
                                boTmpSet.SetString("T1_1_DESCRIPCION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_1_DESCRIPCION")))
                                ''
                                boTmpSet.SetString("T1_2_FECHA", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_2_FECHA")))
                                boTmpSet.SetString("T1_2_DURACION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_2_DURACION")))
                                boTmpSet.SetString("T1_2_OBJETIVOS", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_2_OBJETIVOS")))
                                boTmpSet.SetString("T1_2_DESCRIPCION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_2_DESCRIPCION")))
                                ''
                                boTmpSet.SetString("T1_3_FECHA", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_3_FECHA")))
                                boTmpSet.SetString("T1_3_DURACION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_3_DURACION")))
                                boTmpSet.SetString("T1_3_OBJETIVOS", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_3_OBJETIVOS")))
                                boTmpSet.SetString("T1_3_DESCRIPCION", objUtil.ReplaceCharEspeciales(formVars.Form("rec_T1_3_DESCRIPCION")))

                                ' These three columns are used only by the EMTP layout, so they
                                ' are blanked here.
                                boTmpSet.SetString("T1_MODULO", String.Empty)
                                boTmpSet.SetString("T1_CRITE_ACTIV_TXT", String.Empty)
                                boTmpSet.SetString("T1_APREN_ESP_TXT", String.Empty)
                            End If
                            ' The update stamp uses the database time and the session user, as row
                            ' creation does in CargarRegistro.
                            boTmpSet.SetDateTime("FECHA_ACTUALIZACION", boTmpSet.GetDBDate)
                            boTmpSet.SetString("ID_USR_ACTUALIZACION", boTmpSet.BOSession.UserID)

                            If boTmpSet.Save(ARTD:=Solex.Base.DataAccess.ARTD.Basicas) Then

                                Dim params(0) As BoParameter
                                params(0) = New BoParameter("@ID_EVALUACION", BoType.Numeric, Size:=32, Value:=HttpContext.Current.Session("IdEvaluacion"))
                                ' The procedure runs only after a successful save, with the
                                ' evaluation id as its single parameter.
                                boTmpSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_T1", params)

                                ' The success reply is built by concatenation, for example
                                ' {"d":{"__error":"","__rowindex":"0","__ID_T1":"57","ROWSTAMP":"..."}};
                                ' the new rowstamp lets the browser replace MyRowstamp so its next
                                ' save passes the check.
                                objReturn = "{""d"":{""__error"":"""","   ' Retornar al browser que todo está bien.

                                ' Row Index del registro.
                                objReturn = objReturn & """__rowindex"":""" & boTmpSet.CurrRow & ""","


                                objReturn = objReturn & """__ID_T1"":""" & boTmpSet.GetInteger("ID_T1") & ""","


                                strRowstamp = Solex.Base.Comun.Utilities.RowstampToString(boTmpSet.GetObject("ROWSTAMP"))
                                objReturn = objReturn & """ROWSTAMP"":""" & strRowstamp & """" & _
                                            "}}"

                            Else

                                ' The BOSET error text is logged with the evaluation id before
                                ' being turned into a reply.
                                strMessage = boTmpSet.ErrorMessage

                                Solex.Base.Comun.cLog.WriteMessage("Save T1-" & boTmpSet.GetString("ID_EVALUACION") & "-" & strMessage)

                                ' Error text matching "interbloqueo" is replaced by a generic
                                ' retry message; any other text is serialized and returned as is.
                                If strMessage.IndexOf("interbloqueo") > 0 Then
                                    objReturn = "{""d"":{""__error"":" & Solex.Base.Comun.Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz") & "}}"

                                Else
                                    objReturn = "{""d"":{""__error"":" & Solex.Base.Comun.Utilities.Serialize(strMessage) & "}}"

                                End If
                            End If

                        Else
                            ' Rowstamp mismatch: the cached set still exists, so its evaluation id
                            ' can be logged.
                            Solex.Base.Comun.cLog.WriteMessage("Save T1-" & boTmpSet.GetString("ID_EVALUACION") & "- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                            objReturn = "{""d"":{""__error"":" & Solex.Base.Comun.Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.") & "}}"
                        End If
                    Else
                        ' No cached set in the session, so the log line has no evaluation id.
                        Solex.Base.Comun.cLog.WriteMessage("Save T1- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                        objReturn = "{""d"":{""__error"":" & Solex.Base.Comun.Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.") & "}}"

                    End If

                    Exit Select

                Case Else

                    ' Any mode other than "update" is logged as an interface error and nothing is
                    ' written.
                    Solex.Base.Comun.cLog.WriteMessage("Save T1-" & HttpContext.Current.Session("IdEvaluacion") & "- Error de interfaz. Modo de registro no válido.")
                    objReturn = "{""d"":{""__error"":" & Solex.Base.Comun.Utilities.Serialize("Error de interfaz. Modo de registro no válido.") & "}}"
                    Exit Select

            End Select

        Catch ex As Exception

            ' Exceptions get the same treatment as save failures: they are logged with the
            ' evaluation id, and "interbloqueo" errors are hidden behind the retry message.
            Solex.Base.Comun.cLog.WriteMessage("Save T1-" & HttpContext.Current.Session("IdEvaluacion") & "-" & ex.Message)

            If ex.Message.IndexOf("interbloqueo") > 0 Then
                objReturn = "{""d"":{""__error"":" & Solex.Base.Comun.Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz") & "}}"

            Else
                objReturn = "{""d"":{""__error"":" & Solex.Base.Comun.Utilities.Serialize(ex.Message) & "}}"

            End If

        Finally
            ' The helper object is released whichever path the method took; the reply built above
            ' is still returned.
            objUtil = Nothing
        End Try

        ' Retornar de la función el Response
        Return objReturn

    End Function

End Class
