' Serves a self-evaluation form backed by the PD_AE table. On first load, the page gets a data set
' that lives for the whole session, stored under a key built from Aplicacion_Id. It works out the
' user's access code for "AE" from the profile and a closing date, and copies the current
' evaluation's row into hidden fields and radio buttons, creating the row if it does not exist.
' The shared SaveData method later takes that same data set out of the session, so it relies on
' Page_Load having run earlier in that session. SaveData recomputes access, compares the rowstamp
' sent by the form with the one in memory, writes the answers and returns a JSON string built by
' hand.
Imports System.Web.UI.WebControls
Imports System.Web.Services
Imports Newtonsoft.Json

Imports Solex.Base.DataAccess
Imports Solex.Base.Comun

Public Class Autoevaluacion
    Inherits System.Web.UI.Page

    Private myBoSession As BOSession
    Private myBoSet As BOSET
    Private myBoSetDocumento As BOSET
    ''' <summary>
    ''' Builds the session key "290_Boset" for the shared data set; SaveData declares the same value
    ''' as a constant, so the two must change together.
    ''' </summary>
    Private Aplicacion_Id As Integer = 290
    ''' <summary>
    ''' Set as the current table of the data set before any read or write; SaveData keeps its own
    ''' copy of this name.
    ''' </summary>
    Private TablaMaestra As String = "PD_AE"

    ''' <summary>
    ''' fechaActual holds today's date without a time part, and fechaInicioAE is read from
    ''' bo_parametros on each first load.
    ''' </summary>
    Private fechaActual, fechaInicioAE As DateTime

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Setup runs only on the first request; on postbacks the hidden fields keep whatever
            ' values were posted.
            If Not Page.IsPostBack Then

                myBoSession = CType(Session("MySession"), BOSession)

                ' The data set is created once per session and then reused; later loads only clear
                ' its selected ids before refilling it below.
                If CType(Session(Aplicacion_Id & "_Boset"), BOSET) Is Nothing Then
                    'Create a new BOSET 
                    Session(Aplicacion_Id & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Aplicacion_Id, True)
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyFilter = False
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyTop = False
                Else
                    'Clear previous SelectedIDs
                    CType(Session(Aplicacion_Id & "_Boset"), BOSET).SelectedIDs.Clear()
                End If

                ' Reads back the same object that SaveData will later take from the session.
                myBoSet = System.Web.HttpContext.Current.Session(Aplicacion_Id & "_Boset")

                myBoSet.CurrentTable = TablaMaestra
                ' The parameter text is converted with SQL Server style 103, which is
                ' day/month/year.
                Me.fechaInicioAE = CDate(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro = 'APERTURA_ELABORACION_AE'"))
                Me.fechaActual = DateTime.Now.Date

                ' Profiles 500 and 501 get fixed codes. For any other profile, the existing "AE"
                ' entry is kept unless today is strictly after the closing date in session; in
                ' that case CalcularTipoAcceso recomputes it from the teacher's access value.
                ' Example: a closing date of the 10th with today the 11th triggers the
                ' recomputation, while today being the 10th does not.
                If myBoSet.BOSession.Profile = 500 Then
                    CType(Session("TipoAcceso"), Hashtable)("AE") = "E"
                ElseIf myBoSet.BOSession.Profile = 501 Then
                    CType(Session("TipoAcceso"), Hashtable)("AE") = "V"
                Else
                    '' El directivo tiene acceso de consulta
                    '' El docente puede editar entre las fechas de apertura y cierre
                    If Me.fechaActual > Session("cierre_autoevaluacion") Then
                        Dim accesoD As String = Session("TipoAccesoDocente")
                        Utilities.CalcularTipoAcceso(CType(Session("TipoAcceso"), Hashtable), accesoD, "AE", 0)
                    End If
                End If

                ' Before the opening date both save buttons are disabled, whatever access code was
                ' computed; SaveData checks only the access code, not this date.
                If Me.fechaActual < Me.fechaInicioAE Then
                    '' Si aún no inicia el proceso de autoevaluación, no se puede registrar nada
                    Me.guardar1.Disabled = True
                    Me.guardar2.Disabled = True
                End If

                'Cargamos los datos si existen
                If CargarRegistro() Then
                    boRegistryMode.Value = "update"
                Else
                    boRegistryMode.Value = "new"
                End If

                Me.Cod_Nivel.Value = Session("CodNivel")
                ' The access code is looked up under the table name held in rec_NOMBRE_TABLA
                ' rather than a fixed "AE" key.
                Me.acceso.Value = CType(System.Web.HttpContext.Current.Session("TipoAcceso"), Hashtable)(rec_NOMBRE_TABLA.Value)
            End If


        Catch ex As Exception
            cLog.WriteMessage("Load AE-" & Session("IdEvaluacion") & "-" & ex.Message)
            ErrorMessage.Value = "Error de conexión a Internet."
        End Try


    End Sub

    ''' <summary>
    ''' Filters the session data set to the current evaluation, inserts a row if none exists, then
    ''' copies that row into the page fields. Returns True when a row is available, which the caller
    ''' turns into "update" mode.
    ''' </summary>
    Public Function CargarRegistro() As Boolean
        Dim OpcionSN As String = String.Empty

        rec_ID_EVALUACION.Value = Session("IdEvaluacion")
        rec_ID_PERIODO.Value = Session("idPeriodo")
        rec_RUT_DOCENTE.Value = Session("RUT_DOCENTE")

        myBoSet.SearchFilter = ""

        ' The filter is built by joining the session evaluation id straight into the filter text.
        myBoSet.SearchFilter = "ID_EVALUACION = " & Session("IdEvaluacion")

        myBoSet.FillBoset(4)

        ' Si no existe lo creamos

        If myBoSet.RowCount = 0 Then

            Dim row As DataRow = myBoSet.NewRow()

            myBoSet.SetNewRow(row, "ID_EVALUACION", Session("IdEvaluacion"))
            myBoSet.SetNewRow(row, "ES_DOCENTE", Session("es_docente"))
            myBoSet.SetNewRow(row, "FECHA_CREACION", myBoSet.GetDBDate())
            myBoSet.SetNewRow(row, "FECHA_ACTUALIZACION", myBoSet.GetDBDate())
            myBoSet.SetNewRow(row, "ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID)

            If myBoSet.AddRowToDataset(row, ARTD.Ninguna, Nothing) Then
                ' The two progress procedures run with the evaluation id only after a successful
                ' save; if the save fails, the pending row is discarded.
                If myBoSet.Save(1, True, Nothing) Then
                    Dim mySqlParams(0) As BoParameter
                    mySqlParams(0) = New BoParameter("@ID_EVALUACION", BoType.CODE, 32, Session("IdEvaluacion"))
                    myBoSet.ExecuteSp("PD_INS_ESTADO_AVANCE", mySqlParams)


                    ' The same one-element parameter array serves both procedure calls.
                    myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_AE", mySqlParams)
                Else
                    myBoSet.RejectChanges()
                End If
            End If
        End If

        If myBoSet.RowCount > 0 Then

            ' Each answer column maps onto a hidden field with a _T suffix, and SaveData reads
            ' them back under the same names.
            rec_AE_P1_T.Value = myBoSet.GetString("AE_P1")
            rec_AE_P2_T.Value = myBoSet.GetString("AE_P2")
            rec_AE_P3_T.Value = myBoSet.GetString("AE_P3")
            rec_AE_P4_T.Value = myBoSet.GetString("AE_P4")
            rec_AE_P5_T.Value = myBoSet.GetString("AE_P5")
            rec_AE_P6_T.Value = myBoSet.GetString("AE_P6")
            rec_AE_P7_T.Value = myBoSet.GetString("AE_P7")
            rec_AE_P8_T.Value = myBoSet.GetString("AE_P8")
            rec_AE_P9_T.Value = myBoSet.GetString("AE_P9")
            rec_AE_P10_T.Value = myBoSet.GetString("AE_P10")
            rec_AE_P11_T.Value = myBoSet.GetString("AE_P11")
            rec_AE_P12_T.Value = myBoSet.GetString("AE_P12")
            rec_AE_FUND_APORTE.Value = myBoSet.GetString("AE_FUND_APORTE")
            rec_AE_FUND_CONS_CONTEXT.Value = myBoSet.GetString("AE_FUND_CONS_CONTEXT")

            rec_ID_TABLA.Value = myBoSet.GetInteger("ID_AE")

            'Load the Hidden 
            OpcionSN = myBoSet.GetString("AE_OPCION_DP").ToString
            If OpcionSN = "S" Then
                radio_si.Checked = True
                radio_no.Checked = False
                OpSN.Value = "S"
            ElseIf OpcionSN = "N" Then
                radio_si.Checked = False
                radio_no.Checked = True
                OpSN.Value = "N"
            Else
                radio_si.Checked = False
                radio_no.Checked = False
                OpSN.Value = ""
            End If

            ' The rowstamp is kept in the page as text, and SaveData compares it with the
            ' in-memory row to detect that the session data set was reloaded in the meantime.
            MyRowstamp.Value = Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))

            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Shared page method called from script. It has no page instance, so it reads all state from
    ''' HttpContext session. It returns text shaped as {"d":{...}}, where "__error" is empty on
    ''' success.
    ''' </summary>
    <WebMethod()>
    Public Shared Function SaveData(ByVal mode As String, ByVal formVars() As NameValue) As String

        Dim myBoSet As BOSET
        Dim Json As String
        Dim ErrorMsg As String
        Dim newRowstamp As String = ""
        Dim CodNivel As String = ""
        Dim CodSubsector As String = ""

        ' This instance is used only to call ReplaceCharEspeciales.
        Dim ReplaceSpecialChars As New Utilities
        Dim AEOpcionSN As String = String.Empty
        Dim AEFundAporte As String = String.Empty
        Dim fechaActual As DateTime

        Const Aplicacion_Id As Integer = 290
        Const TablaMaestra As String = "PD_AE"

        Json = String.Empty
        ErrorMsg = String.Empty
        ' Recuperamos el boset desde la session del objeto
        CodNivel = ""
        CodSubsector = ""
        fechaActual = DateTime.Now.Date

        CodNivel = System.Web.HttpContext.Current.Session("CodNivel")
        CodSubsector = System.Web.HttpContext.Current.Session("CodSubsector")

        Try
            myBoSet = System.Web.HttpContext.Current.Session(Aplicacion_Id & "_Boset")

            ' Repeats the access rules from Page_Load, so a save made after the closing date is
            ' judged by the date of the save, not the date the page was opened.
            If CType(System.Web.HttpContext.Current.Session("MySession"), BOSession).Profile = 500 Then
                CType(System.Web.HttpContext.Current.Session("TipoAcceso"), Hashtable)("AE") = "E"
            ElseIf CType(System.Web.HttpContext.Current.Session("MySession"), BOSession).Profile = 501 Then
                CType(System.Web.HttpContext.Current.Session("TipoAcceso"), Hashtable)("AE") = "V"
            Else
                '' El directivo tiene acceso de consulta
                '' El docente puede editar entre las fechas de apertura y cierre
                If fechaActual > System.Web.HttpContext.Current.Session("cierre_autoevaluacion") Then
                    Dim accesoD As String = System.Web.HttpContext.Current.Session("TipoAccesoDocente")
                    Utilities.CalcularTipoAcceso(CType(System.Web.HttpContext.Current.Session("TipoAcceso"), Hashtable), accesoD, "AE", 0)
                End If
            End If

            'Tipo de acceso = "E" -> Habilitado - "V" -> Offline
            If CType(System.Web.HttpContext.Current.Session("TipoAcceso"), Hashtable)("AE") = "E" Then
                Select Case mode
                    Case "update"
                        If Not myBoSet Is Nothing Then

                            myBoSet.CurrentTable = TablaMaestra

                            ' If another tab reloaded the page, the session row carries a
                            ' different rowstamp than this form sent. Example: the form sends "A1"
                            ' while memory holds "B2", StrComp returns nonzero, nothing is
                            ' written, and the expired-session message is returned.
                            If StrComp(Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP")), formVars.Form("MyRowstamp")) = 0 Then
                                myBoSet.SetInteger("ID_EVALUACION", System.Web.HttpContext.Current.Session("IdEvaluacion"))
                                myBoSet.SetBoolean("ES_DOCENTE", System.Web.HttpContext.Current.Session("es_docente"))
                                ' Underscores in the twelve answers are turned into spaces before
                                ' storing, while the two justification texts go through
                                ' ReplaceCharEspeciales instead.
                                myBoSet.SetString("AE_P1", Replace(formVars.Form("rec_AE_P1_T"), "_", " "))
                                myBoSet.SetString("AE_P2", Replace(formVars.Form("rec_AE_P2_T"), "_", " "))
                                myBoSet.SetString("AE_P3", Replace(formVars.Form("rec_AE_P3_T"), "_", " "))
                                myBoSet.SetString("AE_P4", Replace(formVars.Form("rec_AE_P4_T"), "_", " "))
                                myBoSet.SetString("AE_P5", Replace(formVars.Form("rec_AE_P5_T"), "_", " "))
                                myBoSet.SetString("AE_P6", Replace(formVars.Form("rec_AE_P6_T"), "_", " "))
                                myBoSet.SetString("AE_P7", Replace(formVars.Form("rec_AE_P7_T"), "_", " "))
                                myBoSet.SetString("AE_P8", Replace(formVars.Form("rec_AE_P8_T"), "_", " "))
                                myBoSet.SetString("AE_P9", Replace(formVars.Form("rec_AE_P9_T"), "_", " "))
                                myBoSet.SetString("AE_P10", Replace(formVars.Form("rec_AE_P10_T"), "_", " "))
                                myBoSet.SetString("AE_P11", Replace(formVars.Form("rec_AE_P11_T"), "_", " "))
                                myBoSet.SetString("AE_P12", Replace(formVars.Form("rec_AE_P12_T"), "_", " "))

                                'PD_AE.AE_OPCION_DP y PD_AE.AE_FUND_APORTE //Si hay cambios OPCION
                                If formVars.Form("radio_si") = "OpS" Then
                                    AEOpcionSN = "S"
                                    AEFundAporte = ReplaceSpecialChars.ReplaceCharEspeciales(formVars.Form("rec_AE_FUND_APORTE"))
                                ElseIf formVars.Form("radio_no") = "OpN" Then
                                    AEOpcionSN = "N"
                                    AEFundAporte = ""
                                Else
                                    AEOpcionSN = "N"
                                    AEFundAporte = ""
                                End If

                                myBoSet.SetString("AE_OPCION_DP", AEOpcionSN)
                                myBoSet.SetString("AE_FUND_APORTE", AEFundAporte)
                                myBoSet.SetString("AE_FUND_CONS_CONTEXT", ReplaceSpecialChars.ReplaceCharEspeciales(formVars.Form("rec_AE_FUND_CONS_CONTEXT")))

                                myBoSet.SetDateTime("FECHA_ACTUALIZACION", myBoSet.GetDBDate())
                                myBoSet.SetString("ID_USR_ACTUALIZACION", myBoSet.BOSession.UserID)

                                ' On success the progress procedure runs again, and the reply
                                ' carries the row index, ID_AE and the new rowstamp, which the
                                ' client must send on its next save or be refused.
                                If myBoSet.Save(1, True, Nothing) Then
                                    Dim mySqlParams(0) As Solex.Base.DataAccess.BoParameter
                                    mySqlParams(0) = New Solex.Base.DataAccess.BoParameter("@ID_EVALUACION", Solex.Base.DataAccess.BoType.CODE, 32, System.Web.HttpContext.Current.Session("IdEvaluacion"))
                                    myBoSet.ExecuteSp("PD_ACT_ESTADO_AVANCE_AE", mySqlParams)

                                    Json = "{""d"":{""__error"":"""","

                                    Json &= """__rowindex"":" & """" & myBoSet.CurrRow & """" & ","
                                    Json &= """__ID_AE"":" & """" & myBoSet.GetInteger("ID_AE") & """" & ","

                                    newRowstamp = Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP"))
                                    Json &= """ROWSTAMP"":" & """" & newRowstamp & """}}"
                                Else
                                    ErrorMsg = myBoSet.ErrorMessage
                                    cLog.WriteMessage("AE-" & myBoSet.GetString("ID_EVALUACION") & "-" & ErrorMsg)
                                    ' A database message containing "interbloqueo" after its first
                                    ' character is replaced by a generic retry message; other
                                    ' messages are returned HTML-escaped.
                                    If ErrorMsg.IndexOf("interbloqueo") > 0 Then
                                        Json = "{""d"":{""__error"":" & Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz", StringEscapeHandling.EscapeHtml) & "}}"
                                    Else
                                        Json = "{""d"":{""__error"":" & Utilities.Serialize(ErrorMsg, StringEscapeHandling.EscapeHtml) & "}}"
                                    End If
                                End If
                            Else
                                cLog.WriteMessage("Save AE-" & myBoSet.GetString("ID_EVALUACION") & "- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                                Json = "{""d"":{""__error"":" & Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.", StringEscapeHandling.EscapeHtml) & "}}"
                            End If
                        Else
                            cLog.WriteMessage("Save AE-" & System.Web.HttpContext.Current.Session("IdEvaluacion") & "- Esta sesión expiró. Existe una sesión activa en otra pestaña.")
                            Json = "{""d"":{""__error"":" & Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.", StringEscapeHandling.EscapeHtml) & "}}"
                        End If
                    ' Any mode other than "update", including "new", is refused with an interface
                    ' error.
                    Case Else
                        Json = "{""d"":{""__error"":" & Utilities.Serialize("Error de interfaz. Modo de registro no válido.", StringEscapeHandling.EscapeHtml) & "}}"
                End Select
            Else
                Json = "{""d"":{""__error"":" & Utilities.Serialize("", StringEscapeHandling.EscapeHtml) & ","
                Json &= """__datefinal"":" & """N"""
                Json &= "}}"

            End If

        Catch ex As Exception
            ' ID_EVALUACION is read from the data set for the log only when the data set was
            ' found; the same retry-message mapping applies to exception text.
            Dim idEvaluacion As String = ""
            If myBoSet IsNot Nothing Then
                idEvaluacion = myBoSet.GetString("ID_EVALUACION")
            End If
            cLog.WriteMessage("AE-" & idEvaluacion & "-" & ex.Message)
            If ex.Message.IndexOf("interbloqueo") > 0 Then
                Json = "{""d"":{""__error"":" & Utilities.Serialize("Ha Ocurrido un Error. Intente otra véz", StringEscapeHandling.EscapeHtml) & "}}"
            Else
                Json = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"

            End If
        End Try

        Return Json

    End Function


End Class
