Imports System.Web
Imports System.Web.HttpContext
Imports System.Web.Services
Imports Solex.Base.DataAccess
Imports Solex.Base.Comun

Public Class Tarea5
    Inherits System.Web.UI.Page

    Private myBoSession As BOSession
    ''' <summary>
    ''' Holds the session-cached BOSET for application 295, positioned on the PD_T5 table by
    ''' Page_Load; CargarRegistro reads and writes through it, so Page_Load must set it first.
    ''' </summary>
    Private myBoSet As BOSET
    Private myBoSetDocumento As BOSET
    ''' <summary>
    ''' Used as the prefix of the session key "295_Boset"; SaveData hard-codes the same 295, so both
    ''' values must be changed together.
    ''' </summary>
    Private Aplicacion_Id As Integer = 295
    ''' <summary>
    ''' Prefix of the session key "296_Boset" that cargarTabla reads back, so it must match that
    ''' method's hard-coded 296.
    ''' </summary>
    Private Aplicacion_Id_Documento As Integer = 296
    Private TablaMaestra As String = "PD_T5"
    Private tablaMaestraDocumento As String = "PD_DOCUMENTO"

    ''' <summary>
    ''' Runs its work only on the first GET: it caches both BOSETs in session, disables saving
    ''' before the opening date, loads or creates the record and picks the expected-performance
    ''' image. Any exception is logged and a generic message is placed in the hidden ErrorMessage
    ''' field for the client.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            Dim apertura As DateTime
            Dim actual As DateTime
            ' Round-tripping through a "yyyy/MM/dd" string drops the time of day, so later
            ' comparisons are made at midnight of the current date.
            actual = Date.Now.ToString("yyyy/MM/dd")
            If Not (Page.IsPostBack) Then

                ' Tabla Maestra
                myBoSession = CType(Session("MySession"), BOSession)
                ' The BOSET is created once per session and reused on every later load and by the
                ' shared web methods, which have no page instance and can only reach it through
                ' this session key.
                If CType(Session(Aplicacion_Id & "_Boset"), BOSET) Is Nothing Then
                    Session(Aplicacion_Id & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Aplicacion_Id, True)
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyFilter = False
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyTop = False
                End If
                myBoSet = CType(HttpContext.Current.Session(Aplicacion_Id & "_Boset"), BOSET)
                myBoSet.CurrentTable = TablaMaestra

                ' SQL Server style 103 reads the stored text as day/month/year; text that cannot
                ' be converted raises an error that ends in the Catch block.
                apertura = myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro = 'APERTURA_ELABORACION_PF'")
                actual = Date.Now.ToString("yyyy/MM/dd")

                ' Example: with an opening value of 15/03 and today 10/03, both save buttons are
                ' disabled; on 15/03 itself the dates are equal, not less, so saving stays
                ' enabled.
                If actual < apertura Then
                    guardar1.Disabled = True
                    guardar2.Disabled = True
                End If

                ' Tabla Documento
                If CType(Session(Aplicacion_Id_Documento & "_Boset"), BOSET) Is Nothing Then
                    Session(Aplicacion_Id_Documento & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Aplicacion_Id_Documento, True)
                    CType(Session(Aplicacion_Id_Documento & "_Boset"), BOSET).ApplyFilter = False
                    CType(Session(Aplicacion_Id_Documento & "_Boset"), BOSET).ApplyTop = False
                End If

                ' Stores a row count, not an identifier: 0 while no PD_T5 row exists for the
                ' evaluation, which is still the case here because CargarRegistro runs afterwards.
                ID_T5.Value = myBoSet.ExecuteScalar("SELECT count(ID_T5) FROM PD_T5 WHERE ID_EVALUACION = " & Session("IdEvaluacion"))
                ' The access code is looked up in the session hashtable using the table name from
                ' rec_NOMBRE_TABLA; cargarTabla reads the same hashtable and shows edit and delete
                ' icons only for "E".
                acceso.Value = CType(HttpContext.Current.Session("TipoAcceso"), System.Collections.Hashtable).Item(rec_NOMBRE_TABLA.Value)

                ' Se carga la información del registro, se obtiene el modo del form (update / insert)
                If CargarRegistro() Then
                    boRegistryMode.Value = "update"
                Else
                    boRegistryMode.Value = "new"
                End If

                ' Se carga el perfil de logro 4 esperado
                MostrarDesempenoEsperado()

            End If
        Catch ex As Exception
            cLog.WriteMessage("Load T5-" & Session("IdEvaluacion") & "-" & ex.Message)
            ErrorMessage.Value = "Error de conexión a Internet."
        End Try

    End Sub

    ''' <summary>
    ''' Prefers a level-specific image and falls back to the general one. Example: with table T5,
    ''' level N1 and year Y it checks QME_T5N1_Y.png, then QME_T5_Y.png, and sets an empty value if
    ''' neither exists.
    ''' </summary>
    Public Sub MostrarDesempenoEsperado()
        ' Construye el nombre del archivo de imagen de 4 considerando codnivel
        ' Luego verifica que el archivo exista; si existe construye la ruta s_img que devuelve en el campo oculto DesEsp

        Dim tabla As New Hashtable()

        Dim s_img_nivel As String = "../../Archivos/QME_" & rec_NOMBRE_TABLA.Value & Session("CodNivel") & "_" & Session("AnoPeriodo") & ".png"
        Dim s_img As String = "../../Archivos/QME_" & rec_NOMBRE_TABLA.Value & "_" & Session("AnoPeriodo") & ".png"

        ' Server.MapPath turns the relative URL into a physical path for the existence check,
        ' while the relative URL itself is what goes to the client.
        If System.IO.File.Exists(Server.MapPath(s_img_nivel)) Then
            DesEsp.Value = s_img_nivel
        ElseIf System.IO.File.Exists(Server.MapPath(s_img)) Then
            DesEsp.Value = s_img
        Else
            DesEsp.Value = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Needs myBoSet to be set by Page_Load. It copies the session keys into hidden fields, loads
    ''' the evaluation's row and creates it if it is missing, then fills the form controls from the
    ''' current row.
    ''' </summary>
    Public Function CargarRegistro() As Boolean
        Dim opcionm3 As String = String.Empty
        rec_ID_EVALUACION.Value = CType(Session("IdEvaluacion"), String)
        rec_ID_PERIODO.Value = CType(Session("idPeriodo"), String)
        rec_RUT_DOCENTE.Value = CType(Session("RUT_DOCENTE"), String)

        ' Se recupera el registro en el BoSet
        myBoSet.SearchFilter = ""
        myBoSet.SearchFilter = "ID_EVALUACION = " & Session("IdEvaluacion")
        myBoSet.FillBoset(4)

        ' Si no está el registro se crea y se graban los datos
        Dim row As DataRow
        ' On the first visit for an evaluation, a row is built with creation and update stamps
        ' taken from the database clock and the current user. It is saved immediately, so a
        ' ROWSTAMP exists for SaveData to compare against.
        If myBoSet.RowCount = 0 Then
            row = myBoSet.NewRow
            myBoSet.SetNewRow(row, "ID_EVALUACION", Session("IdEvaluacion"))
            myBoSet.SetNewRow(row, "ES_DOCENTE", Session("es_docente"))
            myBoSet.SetNewRow(row, "FECHA_CREACION", myBoSet.GetDBDate)
            myBoSet.SetNewRow(row, "FECHA_ACTUALIZACION", myBoSet.GetDBDate)
            myBoSet.SetNewRow(row, "ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID)
            If myBoSet.AddRowToDataset(row, ARTD.Ninguna, Nothing) Then
                ' After a successful save, the evaluation's progress record is inserted and then
                ' updated by the two stored procedures; if the save fails, RejectChanges undoes
                ' the pending changes instead.
                If myBoSet.Save(1, True, Nothing) Then
                    Dim myBOParams(0) As BoParameter
                    myBOParams(0) = New BoParameter("@ID_EVALUACION", BoType.Integer, 32, Session("IdEvaluacion"))
                    myBoSet.ExecuteSp("PD_INS_ESTADO_AVANCE", myBOParams)
                    'Actualizar estado de avance PF 6 - 11 - 2015
                    myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_T5", myBOParams)
                Else
                    myBoSet.RejectChanges()
                End If
            End If
        End If

        If myBoSet.RowCount > 0 Then

            rec_T5_TC_GENERAL.Value = myBoSet.GetString("T5_TC_GENERAL")
            rec_T5_TC_MOTIVACION.Value = myBoSet.GetString("T5_TC_MOTIVACION")
            rec_T5_TC_EXPERIENCIA.Value = myBoSet.GetString("T5_TC_EXPERIENCIA")
            rec_T5_TC_BALANCE.Value = myBoSet.GetString("T5_TC_BALANCE")
            rec_ID_TABLA.Value = myBoSet.GetInteger("ID_T5")

            ' Outside "Normal" mode the option is forced to "S" and its selector table is hidden;
            ' SaveData applies the same rule when it writes.
            If System.Configuration.ConfigurationManager.AppSettings("Modo") <> "Normal" Then
                opcionm3 = "S"
                T5_TABLA_OPCION.Visible = False
            Else
                opcionm3 = myBoSet.GetString("T5_OPCION_M3")
            End If

            ' Maps the stored option to the radio pair: "S" selects option 1, "N" selects option
            ' 2, and anything else, including an empty value on a new row, leaves both unchecked.
            If opcionm3 = "S" Then
                rec_T5_M3_OPCION1.Checked = True
                rec_T5_M3_OPCION2.Checked = False
            ElseIf opcionm3 = "N" Then
                rec_T5_M3_OPCION1.Checked = False
                rec_T5_M3_OPCION2.Checked = True
            Else
                rec_T5_M3_OPCION1.Checked = False
                rec_T5_M3_OPCION2.Checked = False
            End If
            ' The stamp is sent to the client so SaveData can compare it with the stamp held by
            ' the session BOSET before it writes.
            MyRowstamp.Value = Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A shared web method with no page instance: it works on the BOSET that Page_Load cached in
    ''' session. It returns hand-built JSON wrapped in a "d" object, with an "__error" member that
    ''' is empty on success.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function SaveData(ByVal mode As String, ByVal formVars() As NameValue) As String
        Dim myBoSet As BOSET
        Dim sResult As String = String.Empty
        Dim msg As String = ""
        Dim idAplicacion As Integer = 295
        Dim strRowStamp As String = String.Empty
        Dim tablamaestra As String = "PD_T5"

        Dim m_opcionm3 As String = String.Empty
        Dim codNivel As String = ""
        Dim codSubsector As String = ""
        Dim utils As New Utilities

        codNivel = HttpContext.Current.Session("CodNivel")
        codSubsector = HttpContext.Current.Session("CodSubsector")

        Try

            ' Is Nothing when the session expired or Page_Load never ran; that case returns the
            ' session-expired message below.
            myBoSet = CType(HttpContext.Current.Session(idAplicacion & "_Boset"), BOSET)

            Select Case mode
                Case "update"
                    ' El registro ya existe
                    If Not myBoSet Is Nothing Then
                        myBoSet.CurrentTable = tablamaestra
                        ' Optimistic check: the form's stamp must equal the stamp of the BOSET's
                        ' current row. If another tab of the same session has saved since this
                        ' form loaded, the stamps differ and the save is refused.
                        If StrComp(Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP")), formVars.Form("MyRowstamp")) = 0 Then
                            ' Outside "Normal" mode the four texts are always stored and the
                            ' option is always "S", matching how CargarRegistro displays it.
                            If System.Configuration.ConfigurationManager.AppSettings("Modo") <> "Normal" Then
                                m_opcionm3 = "S"
                                myBoSet.SetString("T5_TC_GENERAL", utils.ReplaceCharEspeciales(formVars.Form("rec_T5_TC_GENERAL")))
                                myBoSet.SetString("T5_TC_MOTIVACION", utils.ReplaceCharEspeciales(formVars.Form("rec_T5_TC_MOTIVACION")))
                                myBoSet.SetString("T5_TC_EXPERIENCIA", utils.ReplaceCharEspeciales(formVars.Form("rec_T5_TC_EXPERIENCIA")))
                                myBoSet.SetString("T5_TC_BALANCE", utils.ReplaceCharEspeciales(formVars.Form("rec_T5_TC_BALANCE")))
                            Else
                                ' "Opcion1" keeps the texts and stores "S"; "Opcion2" stores "N",
                                ' and a missing choice stores an empty value. In both of those
                                ' cases all four texts are cleared.
                                If formVars.Form("op_T5_M3_OPCION") = "Opcion1" Then
                                    m_opcionm3 = "S"
                                    myBoSet.SetString("T5_TC_GENERAL", utils.ReplaceCharEspeciales(formVars.Form("rec_T5_TC_GENERAL")))
                                    myBoSet.SetString("T5_TC_MOTIVACION", utils.ReplaceCharEspeciales(formVars.Form("rec_T5_TC_MOTIVACION")))
                                    myBoSet.SetString("T5_TC_EXPERIENCIA", utils.ReplaceCharEspeciales(formVars.Form("rec_T5_TC_EXPERIENCIA")))
                                    myBoSet.SetString("T5_TC_BALANCE", utils.ReplaceCharEspeciales(formVars.Form("rec_T5_TC_BALANCE")))
                                ElseIf formVars.Form("op_T5_M3_OPCION") = "Opcion2" Then
                                    m_opcionm3 = "N"
                                    myBoSet.SetString("T5_TC_GENERAL", "")
                                    myBoSet.SetString("T5_TC_MOTIVACION", "")
                                    myBoSet.SetString("T5_TC_EXPERIENCIA", "")
                                    myBoSet.SetString("T5_TC_BALANCE", "")
                                Else
                                    m_opcionm3 = ""
                                    myBoSet.SetString("T5_TC_GENERAL", "")
                                    myBoSet.SetString("T5_TC_MOTIVACION", "")
                                    myBoSet.SetString("T5_TC_EXPERIENCIA", "")
                                    myBoSet.SetString("T5_TC_BALANCE", "")
                                End If
                            End If

                            myBoSet.SetString("T5_OPCION_M3", m_opcionm3)
                            myBoSet.SetInteger("ID_EVALUACION", CType(HttpContext.Current.Session("IdEvaluacion"), String))

                            myBoSet.SetBoolean("ES_DOCENTE", HttpContext.Current.Session("es_docente"))
                            myBoSet.SetDateTime("FECHA_ACTUALIZACION", myBoSet.GetDBDate)
                            myBoSet.SetString("ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID)

                            ' After a successful save the progress procedure runs, so the
                            ' evaluation's progress reflects the new content.
                            If myBoSet.Save(1, True, Nothing) Then

                                Dim myBOParams2(0) As BoParameter
                                myBOParams2(0) = New BoParameter("@ID_EVALUACION", BoType.Integer, 32, CType(HttpContext.Current.Session("IdEvaluacion"), String))
                                If mode = "new" Then
                                    myBoSet.ExecuteSp("PD_INS_ESTADO_AVANCE", myBOParams2)
                                End If
                                myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_T5", myBOParams2)

                                ' Success reply, for example
                                ' {"d":{"__error":"","__rowindex":"0","__ID_T5":"17","ROWSTAMP":"…"}};
                                ' the client needs the new ROWSTAMP, or its next save fails the
                                ' stamp comparison.
                                sResult = "{" & Chr(34) & "d" & Chr(34) & ":{"
                                sResult = sResult & Chr(34) & "__error" & Chr(34) & ":" & Chr(34) & Chr(34) & ","
                                sResult = sResult & Chr(34) & "__rowindex" & Chr(34) & ":" & Chr(34) & myBoSet.CurrRow & Chr(34) & ","
                                sResult = sResult & Chr(34) & "__ID_T5" & Chr(34) & ":" & Chr(34) & myBoSet.GetInteger("ID_T5") & Chr(34) & ","
                                strRowStamp = Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))
                                sResult = sResult & Chr(34) & "ROWSTAMP" & Chr(34) & ":" & Chr(34) & strRowStamp & Chr(34)
                                sResult = sResult & "}}"
                            Else
                                msg = myBoSet.ErrorMessage
                                cLog.WriteMessage("Save T5-" & myBoSet.GetString("ID_EVALUACION") & "-" & msg)
                                ' Messages containing "interbloqueo" are replaced by a generic
                                ' retry text; any other message is passed through, serialized with
                                ' HTML escaping.
                                If msg.IndexOf("interbloqueo") > 0 Then
                                    sResult = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
                                Else
                                    sResult = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Utilities.Serialize(msg, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
                                End If
                            End If
                        Else
                            ' A stamp mismatch is reported with the same text as a missing
                            ' session, so the client cannot tell the two cases apart.
                            cLog.WriteMessage("Save T5-" & myBoSet.GetString("ID_EVALUACION") & "- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                            sResult = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
                        End If
                    Else
                        cLog.WriteMessage("Save T5- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                        sResult = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
                    End If

                ' Covers every mode other than "update", including the "new" value that Page_Load
                ' can set.
                Case Else
                    sResult = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Utilities.Serialize("Error de interfaz. Modo de registro no válido.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
            End Select

        Catch ex As Exception
            cLog.WriteMessage("Save T5-" & myBoSet.GetString("ID_EVALUACION") & "-" & ex.Message)
            ' Exceptions are mapped the same way as failed saves: messages containing
            ' "interbloqueo" get the generic retry text, and all others are returned serialized.
            If ex.Message.IndexOf("interbloqueo") > 0 Then
                sResult = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
            Else
                sResult = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Utilities.Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
            End If
        Finally
            utils = Nothing
        End Try

        Return sResult
    End Function

    ''' <summary>
    ''' Carga los documentos asociados a un material
    ''' </summary>
    ''' <param name="nombreTabla">Identificador de la tabla a cargar</param>
    ''' <param name="idTabla">ID de la tabla master que contiene el material</param>
    ''' <param name="tipoMaterial">Indica tipo de material</param>
    ''' <returns>JSON con el HTML que representa los documentos encontrados</returns>
    <WebMethod()> _
    Public Shared Function cargarTabla(ByVal nombreTabla As String, ByVal idTabla As Integer, ByVal tipoMaterial As String) As String
        Dim idAplicacion As Integer = 296
        Dim htmlBody As String = String.Empty
        Dim sResult As String = String.Empty
        Dim tabla As New Hashtable()
        Dim paramsTabla As String = String.Empty
        Dim i As Integer

        Try

            ' Recuperar control para llenar de objetos
            Dim myBoSet As BOSET = CType(HttpContext.Current.Session(idAplicacion & "_Boset"), BOSET)

            ' The material type is cleaned because it is placed both in the SQL filter and in the
            ' generated JavaScript calls.
            tipoMaterial = myBoSet.CleanSqlInyection(tipoMaterial)

            ' Traemos todos la documentación asociada a un material
            myBoSet.SearchFilter = ""
            myBoSet.SearchFilter = "ID_TABLA =" & idTabla

            myBoSet.SearchFilter = "NOMBRE_TABLA ='" & myBoSet.CleanSqlInyection(nombreTabla) & "'"
            myBoSet.SearchFilter = "TIPO_MATERIAL='" & tipoMaterial & "'"

            myBoSet.FillBoset(4)
            If myBoSet.RowCount > 0 Then

                htmlBody = String.Empty
                htmlBody = htmlBody & "<table class='ui-widget ResultadosTabla'>"

                htmlBody = htmlBody & "<tr>"
                htmlBody = htmlBody & "<td class='ResultadoEncabezado' style='width: 300px;'>Adjuntos</td>"
                htmlBody = htmlBody & "<td class='ResultadoEncabezado enc_iconos' colspan='3' id='enc_iconos' style='display:none'></td>"
                htmlBody = htmlBody & "</tr>"
                ' Builds the JavaScript arguments for the refresh callback. Example: for type ABC
                ' it gives "ABC","T5_TC_TABLA", so cargar_tabla reloads this list after a replace
                ' or delete.
                paramsTabla = """" & tipoMaterial & """,""T5_TC_TABLA"""

                ' recorremos uno a uno formateando nombres y agregando columna de acciones

                For i = 0 To myBoSet.RowCount - 1
                    htmlBody = htmlBody & "<tr class='ResultadoFilaNormal'>"
                    ' The file name is HTML-encoded because it is stored data placed inside
                    ' markup.
                    htmlBody = htmlBody & "<td class='ResultadoDetalle'>" & HttpUtility.HtmlEncode(myBoSet.GetString("NOMBRE_DOCUMENTO_REAL_FORMATEADO")) & "</td>"

                    htmlBody = htmlBody & "<td class='ResultadoDetalle iconos' id='iconos'  align='center' style='width: 100px'>"
                    htmlBody = htmlBody & "<img alt='Ver' title='Ver' class='adjunto' id='imgBtn_View_" & i & "' src='../../Imagenes/Lookup.png' style='cursor:hand' onclick='javascript:descargar_documento(" & myBoSet.GetString("ID_DOCUMENTO") & ")' />"

                    ' Replace and delete icons appear only for access code "E"; every other code
                    ' leaves the row view-only.
                    If CType(HttpContext.Current.Session("TipoAcceso"), System.Collections.Hashtable).Item(nombreTabla) = "E" Then
                        htmlBody = htmlBody & "&nbsp;&nbsp;&nbsp;<img alt='Reemplazar' title='Reemplazar' class='adjunto' id='imgBtn_Update_" & i & "' src='../../Imagenes/Edit.png' style='cursor:hand' onclick='javascript:cargar_documento(" & myBoSet.GetString("ID_DOCUMENTO") & ",""" & tipoMaterial & """, function () {cargar_tabla(" & paramsTabla & ");})' />"
                        htmlBody = htmlBody & "&nbsp;&nbsp;&nbsp;<img alt='Eliminar' title='Eliminar' class='adjunto' id='imgBtn_Delete_" & i & "' src='../../Imagenes/Delete.png' style='cursor:hand' onclick='javascript:eliminar_documento(" & myBoSet.GetString("ID_DOCUMENTO") & "," & myBoSet.GetString("ID_TABLA") & ",""T5"",295,""" & tipoMaterial & """, function () {cargar_tabla(" & paramsTabla & ");})' />"
                    End If

                    ' The hidden input id joins the type and the index, for example ID_ABC0,
                    ' ID_ABC1, so that ids stay distinct when several material tables are on one
                    ' page.
                    htmlBody = htmlBody & "<input type='hidden' id='ID_" & tipoMaterial & i & "' value='" & myBoSet.GetString("ID_DOCUMENTO") & "'></td>"
                    htmlBody = htmlBody & "</tr>"

                    myBoSet.NextRow()

                Next

                htmlBody = htmlBody & "</table>"

            End If

            ' The HTML is serialized as a JSON string with HTML escaping, so the client reads it
            ' back from d.__body without breaking the JSON.
            sResult = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Utilities.Serialize("", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
            sResult = sResult & Chr(34) & "__body" & Chr(34) & ":" & Utilities.Serialize(htmlBody, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            ' Any failure, including a missing session BOSET, is returned in "__error" with no
            ' "__body" member.
            sResult = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Utilities.Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return sResult
    End Function

End Class
