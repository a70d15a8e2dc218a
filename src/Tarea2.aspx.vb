Imports Solex.Base.DataAccess
Imports Solex.Base.Comun
Imports System.Web
Imports System.IO
Imports System.Web.UI
Imports System.Web.Services

Public Class Tarea2
    Inherits Page

    Private myBoSession As BOSession
    Private myBoSet As BOSET
    Private myBoSetDocumento As BOSET
    Private Aplicacion_Id As Integer = 292
    Private Aplicacion_Id_Documento As Integer = 296
    Private TablaMaestra As String = "PD_T2"
    Private tablaMaestraDocumento As String = "PD_DOCUMENTO"

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim FechaActual As DateTime
        Dim FechaApertura As DateTime
        Try
            ' The current date is reduced to a date-only value by formatting it as "yyyy/MM/dd"
            ' and parsing it back, so the later comparison with the opening date works on whole
            ' days.
            FechaActual = CDate(DateTime.Now.ToString("yyyy/MM/dd"))
            ' All loading happens only on the first GET. Postbacks rely on state kept in the
            ' hidden fields and on the BOSETs cached in Session.
            If (Not Page.IsPostBack) Then
                myBoSession = CType(Session("MySession"), BOSession)

                ' The BOSET is cached in Session under a key built from the application id, for
                ' example "292_Boset". SaveData reads it back by that same key, so the two values
                ' must stay in step. Filter and top limits are switched off once, when the BOSET
                ' is first created.
                If CType(Session(Aplicacion_Id & "_Boset"), BOSET) Is Nothing Then
                    Session(Aplicacion_Id & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Aplicacion_Id, True)
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyFilter = False
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyTop = False
                End If

                ' The cached BOSET is read back through HttpContext.Current.Session. CurrentTable
                ' must be set to PD_T2 before CargarRegistro fills or reads it.
                myBoSet = CType(HttpContext.Current.Session(Aplicacion_Id & "_Boset"), BOSET)
                myBoSet.CurrentTable = TablaMaestra

                ' The opening date is stored as text in bo_parameters and converted with SQL
                ' Server style 103 (dd/mm/yyyy).
                FechaApertura = CDate(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro = 'APERTURA_ELABORACION_PF'"))
                FechaActual = CDate(DateTime.Now.ToString("yyyy/MM/dd"))

                ' Both save controls are disabled only while today is strictly before the opening
                ' date. On the opening day itself they stay enabled.
                If (FechaActual < FechaApertura) Then
                    guardar1.Disabled = True
                    guardar2.Disabled = True
                End If

                ' The document BOSET is created and cached here under "296_Boset". cargarTabla
                ' only reads it from Session and never creates it, so this step must run before
                ' any document table is requested.
                If CType(Session(Aplicacion_Id_Documento & "_Boset"), BOSET) Is Nothing Then
                    Session(Aplicacion_Id_Documento & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Aplicacion_Id_Documento, True)
                    CType(Session(Aplicacion_Id_Documento & "_Boset"), BOSET).ApplyFilter = False
                    CType(Session(Aplicacion_Id_Documento & "_Boset"), BOSET).ApplyTop = False
                End If

                ' The access code for this form's table is looked up in the session's TipoAcceso
                ' Hashtable. cargarTabla uses the same Hashtable, where the value "E" enables the
                ' replace and delete icons.
                acceso.Value = CType(HttpContext.Current.Session("TipoAcceso"), Hashtable)(rec_NOMBRE_TABLA.Value)

                ' CargarRegistro also creates the row when none exists, so "update" is the usual
                ' result. SaveData accepts only "update" and answers any other mode with the
                ' invalid-mode error.
                If CargarRegistro() = True Then
                    boRegistryMode.Value = "update"
                Else
                    boRegistryMode.Value = "new"
                End If
                MostrarDesempenoEsperado()

                Me.Cod_Nivel.Value = CType(Session("CodNivel"), String)
            End If
        Catch ex As Exception
            ' Every load failure is logged with the evaluation id, but the user always sees the
            ' same connection-error text, whatever the cause.
            cLog.WriteMessage("Load T2-" & Session("IdEvaluacion") & "-" & ex.Message)
            ErrorMessage.Value = "Error de conexión a Internet."
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the image path for DesEsp, preferring a level-specific file over a general one. For
    ''' example, with table value "T", CodNivel "N" and AnoPeriodo "P", it tries QME_TN_P.png, then
    ''' QME_T_P.png, and otherwise leaves DesEsp empty.
    ''' </summary>
    Sub MostrarDesempenoEsperado()
        Dim mySession As New Hashtable
        Dim CmdString As String = ""
        Dim imagePath As String
        Dim imagePath2 As String

        imagePath = "../../Archivos/QME_" & rec_NOMBRE_TABLA.Value & Session("CodNivel") & "_" & Session("AnoPeriodo") & ".png"
        imagePath2 = "../../Archivos/QME_" & rec_NOMBRE_TABLA.Value & "_" & Session("AnoPeriodo") & ".png"

        If File.Exists(Server.MapPath(imagePath)) Then
            DesEsp.Value = imagePath
        Else
            If File.Exists(Server.MapPath(imagePath2)) Then
                DesEsp.Value = imagePath2
            Else
                DesEsp.Value = String.Empty
            End If
        End If
    End Sub

#Region "Carga de Datos"

    ''' <summary>
    ''' Copies the evaluation keys from Session into hidden fields and loads the PD_T2 row for the
    ''' current evaluation, creating and saving one if none exists. It then fills either the EMTP or
    ''' the regular set of controls. It returns True only when a row is present afterwards.
    ''' </summary>
    Function CargarRegistro() As Boolean
        Dim myRow As DataRow
        Dim obj_evaluacion As String = String.Empty
        Dim tipo_evaluacion As String
        Dim actividad_evaluacion As String = String.Empty
        tipo_evaluacion = String.Empty

        'Obtiene el RUT del docente
        rec_ID_EVALUACION.Value = Session("IdEvaluacion")
        rec_ID_PERIODO.Value = Session("idPeriodo")
        rec_RUT_DOCENTE.Value = Session("RUT_DOCENTE")

        myBoSet.SearchFilter = ""
        ' The filter is built by concatenating the session's IdEvaluacion directly into the
        ' expression.
        myBoSet.SearchFilter = "ID_EVALUACION = " & Session("IdEvaluacion")

        myBoSet.FillBoset(4)
        ' When no row exists yet, a new one is built with the evaluation id, the docente flag and
        ' the audit fields. The database date is used for both the creation and update timestamps.
        If myBoSet.RowCount = 0 Then
            myRow = myBoSet.NewRow()
            myBoSet.SetNewRow(myRow, "ID_EVALUACION", Session("IdEvaluacion"))
            myBoSet.SetNewRow(myRow, "ES_DOCENTE", Session("es_docente"))
            myBoSet.SetNewRow(myRow, "FECHA_CREACION", myBoSet.GetDBDate())
            myBoSet.SetNewRow(myRow, "FECHA_ACTUALIZACION", myBoSet.GetDBDate())
            myBoSet.SetNewRow(myRow, "ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID)
            ' The two stored procedures run only after a successful save. On a failed save,
            ' RejectChanges is called and neither procedure runs.
            If myBoSet.AddRowToDataset(myRow, ARTD.Ninguna) Then
                If myBoSet.Save(1, True) Then
                    Dim arrBoParameters(0) As BoParameter
                    ' One parameter array is shared by both procedures. PD_INS_ESTADO_AVANCE runs
                    ' first, then PD_ACT_ESTADO_AVANCE_T2.
                    arrBoParameters(0) = New BoParameter("@ID_EVALUACION", BoType.Number, 32, Session("IdEvaluacion"))
                    myBoSet.ExecuteSp("PD_INS_ESTADO_AVANCE", arrBoParameters)
                    myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_T2", arrBoParameters)
                Else
                    myBoSet.RejectChanges()
                End If
            End If
        End If

        ' RowCount is checked again because the creation step above may have failed and left no
        ' row.
        If myBoSet.RowCount > 0 Then
            ' EMTP users get the "_TP_" controls, but both branches read the same T2 columns.
            ' SaveData makes the same split when writing.
            If Session("CodNivel") = "EMTP" Then
                rec_T2_TP_OBJ_EVALUACION.Value = myBoSet.GetString("T2_OBJ_EVALUACION")
                rec_T2_TP_ACTIVIDAD_EVALUACION.Value = myBoSet.GetString("T2_ACTIVIDAD_EVALUACION")
                rec_T2_TP_ANALISIS_RESULT.Value = myBoSet.GetString("T2_ANALISIS_RESULT")
                rec_T2_TP_DESAF_ESTRATEG.Value = myBoSet.GetString("T2_DESAF_ESTRATEG")
                rec_T2_TP_INSTRUCCION.Value = myBoSet.GetString("T2_INSTRUCCION")
                rec_ID_TABLA.Value = myBoSet.GetInteger("ID_T2")
                tipo_evaluacion = myBoSet.GetString("T2_TIPO_EVALUACION").ToString()

                ' Stored "A" checks option 1 and "B" checks option 2. Any other value, including
                ' an empty one, clears both options.
                If (tipo_evaluacion = "A") Then
                    rec_T2_TP_TIPO_EVALUACION_OPCION1.Checked = True
                ElseIf (tipo_evaluacion = "B") Then
                    rec_T2_TP_TIPO_EVALUACION_OPCION2.Checked = True
                Else
                    rec_T2_TP_TIPO_EVALUACION_OPCION1.Checked = False
                    rec_T2_TP_TIPO_EVALUACION_OPCION2.Checked = False
                End If
            Else
                rec_T2_OBJ_EVALUACION.Value = myBoSet.GetString("T2_OBJ_EVALUACION")
                rec_T2_ACTIVIDAD_EVALUACION.Value = myBoSet.GetString("T2_ACTIVIDAD_EVALUACION")
                rec_T2_ANALISIS_RESULT.Value = myBoSet.GetString("T2_ANALISIS_RESULT")
                rec_T2_DESAF_ESTRATEG.Value = myBoSet.GetString("T2_DESAF_ESTRATEG")
                rec_T2_INSTRUCCION.Value = myBoSet.GetString("T2_INSTRUCCION")
                rec_ID_TABLA.Value = myBoSet.GetInteger("ID_T2")
                tipo_evaluacion = myBoSet.GetString("T2_TIPO_EVALUACION").ToString()

                If (tipo_evaluacion = "A") Then
                    rec_T2_TIPO_EVALUACION_OPCION1.Checked = True
                ElseIf (tipo_evaluacion = "B") Then
                    rec_T2_TIPO_EVALUACION_OPCION2.Checked = True
                Else
                    rec_T2_TIPO_EVALUACION_OPCION1.Checked = False
                    rec_T2_TIPO_EVALUACION_OPCION2.Checked = False
                End If
            End If
            ' The row's rowstamp goes into a hidden field. SaveData compares it with the current
            ' row before writing, which is how edits from another tab are detected.
            MyRowstamp.Value = Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))
            CargarRegistro = True
        Else
            CargarRegistro = False
        End If
    End Function

