' Edits one evaluation's record in the PD_T3 table. On first load it gets or creates a BOSET
' cached in the session and finds the row for the session's evaluation, inserting it if none
' exists. It then copies the row into hidden fields, including the rowstamp. The shared SaveData
' web method later reuses that same cached BOSET to write the posted form values back. It only
' accepts a save when the posted rowstamp matches the row the BOSET points at, so Page_Load must
' have run in the same session first. Both paths run stored procedures that update progress state,
' and SaveData replies with a JSON string shaped as {"d":{...}}.
Imports System.Web
Imports Solex.Base.DataAccess
Imports Solex.Base.Comun
Imports System.Web.Services

Partial Public Class Tarea3
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page fields live for a single request; Page_Load assigns myBoSet before CargarRegistro reads
    ''' it.
    ''' </summary>
    Dim myBoSession As BOSession
    Dim myBoSet As BOSET
    ''' <summary>
    ''' Builds the session key of the cached BOSET ("293_Boset"); SaveData repeats these two
    ''' literals, so both places must change together.
    ''' </summary>
    Dim Aplicacion_Id As Integer = 293
    Dim TablaMaestra As String = "PD_T3"

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Dim fechaHoy As Date = Date.Now.ToString("yyyy/MM/dd")

            ' Loading, inserting and filling the hidden fields happen only on the first request;
            ' postbacks do nothing here.
            If Not Page.IsPostBack Then
                myBoSession = CType(Session("MySession"), BOSession)
                ' The BOSET is created once per session, with filter and top turned off, and
                ' reused by later loads and by SaveData.
                If DirectCast((Session(Aplicacion_Id & "_Boset")), BOSET) Is Nothing Then
                    Session(Aplicacion_Id & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Aplicacion_Id)
                    DirectCast(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyFilter = False
                    DirectCast(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyTop = False
                End If
                myBoSet = DirectCast(HttpContext.Current.Session(Aplicacion_Id & "_Boset"), BOSET)
                ' The table must be current before CargarRegistro sets its filter and fills it.
                myBoSet.CurrentTable = TablaMaestra

                ' The opening date is stored as text and converted with SQL Server style 103
                ' (dd/mm/yyyy); before that date both save buttons are disabled.
                Dim fechaApertura As Date = myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro = 'APERTURA_ELABORACION_PF'")
                fechaHoy = Date.Now.ToString("yyyy/MM/dd")
                If (fechaHoy < fechaApertura) Then
                    guardar1.Disabled = True
                    guardar2.Disabled = True
                End If

                ' The access type comes from a session Hashtable keyed by the value in the
                ' table-name hidden field.
                acceso.Value = CType(HttpContext.Current.Session("TipoAcceso"), Hashtable)(rec_NOMBRE_TABLA.Value)

                ' CargarRegistro returns True whenever a row ends up loaded, whether found or just
                ' inserted, so the client receives "update" in that case.
                If CargarRegistro() Then
                    boRegistryMode.Value = "update"
                Else
                    boRegistryMode.Value = "new"
                End If

                Call MostrarDesempenoEsperado()

            End If
        Catch ex As Exception
            ' Any failure is logged with the evaluation id, and the user sees a generic connection
            ' message.
            cLog.WriteMessage("Load T3-" & Session("IdEvaluacion") & "-" & ex.Message)
            ErrorMessage.Value = "Error de conexión a Internet."
        End Try

    End Sub

    ''' <summary>
    ''' Picks the image path: the level-specific file first, then the general one, else empty. With
    ''' table name "T", level "N" and period "A", it tries QME_TN_A.png, then QME_T_A.png; the level
    ''' is joined to the name with no underscore.
    ''' </summary>
    Sub MostrarDesempenoEsperado()
        Dim Evaluacion As New Hashtable
        Dim PathEspecificoFile = ""

        Dim RutaEspecifica As String = "../../Archivos/QME_" & rec_NOMBRE_TABLA.Value & Session("CodNivel") & "_" & Session("AnoPeriodo") & ".png"
        Dim RutaGeneral As String = "../../Archivos/QME_" & rec_NOMBRE_TABLA.Value & "_" & Session("AnoPeriodo") & ".png"
        If System.IO.File.Exists(Server.MapPath(RutaEspecifica)) Then
            DesEsp.Value = RutaEspecifica
        Else
            If System.IO.File.Exists(Server.MapPath(RutaGeneral)) Then
                DesEsp.Value = RutaGeneral
            Else
                DesEsp.Value = String.Empty
            End If
        End If
    End Sub

    Function CargarRegistro() As Boolean

        ' The session ids are copied into hidden fields so the client page carries them.
        rec_ID_EVALUACION.Value = Session("IdEvaluacion")
        rec_ID_PERIODO.Value = Session("idPeriodo")
        rec_RUT_DOCENTE.Value = Session("RUT_DOCENTE")
        Cod_Nivel.Value = CType(HttpContext.Current.Session("CodNivel"), String)

        ' The filter is cleared and then set to this evaluation only, so the fill returns at most
        ' this evaluation's rows.
        myBoSet.SearchFilter = ""
        myBoSet.SearchFilter = "ID_EVALUACION = " & Session("IdEvaluacion")
        Call myBoSet.FillBoset(4)

        ' No row yet: insert one with identity and audit columns only, save it, then run both
        ' progress procedures.
        If (myBoSet.RowCount = 0) Then
            Dim DrTable As DataRow = myBoSet.NewRow()
            myBoSet.SetNewRow(DrTable, "ID_EVALUACION", Session("IdEvaluacion"))
            myBoSet.SetNewRow(DrTable, "ES_DOCENTE", Session("es_docente"))
            myBoSet.SetNewRow(DrTable, "FECHA_CREACION", myBoSet.GetDBDate)
            myBoSet.SetNewRow(DrTable, "FECHA_ACTUALIZACION", myBoSet.GetDBDate)
            myBoSet.SetNewRow(DrTable, "ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID)

            If myBoSet.AddRowToDataset(DrTable) Then
                If (myBoSet.Save()) Then

                    'actualiza estado avance 
                    Dim Parametros(0) As BoParameter
                    Parametros(0) = New BoParameter("@ID_EVALUACION", BoType.Int, 32, Session("IdEvaluacion"))
                    myBoSet.ExecuteSp("PD_INS_ESTADO_AVANCE", Parametros)
                    myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_T3", Parametros)
                Else
                    ' A failed save discards the pending changes.
                    myBoSet.RejectChanges()
                End If
            End If
        End If

        ' Both branches read the same columns and only fill different hidden fields; SaveData
        ' mirrors this mapping in reverse.
        If myBoSet.RowCount > 0 Then

            If (Cod_Nivel.Value = "EMTP") Then
                rec_T3_TP_CARACT_ALUMNOS.Value = myBoSet.GetString("T3_CARACT_ALUMNOS")
                rec_T3_TP_CONTEX_ERROR.Value = myBoSet.GetString("T3_CONTEX_ERROR")
                rec_T3_TP_DESCRIP_ERROR.Value = myBoSet.GetString("T3_DESCRIP_ERROR")
                rec_T3_TP_RETRO_ERROR.Value = myBoSet.GetString("T3_RETRO_ERROR")
            Else
                rec_T3_CARACT_ALUMNOS.Value = myBoSet.GetString("T3_CARACT_ALUMNOS")
                rec_T3_CONTEX_ERROR.Value = myBoSet.GetString("T3_CONTEX_ERROR")
                rec_T3_DESCRIP_ERROR.Value = myBoSet.GetString("T3_DESCRIP_ERROR")
                rec_T3_RETRO_ERROR.Value = myBoSet.GetString("T3_RETRO_ERROR")
            End If

            rec_ID_TABLA.Value = myBoSet.GetInteger("ID_T3")
            ' This rowstamp is what SaveData compares against the posted MyRowstamp.
            MyRowstamp.Value = Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))

            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Called from client script with no page instance, so it cannot use the page's fields. Any
    ''' mode except "update" returns the invalid-mode error.
    ''' </summary>
    <WebMethod()>
    Public Shared Function SaveData(ByVal mode As String, ByVal formVars() As NameValue) As String
        ' These repeat the page's values because a Shared method cannot read instance fields.
        Dim Aplicacion_Id As Integer = 293
        Dim TablaMaestra As String = "PD_T3"
        Dim Salida As New String("")
        Dim RowStamp As New String("")
        Dim MyError As New String("")
        Dim metodo As New String("")
        Dim CodNivel As String = ""
        Dim CodSubsector As String = ""

        Dim myUtilities As New Utilities()
        CodNivel = HttpContext.Current.Session("CodNivel")
        CodSubsector = HttpContext.Current.Session("CodSubsector")
        Dim myBoSet As BOSET = Nothing
        Try
            ' This is the BOSET cached by Page_Load; Nothing means no page load happened in this
            ' session.
            myBoSet = DirectCast((HttpContext.Current.Session(Aplicacion_Id & "_Boset")), BOSET)
            Select Case mode
                Case "update" 'permite guardar partes de un reporte 
                    If Not IsNothing(myBoSet) Then
                        myBoSet.CurrentTable = TablaMaestra
                        ' The cached BOSET is shared by every tab of the session. A mismatch means
                        ' another tab reloaded it onto another row or version, so the save is
                        ' refused.
                        If StrComp(Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP")), formVars.Form("MyRowstamp")) = 0 Then 'Estoy apuntando a la fila correcta

                            myBoSet.SetInteger("ID_EVALUACION", CInt(HttpContext.Current.Session("IdEvaluacion")))
                            myBoSet.SetBoolean("ES_DOCENTE", CType(HttpContext.Current.Session("es_docente"), Boolean))

                            ' The session level picks which set of form fields feeds the same four
                            ' columns.
                            If (CodNivel = "EMTP") Then
                                myBoSet.SetString("T3_CARACT_ALUMNOS", myUtilities.ReplaceCharEspeciales(formVars.Form("rec_T3_TP_CARACT_ALUMNOS")))
                                myBoSet.SetString("T3_CONTEX_ERROR", myUtilities.ReplaceCharEspeciales(formVars.Form("rec_T3_TP_CONTEX_ERROR")))
                                myBoSet.SetString("T3_DESCRIP_ERROR", myUtilities.ReplaceCharEspeciales(formVars.Form("rec_T3_TP_DESCRIP_ERROR")))
                                myBoSet.SetString("T3_RETRO_ERROR", myUtilities.ReplaceCharEspeciales(formVars.Form("rec_T3_TP_RETRO_ERROR")))
                            Else
                                myBoSet.SetString("T3_CARACT_ALUMNOS", myUtilities.ReplaceCharEspeciales(formVars.Form("rec_T3_CARACT_ALUMNOS")))
                                myBoSet.SetString("T3_CONTEX_ERROR", myUtilities.ReplaceCharEspeciales(formVars.Form("rec_T3_CONTEX_ERROR")))
                                myBoSet.SetString("T3_DESCRIP_ERROR", myUtilities.ReplaceCharEspeciales(formVars.Form("rec_T3_DESCRIP_ERROR")))
                                myBoSet.SetString("T3_RETRO_ERROR", myUtilities.ReplaceCharEspeciales(formVars.Form("rec_T3_RETRO_ERROR")))
                            End If
                            myBoSet.SetDateTime("FECHA_ACTUALIZACION", myBoSet.GetDBDate)
                            myBoSet.SetString("ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID)

                            ' On success the reply carries the row index, ID_T3 and the new
                            ' rowstamp; the client must send that rowstamp on its next save or the
                            ' check above fails.
                            If myBoSet.Save Then
                                'actualiza estado avance 
                                Dim Parametros(0) As BoParameter
                                Parametros(0) = New BoParameter("@ID_EVALUACION", BoType.Int, 32, CStr(HttpContext.Current.Session("IdEvaluacion")))
                                myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_T3", Parametros)

                                MyError = ""
                                Salida = "{""d"":{""__error"":""" & MyError & ""","
                                Salida &= """__rowindex"":""" & myBoSet.CurrRow & ""","
                                Salida &= """__ID_T3"":""" & myBoSet.GetInteger("ID_T3") & ""","
                                RowStamp = Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))
                                Salida &= """ROWSTAMP"":""" & RowStamp & """"
                                Salida &= "}}"
                            Else
                                MyError = myBoSet.ErrorMessage
                                cLog.WriteMessage("Save T3-" & myBoSet.GetString("ID_EVALUACION") & "-" & MyError)

                                ' Error text containing "interbloqueo" after its first character
                                ' is replaced by a retry message; other errors are returned as
                                ' they are.
                                If (MyError.IndexOf("interbloqueo") > 0) Then
                                    Salida = "{""d"":{""__error"":" & Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz") & "}}"
                                Else
                                    Salida = "{""d"":{""__error"":" & Utilities.Serialize(MyError) & "}}"
                                End If
                            End If
                        Else
                            ' A rowstamp mismatch is logged with the row's evaluation id, unlike
                            ' the missing-BOSET case below.
                            cLog.WriteMessage("Save T3-" & myBoSet.GetString("ID_EVALUACION") & "- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                            Salida = "{""d"":{""__error"":" & Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.") & "}}"
                        End If
                    Else
                        cLog.WriteMessage("Save T3- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                        Salida = "{""d"":{""__error"":" & Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.") & "}}"
                    End If
                ' This branch includes "new", which Page_Load can put in boRegistryMode.
                Case Else
                    Salida = "{""d"":{""__error"":" & Utilities.Serialize("Error de interfaz. Modo de registro no válido.") & "}}"
            End Select
        Catch ex As Exception
            ' Exceptions get the same "interbloqueo" mapping as a failed save.
            cLog.WriteMessage("Save T3-" & myBoSet.GetString("ID_EVALUACION") & "-" & ex.Message)

            MyError = ex.Message
            If (MyError.IndexOf("interbloqueo") > 0) Then
                Salida = "{""d"":{""__error"":" & Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz") & "}}"
            Else
                Salida = "{""d"":{""__error"":" & Utilities.Serialize(MyError) & "}}"
            End If
        Finally
            ' The Finally block only releases the helper; the cached BOSET stays in the session
            ' for later saves.
            myUtilities = Nothing
        End Try
        Return Salida

    End Function

End Class