#End Region

#Region "Guardar Datos"

    ''' <summary>
    ''' This Shared web method has no page instance, so it works on the BOSET that Page_Load cached
    ''' in Session under "292_Boset", using that BOSET's current row. It returns a hand-built JSON
    ''' string shaped like {"d":{...}}, where "__error" is empty on success and holds a message
    ''' otherwise.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function SaveData(ByVal mode As String, ByVal formVars() As NameValue) As String
        Dim myBoSet As BOSET
        ' This value must equal Aplicacion_Id on the page, or the Session lookup finds no BOSET.
        Dim inAplicacion_Id As Integer = 292
        Dim CmdResult As String
        Dim message As String
        Dim rowstamp As String
        Dim NombreTabla As String = "PD_T2"
        Dim tipo_evaluacion As String

        CmdResult = String.Empty
        rowstamp = String.Empty
        tipo_evaluacion = String.Empty
        message = ""
        Dim CodigoNivel As String = ""
        Dim CodigoSubSector As String = ""

        Dim utilitarios As New Utilities()
        CodigoNivel = CType(HttpContext.Current.Session("CodNivel"), String)
        CodigoSubSector = CType(HttpContext.Current.Session("CodSubsector"), String)

        Try
            myBoSet = CType(HttpContext.Current.Session(inAplicacion_Id & "_Boset"), BOSET)

            Select Case mode
                Case "update"
                    ' A missing BOSET means the session no longer holds this form's data. The same
                    ' expired-session message is returned as for a rowstamp mismatch.
                    If Not (myBoSet Is Nothing) Then
                        myBoSet.CurrentTable = NombreTabla
                        ' StrComp returns 0 only when the current row's rowstamp matches the value
                        ' posted as MyRowstamp. Any difference, such as a newer rowstamp written
                        ' by a save in another tab, rejects the save.
                        If StrComp(Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP")), formVars.Form("MyRowstamp")) = 0 Then
                            myBoSet.SetInteger("ID_EVALUACION", CInt(HttpContext.Current.Session("IdEvaluacion")))
                            myBoSet.SetBoolean("ES_DOCENTE", CType(HttpContext.Current.Session("es_docente"), Boolean))
                            If (CodigoNivel = "EMTP") Then
                                ' The radio values "OpcionA" and "OpcionB" map back to the stored
                                ' codes "A" and "B". Anything else stores an empty string, which
                                ' CargarRegistro shows as neither option checked.
                                If (formVars.Form("op_T2_TP_TIPO_EVALUACION") = "OpcionA") Then
                                    tipo_evaluacion = "A"
                                ElseIf (formVars.Form("op_T2_TP_TIPO_EVALUACION") = "OpcionB") Then
                                    tipo_evaluacion = "B"
                                Else
                                    tipo_evaluacion = String.Empty
                                End If
                                myBoSet.SetString("T2_TIPO_EVALUACION", tipo_evaluacion)
                                ' Every free-text field goes through ReplaceCharEspeciales before
                                ' it is stored. The EMTP branch reads the "_TP_" form fields but
                                ' writes the same columns as the regular branch.
                                myBoSet.SetString("T2_OBJ_EVALUACION", utilitarios.ReplaceCharEspeciales(formVars.Form("rec_T2_TP_OBJ_EVALUACION")))
                                myBoSet.SetString("T2_ACTIVIDAD_EVALUACION", utilitarios.ReplaceCharEspeciales(formVars.Form("rec_T2_TP_ACTIVIDAD_EVALUACION")))
                                myBoSet.SetString("T2_ANALISIS_RESULT", utilitarios.ReplaceCharEspeciales(formVars.Form("rec_T2_TP_ANALISIS_RESULT")))
                                myBoSet.SetString("T2_DESAF_ESTRATEG", utilitarios.ReplaceCharEspeciales(formVars.Form("rec_T2_TP_DESAF_ESTRATEG")))
                                myBoSet.SetString("T2_INSTRUCCION", utilitarios.ReplaceCharEspeciales(formVars.Form("rec_T2_TP_INSTRUCCION")))
                            Else
                                If (formVars.Form("op_T2_TIPO_EVALUACION") = "OpcionA") Then
                                    tipo_evaluacion = "A"
                                ElseIf (formVars.Form("op_T2_TIPO_EVALUACION") = "OpcionB") Then
                                    tipo_evaluacion = "B"
                                Else
                                    tipo_evaluacion = String.Empty
                                End If
                                myBoSet.SetString("T2_TIPO_EVALUACION", tipo_evaluacion)
                                myBoSet.SetString("T2_OBJ_EVALUACION", utilitarios.ReplaceCharEspeciales(formVars.Form("rec_T2_OBJ_EVALUACION")))
                                myBoSet.SetString("T2_ACTIVIDAD_EVALUACION", utilitarios.ReplaceCharEspeciales(formVars.Form("rec_T2_ACTIVIDAD_EVALUACION")))
                                myBoSet.SetString("T2_ANALISIS_RESULT", utilitarios.ReplaceCharEspeciales(formVars.Form("rec_T2_ANALISIS_RESULT")))
                                myBoSet.SetString("T2_DESAF_ESTRATEG", utilitarios.ReplaceCharEspeciales(formVars.Form("rec_T2_DESAF_ESTRATEG")))
                                myBoSet.SetString("T2_INSTRUCCION", utilitarios.ReplaceCharEspeciales(formVars.Form("rec_T2_INSTRUCCION")))
                            End If
                            ' The update timestamp comes from the database date, and the user
                            ' comes from the BOSET's session, not from the client.
                            myBoSet.SetDateTime("FECHA_ACTUALIZACION", myBoSet.GetDBDate())
                            myBoSet.SetString("ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID())

                            ' After a successful save, the progress procedure is run again for
                            ' this evaluation. The new rowstamp is returned so the client can send
                            ' it with the next save, since the old one would no longer match.
                            If myBoSet.Save(1, True) Then
                                Dim arrBoParameters(0) As BoParameter
                                arrBoParameters(0) = New BoParameter("@ID_EVALUACION", BoType.Number, 32, HttpContext.Current.Session("IdEvaluacion"))
                                myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_T2", arrBoParameters)

                                ' The success JSON is concatenated by hand, for example
                                ' {"d":{"__error":"","__rowindex":"0","__ID_T2":"15","ROWSTAMP":"..."}}.
                                ' Only the error texts go through Utilities.Serialize.
                                CmdResult = "{""d"":{""__error"":"""","
                                CmdResult = CmdResult & """__rowindex"":""" & myBoSet.CurrRow & ""","
                                CmdResult = CmdResult & """__ID_T2"":""" & myBoSet.GetInteger("ID_T2") & ""","
                                rowstamp = Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))
                                CmdResult = CmdResult & """ROWSTAMP"":""" & rowstamp & """}}"
                            Else
                                ' A failed save returns the BOSET's error message, except when
                                ' IndexOf finds "interbloqueo" at a position above zero. In that
                                ' case a generic retry message replaces it.
                                message = myBoSet.ErrorMessage
                                cLog.WriteMessage("Save T2-" + myBoSet.GetString("ID_EVALUACION") + "-" + message)
                                If (message.IndexOf("interbloqueo") > 0) Then
                                    CmdResult = "{""d"":{""__error"":" + Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) + "}}"
                                Else
                                    CmdResult = "{""d"":{""__error"":" + Utilities.Serialize(message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) + "}}"
                                End If
                            End If
                        Else
                            ' This branch is the rowstamp mismatch. It is logged with the
                            ' evaluation id of the row in the BOSET.
                            cLog.WriteMessage("Save T2-" + myBoSet.GetString("ID_EVALUACION") + "- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                            CmdResult = "{""d"":{""__error"":" + Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) + "}}"
                        End If
                    Else
                        cLog.WriteMessage("Save T2- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                        CmdResult = "{""d"":{""__error"":" + Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) + "}}"
                    End If
                ' Any mode other than "update", including "new", is answered with the invalid-mode
                ' error and nothing is written.
                Case Else
                    CmdResult = "{""d"":{""__error"":" + Utilities.Serialize("Error de interfaz. Modo de registro no válido.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) + "}}"
            End Select
        Catch ex As Exception
            ' Exceptions use the same "interbloqueo" mapping as failed saves. Other exception
            ' messages are returned to the client as they are.
            cLog.WriteMessage("Save T2-" + myBoSet.GetString("ID_EVALUACION") + "-" + ex.Message)
            If (ex.Message.IndexOf("interbloqueo") > 0) Then
                CmdResult = "{""d"":{""__error"":" + Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) + "}}"
            Else
                CmdResult = "{""d"":{""__error"":" + Utilities.Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) + "}}"
            End If
        Finally
            utilitarios = Nothing
        End Try
        SaveData = CmdResult
    End Function

#End Region

#Region "Document Management"

    ''' <summary>
    ''' Builds an HTML table of the documents stored for one table record and material type, and
    ''' returns it as the "__body" of a {"d":{...}} JSON string. The document BOSET must already be
    ''' in Session under "296_Boset", which Page_Load ensures.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function cargarTabla(ByVal nombreTabla As String, ByVal idTabla As Integer, ByVal tipoMaterial As String) As String
        Dim Aplicacion_Id_Documento As Integer = 296
        Dim TablaHTML As String = String.Empty
        Dim myBoSetDocumento As BOSET
        Dim CmdResult As String = String.Empty
        Dim mySession As New Hashtable
        Dim reloadFunction As String = String.Empty
        Dim tipoMaterialUI As String = String.Empty

        Try

            myBoSetDocumento = CType(HttpContext.Current.Session(Aplicacion_Id_Documento & "_Boset"), BOSET)
            ' The two strings are passed through CleanSqlInyection because they are placed inside
            ' quoted filter expressions. idTabla is an Integer and is concatenated as is.
            nombreTabla = myBoSetDocumento.CleanSqlInyection(nombreTabla)
            tipoMaterial = myBoSetDocumento.CleanSqlInyection(tipoMaterial)

            myBoSetDocumento.SearchFilter = ""
            myBoSetDocumento.SearchFilter = "ID_TABLA =" & idTabla
            myBoSetDocumento.SearchFilter = "NOMBRE_TABLA ='" & nombreTabla & "'"
            myBoSetDocumento.SearchFilter = "TIPO_MATERIAL='" & tipoMaterial & "'"

            myBoSetDocumento.FillBoset(4)

            ' With no matching rows, TablaHTML stays empty and the response carries an empty
            ' "__body" with no error.
            If (myBoSetDocumento.RowCount > 0) Then
                ' The material type chooses the heading text and the arguments that the icons pass
                ' to cargar_tabla for reloading. For example, "PAUA" outside EMTP gives
                ' cargar_tabla("PAUA","T2A_PAUTA_TABLA"). An unknown type throws, and the catch
                ' returns "Tipo de material incorrecto." as __error.
                If HttpContext.Current.Session("CodNivel") = "EMTP" Then
                    If (tipoMaterial = "PAUB") Then
                        tipoMaterialUI = "Pauta de corrección"
                        reloadFunction = """" & tipoMaterial & """,""T2B_TP_PAUTA_TABLA"""
                    ElseIf (tipoMaterial = "PAUA") Then
                        tipoMaterialUI = "Pauta de corrección"
                        reloadFunction = """" & tipoMaterial & """,""T2A_TP_PAUTA_TABLA"""
                    ElseIf (tipoMaterial = "GPE") Then
                        tipoMaterialUI = "Prueba o Guía"
                        reloadFunction = """" & tipoMaterial & """,""T2_TP_PRUEBA_GUIA_TABLA"""
                    Else
                        Throw New Exception("Tipo de material incorrecto.")
                    End If
                Else
                    If (tipoMaterial = "PAUB") Then
                        tipoMaterialUI = "Pauta de corrección"
                        reloadFunction = """" & tipoMaterial & """,""T2B_PAUTA_TABLA"""
                    ElseIf (tipoMaterial = "PAUA") Then
                        tipoMaterialUI = "Pauta de corrección"
                        reloadFunction = """" & tipoMaterial & """,""T2A_PAUTA_TABLA"""
                    ElseIf (tipoMaterial = "GPE") Then
                        tipoMaterialUI = "Prueba o Guía"
                        reloadFunction = """" & tipoMaterial & """,""T2_PRUEBA_GUIA_TABLA"""
                    Else
                        Throw New Exception("Tipo de material incorrecto.")
                    End If
                End If

                TablaHTML = String.Empty
                ' The header row has one labelled cell and one empty cell spanning three columns.
                TablaHTML &= "<table class='ui-widget ResultadosTabla'>"
                TablaHTML &= "<tr>"
                TablaHTML &= "<td class='ResultadoEncabezado' style='width: 300px;'>" & tipoMaterialUI & "</td>"
                TablaHTML &= "<td class='ResultadoEncabezado' colspan='3'></td>"
                TablaHTML &= "</tr>"

                ' The Get calls read the BOSET's current row, so NextRow at the end of each pass
                ' moves to the next document. The index i is used only to make the element ids
                ' unique.
                For i As Integer = 0 To myBoSetDocumento.RowCount - 1
                    TablaHTML &= "<tr class='ResultadoFilaNormal'>"
                    'Nombre de documento real formateado
                    TablaHTML &= "<td class='ResultadoDetalle'>" & HttpUtility.HtmlEncode(myBoSetDocumento.GetString("NOMBRE_DOCUMENTO_REAL_FORMATEADO")) & "</td>"
                    TablaHTML &= "<td class='ResultadoDetalle' align='center' style='width: 100px;'>"
                    ' The view icon is added for every document, whatever the access level.
                    TablaHTML &= "<img alt='Ver' title='Ver' class='adjunto' id='imgBtn_View_" & i & "' src='../../Imagenes/Lookup.png' style='cursor:hand' onclick='javascript:descargar_documento(" & myBoSetDocumento.GetString("ID_DOCUMENTO") & ")' />"
                    ' Replace and delete icons appear only when the session's access code for
                    ' nombreTabla is "E". Both icons reload this same table through reloadFunction
                    ' when they finish.
                    If (CType(HttpContext.Current.Session("TipoAcceso"), Hashtable)(nombreTabla) = "E") Then
                        TablaHTML &= "&nbsp;&nbsp;&nbsp;<img alt='Reemplazar' title='Reemplazar' class='adjunto' id='imgBtn_Update_" & i & "' src='../../Imagenes/Edit.png' style='cursor:hand' onclick='javascript:cargar_documento(" & myBoSetDocumento.GetString("ID_DOCUMENTO") & ",""" & tipoMaterial & """, function () {cargar_tabla(" & reloadFunction & ");})' />"
                        ' The literals "T2" and 292 match this page's form code and application
                        ' id.
                        TablaHTML &= "&nbsp;&nbsp;&nbsp;<img alt='Eliminar' title='Eliminar' class='adjunto' id='imgBtn_Delete_" & i & "' src='../../Imagenes/Delete.png' style='cursor:hand' onclick='javascript:eliminar_documento(" & myBoSetDocumento.GetString("ID_DOCUMENTO") & "," & myBoSetDocumento.GetString("ID_TABLA") & ",""T2"",292,""" & tipoMaterial & """, function () {cargar_tabla(" & reloadFunction & ");})' />"
                    End If
                    ' Each row carries its document id in a hidden input named from the material
                    ' type and index, for example ID_GPE0 and ID_GPE1.
                    TablaHTML &= "<input type='hidden' id='ID_" & tipoMaterial & i & "' value='" & myBoSetDocumento.GetString("ID_DOCUMENTO") & "'></td>"
                    TablaHTML &= "</tr>"

                    myBoSetDocumento.NextRow()
                Next

                TablaHTML &= "</table>"
            End If

            ' The HTML is serialized with EscapeHtml, so characters such as < and > travel as JSON
            ' escape sequences inside the string value.
            CmdResult = "{""d"":{""__error"":" & Utilities.Serialize("", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
            CmdResult &= """__body"":" & Utilities.Serialize(TablaHTML, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
        Catch ex As Exception
            ' Any exception, including the unknown material type, returns only __error, with no
            ' __body.
            CmdResult = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        cargarTabla = CmdResult
    End Function

#End Region

End Class
