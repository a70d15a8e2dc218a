Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.Services
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.Data
Imports System.Math
Imports System.Web.UI.HtmlControls
Imports Solex.Base.Comun
Imports Solex.Base.DataAccess
Imports System
Imports System.Reflection
Imports System.Text
Imports Newtonsoft.Json
Imports System.Web.Caching
Imports System.Security.Cryptography
Imports System.IO
Partial Class Login
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filled with six keys (AE, T1 to T5) by validarLogin and stored in Session("TipoAcceso")
    ''' after a successful teacher login. Hashtable.Add throws on a duplicate key, so validarLogin
    ''' can run only once per page instance.
    ''' </summary>
    Dim htTipoAcceso As New Hashtable
    ''' <summary>
    ''' Taken from the TIPO_ACCESO column in validarLogin. It is passed to every CalcularTipoAcceso
    ''' call and copied to Session("TipoAccesoDocente").
    ''' </summary>
    Dim tAD As String = String.Empty
    ''' <summary>
    ''' Set in btnLoginClick, either reused from Session("MySession") or newly created, and stored
    ''' back in the session after a successful Connect.
    ''' </summary>
    Dim myBoSession As BOSession
    ''' <summary>
    ''' Holds the BO_USUARIO row for the logged-in user. btnLoginClick and validarLogin read it on
    ''' the teacher path.
    ''' </summary>
    Dim usuario As BOSET
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The version shown is that of the assembly containing the Inicio type, which may differ
        ' from this page's assembly.
        Dim tipoInicio As Type = GetType(Inicio)
        Dim asmName As New AssemblyName(Assembly.GetAssembly(tipoInicio).FullName)


        ' Runs only on the first GET. Postbacks such as the login click do not repeat the banner
        ' queries or the period assignment.
        If Not Page.IsPostBack Then
            loginVersion.InnerText = "Versión de ensamblado: " & asmName.Version.ToString()
            cargar_periodo_actual()
            cargar_banner()
        End If
    End Sub

    ''' <summary>
    ''' Handles the login button. It normalises the RUT, authenticates through BOSession, then
    ''' splits by profile. Profiles 500 and 501 are redirected straight away. Profile 8 must pass
    ''' validarLogin before its evaluation data is loaded into the session. Any other profile gets
    ''' the bad-credentials message. Every exception ends up in loginLabel as its message text.
    ''' </summary>
    Public Sub btnLoginClick(ByVal sender As Object, ByVal e As EventArgs)
        Try
            If loginUser.Value = "" Then
                loginLabel.InnerText = "Ingresar usuario y contraseña"

                Exit Sub
            End If
            Dim rutSinPuntos As String
            ' The RUT is typed with dots and a dash. Example: "12.345.678-9" becomes "12345678-9",
            ' then "123456789", and Remove drops the last character (the check digit) to give
            ' "12345678" as the login.
            rutSinPuntos = Replace(loginUser.Value, ".", "")

            Dim rutSinGuion = Replace(rutSinPuntos, "-", "")
            Dim myRut As String
            ' If nothing but dots and dashes were typed, the string is empty here and Remove(-1)
            ' throws. The Catch block then shows the exception message.
            myRut = rutSinGuion.Remove(rutSinGuion.Length - 1)
            Dim myUser As String
            myUser = myRut
            Dim sentenciaVal As String = ""
            '
            If Session("MySession") Is Nothing Then
                myBoSession = New BOSession()
            Else
                ' The existing BOSession is reset and reused instead of recreated. The local
                ' reference keeps it alive across the Session.Clear below.
                myBoSession = CType(Session("MySession"), BOSession)
                myBoSession.ResetBoSession
            End If
            ' Wipes every key from a previous login, so stale teacher data such as ID_Docente or
            ' ART_70 cannot leak into this one. The session object is re-added after Connect
            ' succeeds.
            Session.Clear()

            ' Must follow Session.Clear, which removed idPeriodo. validarLogin and the evaluation
            ' query below both concatenate Session("idPeriodo").
            cargar_periodo_actual()

            BOSession.Hostname = Application("hostname")
            myBoSession.LoginPasswordTable = "BO_Usuario"
            myBoSession.Login = myRut
            myBoSession.Password = loginPassword.Value
            ' Continues only when the trimmed login and the trimmed password are both non-empty.
            ' Otherwise the generic bad-credentials text is shown without calling Connect.
            If Len(Trim(myRut)) > 0 And Len(Trim(loginPassword.Value)) Then
                If myBoSession.Connect() Then
                    ' The TimeSpan arguments are days, hours, minutes, seconds and milliseconds,
                    ' so the entry uses the session timeout in minutes. A 20-minute session
                    ' timeout gives a 20-minute sliding expiration.
                    Dim timeout As New TimeSpan(0, 0, HttpContext.Current.Session.Timeout, 0, 0)
                    ' The cache entry is keyed by the numeric RUT and marked NotRemovable.
                    ' Cache.Add leaves an existing entry with the same key in place rather than
                    ' replacing it.
                    HttpContext.Current.Cache.Add(myUser, myUser, Nothing, Cache.NoAbsoluteExpiration, timeout, Caching.CacheItemPriority.NotRemovable, Nothing)

                    Session("user") = myUser

                    Session.Add("MySession", myBoSession)

                    ' This BOSET is kept in the session and used for the optional connection log
                    ' insert just below.
                    Session("Boset_aux") = myBoSession.GetBoset(1, True)

                    If ConfigurationManager.AppSettings.Item("execMode") = "Testing" Then
                        myBoSession.Testing = True
                    Else
                        myBoSession.Testing = False
                    End If


                    ' A LOG_CONEXION row is written only when the log_conexion app setting is
                    ' exactly "S".
                    If (ConfigurationManager.AppSettings.Item("log_conexion") = "S") Then
                        sentenciaVal = "INSERT INTO LOG_CONEXION (ID_USUARIO,ID_SESSION,FECHA_INICIO) VALUES (" & myBoSession.UserID & ",'" & Session.SessionID & "', getdate())"
                        CType(Session("Boset_aux"), BOSET).ExecuteNonQuery(sentenciaVal)
                    End If

                    ' Loads at most one BO_USUARIO row for the authenticated UserID. The profile-8
                    ' branch later reads PRIMER_INGRESO, NOMBRES and APELLIDOS from it.
                    usuario = myBoSession.GetBoset(53, True)
                    usuario.Reset()
                    usuario.PageSize = 1
                    usuario.SearchFilter = "ID_USUARIO = '" & myBoSession.UserID & "' "
                    usuario.ApplyFilter = False
                    usuario.FillBoset(4)
                    Session("ID_Usuario") = usuario.GetInteger("ID_USUARIO")

                    ' Every profile other than 8 leaves through this block. Only 500 and 501 are
                    ' sent on to the requested page, and all others are refused with the
                    ' bad-credentials message.
                    If myBoSession.Profile <> 8 Then
                        Session("Primer_Ingreso") = 0
                        If myBoSession.Profile = 500 Or myBoSession.Profile = 501 Then
                            System.Web.Security.FormsAuthentication.RedirectFromLoginPage(myBoSession.UserName, False)
                        Else
                            loginLabel.InnerText = "Su usuario o contraseña son incorrectos"
                            Exit Sub
                        End If
                        Exit Sub
                    End If

                    ' Teacher path. RUT_DOCENTE has to be in the session before validarLogin runs,
                    ' because rutDocenteNumerico reads it from there.
                    If myBoSession.Profile = 8 Then
                        Session("Primer_Ingreso") = IIf(usuario.GetBoolean("PRIMER_INGRESO") = True, 1, 0)
                        Session("RUT_DOCENTE") = usuario.BOSession.Login
                        ' This is a provisional name built from BO_USUARIO. The evaluation query
                        ' replaces it with the three-part name whenever a row matches.
                        Session("Nombre_Docente") = usuario.GetString("NOMBRES") & " " & usuario.GetString("APELLIDOS")

                        ' validarLogin sets loginLabel itself when it returns False, so this
                        ' method just exits without redirecting.
                        If validarLogin(usuario) Then
                            sentenciaVal = "SELECT D.ID_DOCENTE, D.DV,D.NOMBRES,D.APELLIDO_PATERNO,D.APELLIDO_MATERNO, E.ID_EVALUACION, P.ANO, CodNivel=B.CODIGO, Nivel=B.NOMBRE, CodSubSector=C.CODIGO, Subsector=C.NOMBRE, ART_70, E.ID_ESTABLECIMIENTO,E.PRIMER_INGRESO_MOD,EST.ID_COMUNA,DEPENDENCIA = EST.DEPENDENCIA "
                            sentenciaVal = sentenciaVal & " FROM BO_EVALUACION_DOCENTE E, BO_DOCENTE D, BO_PERIODO P, BO_CATEGORIA2 B, BO_CATEGORIA4 C,BO_ESTABLECIMIENTO EST "
                            sentenciaVal = sentenciaVal & "WHERE P.ID_PERIODO = E.ID_PERIODO AND E.ID_DOCENTE = D.ID_DOCENTE AND "
                            sentenciaVal = sentenciaVal & "E.ID_CATEGORIA2 = B.ID_CATEGORIA2 AND E.ID_CATEGORIA4 = C.ID_CATEGORIA4 AND "
                            sentenciaVal = sentenciaVal & "E.ID_ESTABLECIMIENTO = EST.ID_ESTABLECIMIENTO AND "
                            ' The period and the RUT are concatenated into the text.
                            ' rutDocenteNumerico throws FormatException for a non-numeric RUT, and
                            ' the Catch block shows that message.
                            sentenciaVal = sentenciaVal & "E.ID_PERIODO = " & Session("idPeriodo") & " AND D.RUT =" & rutDocenteNumerico()


                            Dim datosEval As SqlDataReader = usuario.ExecuteReader(sentenciaVal)

                            ' If several evaluation rows match, the last one read wins. If none
                            ' match, es_docente and the other keys stay unset while the redirect
                            ' still happens.
                            While datosEval.Read()
                                Session("Nombre_Docente") = datosEval("NOMBRES") & " " & datosEval("APELLIDO_PATERNO") & " " & datosEval("APELLIDO_MATERNO")
                                Session("es_docente") = True
                                Session("ID_Docente") = datosEval("ID_DOCENTE")
                                Session("IdEvaluacion") = datosEval("ID_EVALUACION")
                                Session("AnoPeriodo") = datosEval("ANO")
                                Session("CodNivel") = datosEval("CodNivel")
                                Session("Nivel") = datosEval("Nivel")
                                Session("CodSubSector") = datosEval("CodSubSector")
                                Session("Subsector") = datosEval("Subsector")
                                Session("Rut_DV") = datosEval("DV")
                                Session("ART_70") = datosEval("ART_70").ToString
                                Session("Id_Establecimiento") = datosEval("ID_ESTABLECIMIENTO")
                                Session("Id_Comuna") = datosEval("ID_COMUNA")
                                Session("Dependencia") = datosEval("DEPENDENCIA")
                                ' Stored as 1 or 0 rather than a Boolean, the same convention as
                                ' Primer_Ingreso.
                                Session("Primer_Ingreso_Mod") = IIf(CBool(datosEval("PRIMER_INGRESO_MOD")), 1, 0)
                            End While
                            ' The reader is closed before the redirect so the BOSET's connection
                            ' is free for later use.
                            datosEval.Close()
                            datosEval = Nothing
                            '
                            Session("TipoAcceso") = htTipoAcceso
                            '
                            Session("TipoAccesoDocente") = tAD

                            ' By this point htTipoAcceso and tAD have been filled by validarLogin,
                            ' which is why they are copied to the session only after it returned
                            ' True.
                            Session("Fecha_Alerta") = ""

                            System.Web.Security.FormsAuthentication.RedirectFromLoginPage(myBoSession.UserName, False)
                        End If
                        Exit Sub

                    End If

                Else
                    ' Connect failed. BOSession supplies the text shown to the user.
                    loginLabel.InnerText = myBoSession.ErrorMessage
                End If

            Else
                loginLabel.InnerText = "Su usuario o contraseña son incorrectos"
            End If
        Catch ex As Exception

            ' Covers failures at any step, including RUT parsing, database errors and date parsing
            ' in validarLogin, by showing the raw exception message.
            loginLabel.InnerText = ex.Message
            Exit Sub
        End Try


    End Sub

    ''' <summary>
    ''' Decides whether a teacher may enter for the current period, and sets session flags that
    ''' later pages read. It reads the evaluation state and access type, fills all six access keys
    ''' with "E", then compares the database date with dates stored in bo_parametros. Date-window
    ''' refusals are checked before the state-code refusals (2001, 2002, 2008), so a date message
    ''' takes priority. Session values set before a refusal remain until the next login clears them.
    ''' </summary>
    Function validarLogin(ByVal myBoSet As BOSET) As Boolean

        Dim t_ae, t_pf As DateTime
        Dim cerrar_autoevaluacion, cerrar_portafolio, cerrar_session, fecha_iniciosession, Fecha_InicioAut, Fecha_CierreAut As DateTime
        Dim estadoEval As String = String.Empty
        Dim strSQL As String = String.Empty
        Dim autUsoDatos As Integer = 0
        Dim fechaAutUsoDatos As String = String.Empty

        ' Uses the same period and RUT filter as the evaluation query in btnLoginClick. When no
        ' row matches, estadoEval stays empty and the final Else treats the login as bad
        ' credentials.
        strSQL = ("select e.ID_ESTADO, d.TIPO_ACCESO, e.AUTORIZA_USO_DATOS,e.FECHA_AUTORIZA_USO_DATOS from BO_EVALUACION_DOCENTE e, BO_DOCENTE d  where e.ID_PERIODO =  " & Session("idPeriodo") & "and e.ID_DOCENTE = d.ID_DOCENTE " & "and d.RUT = " & rutDocenteNumerico())

        Dim rstEval As SqlDataReader = myBoSet.ExecuteReader(strSQL)

        ' With several rows, the values of the last row read are kept.
        While rstEval.Read()
            estadoEval = rstEval("ID_ESTADO").ToString()
            tAD = rstEval("TIPO_ACCESO").ToString()
            ' CInt throws on a NULL AUTORIZA_USO_DATOS, and the caller's Catch then shows the
            ' message.
            autUsoDatos = CInt(rstEval("AUTORIZA_USO_DATOS"))
            fechaAutUsoDatos = rstEval("FECHA_AUTORIZA_USO_DATOS").ToString()
        End While

        rstEval.Close()

        ' Every key starts as "E". CalcularTipoAcceso then gets the chance to change individual
        ' keys, depending on which deadlines have passed.
        htTipoAcceso.Add("AE", "E")
        htTipoAcceso.Add("T1", "E")
        htTipoAcceso.Add("T2", "E")
        htTipoAcceso.Add("T3", "E")
        htTipoAcceso.Add("T4", "E")
        htTipoAcceso.Add("T5", "E")

        If estadoEval <> "" Then
            ' The database clock is used, not the web server clock, and only its date part, so
            ' each comparison below works at whole-day resolution.
            Dim DBDate As DateTime = myBoSet.GetDBDate.Date
            ' Each parameter is stored as text in dd/mm/yyyy form (SQL Server style 103),
            ' converted to datetime in the query, and then parsed again here.
            fecha_iniciosession = DateTime.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='FECHA_INICIO_SESION_DOCENTE'"))
            t_ae = DateTime.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='APERTURA_ELABORACION_AE'"))
            t_pf = DateTime.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='APERTURA_ELABORACION_PF'"))
            cerrar_autoevaluacion = DateTime.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='CIERRE_AUTOEVALUACION'"))
            Session("cierre_autoevaluacion") = cerrar_autoevaluacion
            cerrar_portafolio = DateTime.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='CIERRE_PORTAFOLIO'"))
            Session("cierre_portafolio") = cerrar_portafolio
            cerrar_session = DateTime.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='CIERRE_SESSION_DOCENTE'"))
            Fecha_InicioAut = DateTime.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='APERTURA_AUTORIZACION'"))
            Fecha_CierreAut = DateTime.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='CIERRE_AUTORIZACION'"))
            ' These repeat the AE and PF opening-date queries above so later pages can read the
            ' dates from the session.
            Session("fecha_InicioAE") = DateTime.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='APERTURA_ELABORACION_AE'"))
            Session("fecha_InicioPF") = DateTime.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='APERTURA_ELABORACION_PF'"))
            Session("MostrarBotonCopia") = myBoSet.ExecuteScalar("select valor from bo_parametros where parametro='MUESTRA_INFORME_COPIA'")
            Session("MostrarBotonCopiaPSAD") = myBoSet.ExecuteScalar("select valor from bo_parametros where parametro='MUESTRA_INFORME_COPIAPSAD'")
            Session("idEstado") = estadoEval
            ' Produces three parts from the format "dd MMMMM yyyy": day, full month name and year.
            ' The messages below use them as separate words.
            Dim fechaiSessionFormateada() As String = Split(fecha_iniciosession.ToString("dd MMMMM yyyy"), " ")
            ' Before the session opening date, teachers are refused. The message names the year
            ' part minus one as the finished process and the year itself as the coming one. For
            ' example, a year part of N produces N-1 and N.
            If DBDate < fecha_iniciosession Then
                loginLabel.InnerText = "Estimado/a docente, el período de elaboración del Portafolio " & (CDbl(fechaiSessionFormateada(2)) - 1).ToString() & " ha finalizado. A partir del " _
                                & fechaiSessionFormateada(0) & " de " & fechaiSessionFormateada(1) _
                                    & " podrá ingresar a validar su usuario para la elaboración del Portafolio " & fechaiSessionFormateada(2).ToString() & "."

                Return False
            Else
                ' After the session closing date, only teachers with a non-blank access type get
                ' in, and all six keys are recalculated. Teachers with a blank access type are
                ' refused.
                If DBDate > cerrar_session Then '
                    If String.IsNullOrWhiteSpace(tAD) Then
                        loginLabel.InnerText = "Estimado/a docente, el período " & fechaiSessionFormateada(2).ToString() & " de elaboración del Portafolio ha finalizado."
                        Return False
                    Else
                        ' The second number is the position passed for each key, from 0 for AE up
                        ' to 5 for T5.
                        CalcularTipoAcceso(htTipoAcceso, tAD, "AE", 0)
                        CalcularTipoAcceso(htTipoAcceso, tAD, "T1", 1)
                        CalcularTipoAcceso(htTipoAcceso, tAD, "T2", 2)
                        CalcularTipoAcceso(htTipoAcceso, tAD, "T3", 3)
                        CalcularTipoAcceso(htTipoAcceso, tAD, "T4", 4)
                        CalcularTipoAcceso(htTipoAcceso, tAD, "T5", 5)
                    End If
                Else
                    'Ingreso a Enviar formulario AE
                    If DBDate > cerrar_autoevaluacion Then
                        ' Once the self-evaluation deadline has passed, only the AE key is
                        ' recalculated.
                        CalcularTipoAcceso(htTipoAcceso, tAD, "AE", 0)
                    End If

                    ' The authorization form is offered only when no authorization is recorded
                    ' (flag 0 and an empty date) and the database date lies inside the inclusive
                    ' authorization window. In every other case the flag is 0.
                    If autUsoDatos = 0 And fechaAutUsoDatos = "" Then
                        If DBDate >= Fecha_InicioAut And DBDate <= Fecha_CierreAut Then
                            Session("MostrarFormAutorizacion") = 1
                        Else
                            Session("MostrarFormAutorizacion") = 0
                        End If
                    Else
                        Session("MostrarFormAutorizacion") = 0
                    End If

                    'Mostrar boton de formularios
                    If DBDate >= t_pf And DBDate <= cerrar_portafolio Then
                        ' The form button is shown from the portfolio opening date through the
                        ' portfolio closing date, with both ends inclusive.
                        Session("MostarBotonFormulario") = 1
                    Else
                        Session("MostarBotonFormulario") = 0
                    End If


                    ' Reset to 0 first, so the flag is always present in the session. It becomes 1
                    ' only after the portfolio closing date, when T1 to T5 are recalculated.
                    Session("MostrarAlertaCierrePortafolio") = 0
                    If DBDate > cerrar_portafolio Then
                        Session("MostrarAlertaCierrePortafolio") = 1

                        CalcularTipoAcceso(htTipoAcceso, tAD, "T1", 1)
                        CalcularTipoAcceso(htTipoAcceso, tAD, "T2", 2)
                        CalcularTipoAcceso(htTipoAcceso, tAD, "T3", 3)
                        CalcularTipoAcceso(htTipoAcceso, tAD, "T4", 4)
                        CalcularTipoAcceso(htTipoAcceso, tAD, "T5", 5)
                    End If


                End If
            End If

            ' These state codes are checked only after the date logic has already run, so the
            ' session flags above are set even for teachers refused here.
            If estadoEval = "2001" Then
                loginLabel.InnerText = "Estimado/a docente, Su evaluación docente de este año ha sido suspendida."
                Return False
            End If
            If estadoEval = "2002" Then
                loginLabel.InnerText = "Estimado/a docente, Usted ha sido eximido de la Evaluación Docente de este año."
                Return False
            End If

            If estadoEval = "2008" Then
                loginLabel.InnerText = "Estimado/a docente,Su inscripción en la Evaluación Docente de este año no se encuentra vigente."
                Return False
            End If
        Else
            loginLabel.InnerText = "Su usuario o contraseña son incorrectos."
            Return False
        End If
        Return True
    End Function
    'FUNCION QUE CARGA EN UNA VARIABLE DE SESSION EL IDENTIFICADOR DEL PERIODO ACTUAL.
    Private Sub cargar_periodo_actual()
        ' Fixed period identifier read by btnLoginClick, validarLogin and RecuperarClave. Those
        ' methods concatenate it into SQL, so it must stay numeric.
        Session("idPeriodo") = 16
    End Sub

    ''' <summary>
    ''' Round-trips the session RUT through Long with the invariant culture. The result is always
    ''' plain digits, with no sign or separators. For example, "012345678" becomes "12345678", and
    ''' non-numeric text throws FormatException.
    ''' </summary>
    Private Function rutDocenteNumerico() As String
        Return Long.Parse(CStr(Session("RUT_DOCENTE")), Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Fills the two login-page banners from FO_BANNER rows for profile 8 (SEQ 1 and SEQ 4). When a
    ''' query returns no content, the matching table row is hidden.
    ''' </summary>
    Private Sub cargar_banner()
        Dim conn As New SqlConnection(ConfigurationManager.AppSettings("Hostname"))
        Dim query As String
        Dim msgBanner, msgBanner2 As String
        Dim cmd As SqlCommand
        msgBanner = String.Empty
        msgBanner2 = String.Empty

        query = ""

        Try
            query = "SELECT CONTENIDO FROM FO_BANNER WHERE ID_PERFIL = 8 AND ACTIVO = 1 AND SEQ = 1"
            cmd = New SqlCommand(query, conn)
            cmd.CommandType = Data.CommandType.Text
            conn.Open()
            ' ExecuteScalar returns Nothing when no row matches. VB string comparison treats
            ' Nothing as equal to "", so the check below hides the row.
            msgBanner = cmd.ExecuteScalar
            conn.Close()


            query = "SELECT CONTENIDO FROM FO_BANNER WHERE ID_PERFIL = 8 AND ACTIVO = 1 AND SEQ = 4"
            cmd = New SqlCommand(query, conn)
            cmd.CommandType = Data.CommandType.Text
            ' The same connection is reopened for the second query, because it was closed right
            ' after the first one.
            conn.Open()
            msgBanner2 = cmd.ExecuteScalar
            conn.Close()


            If msgBanner <> "" Then
                banner_login.InnerHtml = msgBanner
            Else
                tr_banner.Visible = False
            End If

            If msgBanner2 <> "" Then
                banner_cllamados.InnerHtml = msgBanner2
            Else
                tr_banner2.Visible = False
            End If

        Catch ex As Exception

        Finally

            cmd = Nothing
            ' Close is called again here even on the success path. Calling Close on a connection
            ' that is already closed is allowed.
            conn.Close()
            conn = Nothing

        End Try

    End Sub


    ''' <summary>
    ''' Page method that handles a password-recovery request for a RUT and always returns hand-built
    ''' JSON text shaped {"d":{"__error":...,"__message":...}}. A non-empty __error means refusal.
    ''' On success __error is empty and __message carries the confirmation text. A request passes
    ''' four checks in order (active user, evaluation in the period, validated user, e-mail present)
    ''' before a recovery e-mail is queued.
    ''' </summary>
    <WebMethod()>
    Public Shared Function RecuperarClave(ByVal user As String) As String


        Dim strUser As String = user
        Dim strPassword As String = String.Empty
        Dim email As String = String.Empty
        Dim nombre As String = String.Empty
        Dim emailModificado As String = String.Empty
        Dim asunto As String = String.Empty
        Dim contenido As String = String.Empty
        Dim idPeriodo As String = String.Empty
        Dim idEvaluacion As String = String.Empty
        Dim ID_DOCENTE As String = String.Empty
        Dim exp_PASSWORD As String = String.Empty
        Dim rstClave, rstEval As SqlDataReader
        Dim script_select As String = String.Empty
        Dim VALIDADO As String = String.Empty
        Dim cmd As SqlClient.SqlCommand

        Dim fechaActual, fechaUltimaRecuperacion As DateTime
        Dim json As String = String.Empty
        Dim idUsuario As String = String.Empty

        ' The connection is opened outside the Try block, so a failure to open propagates to the
        ' caller instead of becoming an __error payload.
        Dim conn As SqlClient.SqlConnection = New SqlClient.SqlConnection(ConfigurationManager.AppSettings("hostname"))
        conn.Open()

        Try
            Dim rutSinPuntos As String
            rutSinPuntos = Replace(user.ToString, ".", "")

            Dim rutSinGuion = Replace(rutSinPuntos, "-", "")
            ' Same normalisation as the login: dots, the dash and the check digit are removed. For
            ' example, "12.345.678-9" becomes "12345678".
            user = rutSinGuion.Remove(rutSinGuion.Length - 1)

            ' A NULL FECHA_ULT_RESET is replaced with one day before now, which is 1440 minutes.
            ' That clears the 60-minute gate below on a user's first request.
            script_select = "SELECT ID_USUARIO,LOGIN,PASSWORD,EMAIL,NOMBRES + ' ' + APELLIDOS AS NOMBRE, " & _
                "FECHA_ULT_RESET = isnull(FECHA_ULT_RESET,getdate() -1), FECHA_ACTUAL = GETDATE() FROM BO_USUARIO"
            script_select = script_select & " WHERE ID_PERFIL = 8 AND ACTIVO = 1 AND LOGIN = @login"

            cmd = New SqlClient.SqlCommand(script_select, conn)
            cmd.CommandType = Data.CommandType.Text
            cmd.Parameters.AddWithValue("@login", user)


            rstClave = cmd.ExecuteReader

            If rstClave.Read Then
                idUsuario = rstClave("ID_USUARIO").ToString
                strPassword = rstClave("PASSWORD").ToString
                email = rstClave("EMAIL").ToString
                nombre = rstClave("NOMBRE").ToString
                fechaUltimaRecuperacion = rstClave("FECHA_ULT_RESET")
                fechaActual = rstClave("FECHA_ACTUAL")
            Else
                json = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Serialize("El usuario ingresado no se encuentra registrado " & _
                    "en la plataforma Docentemás o ha sido inhabilitado." & "<br />" & _
                    " Si no recuerda su usuario escriba a consultas@portal.example.", StringEscapeHandling.EscapeHtml) & "," & Chr(34) & "__message" & Chr(34)

                json = json & ":" & Chr(34) & Chr(34) & "}" & "}"
                ' Exit Try skips the remaining checks. The Finally block still runs and closes the
                ' connection.
                Exit Try
            End If

            rstClave.Close()

            '' **** BUSQUEDA DE VALIDADO DE USUARIO *** ''
            idPeriodo = HttpContext.Current.Session("idPeriodo")
            ' VALIDADO is 'Sí' only when PRIMER_INGRESO is not 1. The period comes from the
            ' session, which Page_Load sets on the first GET of the page.
            script_select = "SELECT e.ID_EVALUACION AS EVALUACION ,u.ID_USUARIO as USUARIO," & _
                "VALIDADO= CASE WHEN u.PRIMER_INGRESO = 1 THEN 'No' ELSE 'Sí' END " & _
                " FROM BO_USUARIO u,BO_EVALUACION_DOCENTE e, BO_DOCENTE d WHERE u.ID_USUARIO = d.ID_USUARIO " & _
                "AND e.ID_PERIODO = " & idPeriodo & " AND e.ID_DOCENTE = d.ID_DOCENTE AND u.ACTIVO = 1 " & _
                "And d.RUT = @rut"

            cmd = New SqlClient.SqlCommand(script_select, conn)
            cmd.CommandType = Data.CommandType.Text
            ' Reuses the RUT without its check digit, the same value that was matched against
            ' LOGIN above.
            cmd.Parameters.AddWithValue("@rut", user)

            rstEval = cmd.ExecuteReader

            ' With several rows, the last row read wins. If none match, idEvaluacion stays empty
            ' and the request gets the not-enrolled error.
            While rstEval.Read()
                VALIDADO = rstEval("VALIDADO").ToString()
                idEvaluacion = rstEval("EVALUACION").ToString()

            End While

            rstEval.Close()

            ' ****************************************** ''

            If idEvaluacion <> "" Then
                ' Only a user who has been validated and has a registered e-mail gets past this
                ' point.
                If VALIDADO = "Sí" Then


                    If email <> "" Then

                        ' Masks the end of the local part for display. Up to 4 characters: the
                        ' last 2 become "xx". Up to 6: the last 3 become "xxx". Longer: the last 4
                        ' become "xxxx". For example, "abcdefgh@dominio" is shown as
                        ' "abcdxxxx@dominio".
                        Dim tmp As String() = Split(email, "@")

                        If tmp(0).Length <= 4 Then
                            emailModificado = tmp(0).Substring(0, tmp(0).Length - 2) & "xx"
                        ElseIf tmp(0).Length <= 6 Then
                            emailModificado = tmp(0).Substring(0, tmp(0).Length - 3) & "xxx"
                        Else
                            emailModificado = tmp(0).Substring(0, tmp(0).Length - 4) & "xxxx"
                        End If

                        emailModificado = emailModificado & "@" & tmp(1)

                        ' A new e-mail is queued only if at least 60 minutes have passed since the
                        ' last reset. Otherwise the else branch returns the same success text
                        ' without queuing anything, so the caller cannot tell the two cases apart.
                        If DateDiff(DateInterval.Minute, fechaUltimaRecuperacion, fechaActual) >= 60 Then

                            script_select = "SELECT ID_DOCENTE,exp_PASSWORD FROM view_BO_DOCENTE WHERE RUT = @rut"
                            cmd = New SqlClient.SqlCommand(script_select, conn)
                            cmd.CommandType = Data.CommandType.Text
                            cmd.Parameters.AddWithValue("@rut", user)
                            ' Reads the teacher id and exp_PASSWORD from the view. GenerarCorreo
                            ' puts both into the recovery link.
                            rstClave = cmd.ExecuteReader
                            While rstClave.Read()
                                ID_DOCENTE = rstClave("ID_DOCENTE").ToString()
                                exp_PASSWORD = rstClave("exp_PASSWORD").ToString()
                            End While
                            rstClave.Close()

                            ' asunto and contenido are passed ByRef and filled by GenerarCorreo.
                            ' contenido starts empty, so the body holds only the new text.
                            If GenerarCorreo(asunto, contenido, nombre, ID_DOCENTE, exp_PASSWORD) = True Then

                                ' BeginTransaction is called on the open connection and attached
                                ' to the command before the insert, then committed just after it.
                                cmd.Transaction = conn.BeginTransaction()

                                ' The e-mail is not sent here. A BO_EMAIL row is written with
                                ' PROCESADO 0 and TIPO 2 for later processing.
                                script_select = "INSERT INTO BO_EMAIL (FECHA_ENVIO,DESTINO,CC,ASUNTO,CONTENIDO,PROCESADO,OBSERVACION,TIPO) "
                                script_select = script_select & " VALUES (GETDATE(),@destino,'',@asunto,@contenido,0,'',2)"
                                cmd.CommandText = script_select
                                ' Needed because the command still carries the @rut parameter from
                                ' the previous query.
                                cmd.Parameters.Clear()
                                cmd.Parameters.AddWithValue("@destino", email)
                                cmd.Parameters.AddWithValue("@asunto", asunto)
                                cmd.Parameters.AddWithValue("@contenido", contenido)
                                cmd.ExecuteNonQuery()

                                cmd.Transaction.Commit()


                                ' Success payload: __error is empty, and __message holds the
                                ' masked address so the user can recognise it.
                                json = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Chr(34) & Chr(34) & ","
                                json = json & Chr(34) & "__message" & Chr(34) & ":" & Serialize("Se le ha enviado un link de recuperación de " & _
                                                                                                "contraseña a su correo electrónico registrado:" & _
                                                                                                "<br /><b style='margin-left: 22px;'>" & emailModificado & "</b>" & _
                                                                                                "<br /> Si no recibe el correo en 10 minutos, revise la carpeta de " & _
                                                                                                "correos no deseados de su cuenta.", StringEscapeHandling.EscapeHtml) & "}" & "}"
                            Else
                                cmd.Transaction.Rollback()

                                json = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Serialize("Ha ocurrido un error en la generación del correo." & _
                                    "<br />" & _
                                    " Por favor, escríbanos a consultas@portal.example", StringEscapeHandling.EscapeHtml) & "," & Chr(34) & "__message" & Chr(34)
                                json = json & ":" & Chr(34) & Chr(34) & "}" & "}"

                            End If

                        Else

                            json = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Chr(34) & Chr(34) & ","
                            json = json & Chr(34) & "__message" & Chr(34) & ":" & Serialize("Se le ha enviado un link de recuperación de " & _
                                                                                                "contraseña a su correo electrónico registrado:" & _
                                                                                                "<br /><b style='margin-left: 22px;'>" & emailModificado & "</b>" & _
                                                                                                "<br /> Si no recibe el correo en 10 minutos, revise la carpeta de " & _
                                                                                                "correos no deseados de su cuenta.", StringEscapeHandling.EscapeHtml) & "}" & "}"
                        End If
                    Else

                        json = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Serialize("Ud. no cuenta con una dirección de correo electrónico registrada para recuperar la " & _
                            "contraseña." & "<br />" & _
                            " Por favor, escríbanos a consultas@portal.example", StringEscapeHandling.EscapeHtml) & "," & Chr(34) & "__message" & Chr(34)
                        json = json & ":" & Chr(34) & Chr(34) & "}" & "}"
                    End If
                Else
                    json = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Serialize("Estimado/a Docente, no es posible recuperar su " & _
                        "contraseña ya que aún no se " & _
                        " ha validado su usuario.", StringEscapeHandling.EscapeHtml) & "," & Chr(34) & "__message" & Chr(34)
                    json = json & ":" & Chr(34) & Chr(34) & "}" & "}"

                End If
            Else
                json = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Serialize("El Rut que usted ha ingresado no se encuentra " & _
                        "inscrito en el proceso de elaboración del Portafolio 2019.", StringEscapeHandling.EscapeHtml) & "," & Chr(34) & "__message" & Chr(34)
                json = json & ":" & Chr(34) & Chr(34) & "}" & "}"

            End If

        Catch ex As Exception
            ' Any exception becomes an __error payload with its message. Serialize is called with
            ' EscapeHtml here, as in every other payload.
            json = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "," & Chr(34) & "__message" & Chr(34)
            json = json & ":" & Chr(34) & Chr(34) & "}" & "}"
        Finally
            ' The Finally block closes the connection on every path, including the early Exit Try.
            cmd = Nothing
            conn.Close()
            conn = Nothing

        End Try

        Return json
    End Function


    ''' <summary>
    ''' Builds the subject and HTML body of the recovery e-mail. The link points to
    ''' cambiarcontrasena.aspx under the urlSitio setting and carries the teacher id as aux and the
    ''' adjusted ant_pass as ap. It returns True unconditionally.
    ''' </summary>
    Public Shared Function GenerarCorreo(ByRef asunto As String, ByRef contenido As String, ByVal nombre As String, ByVal iddocente As String, ByVal ant_pass As String) As Boolean
        Dim path As String = ConfigurationManager.AppSettings("urlSitio")
        ' In a query string "+" is decoded as a space, so every "+" is replaced with "*" before
        ' the value goes into the link.
        ant_pass = ant_pass.Replace("+", "*")


        asunto = "Recuperación de contraseña de la Plataforma Docentemás"

        contenido = contenido & "<p style=""font-size: 10pt; font-family: Arial;"">Estimado/a " & nombre & ":</p>"

        contenido = contenido & "<p style=""font-size: 10pt; font-family: Arial;"">De acuerdo a nuestros registros ha solicitado recuperar la contraseña de acceso " & _
                                "a la Plataforma Docente, por lo que debe ingresar al siguiente link e ingresar una nueva contraseña:</p>"


        contenido = contenido & "<table width=""60%"">"
        ' path is concatenated directly with the page name, so the urlSitio setting must end with
        ' a slash.
        contenido = contenido & "<tr>" & "<td style=""font-size: 10pt; font-family: Arial;"">" & "<b>Pinche <a href=""" & path & "cambiarcontrasena.aspx?aux=" & iddocente & "&ap=" & ant_pass & """> aquí </a> para cambiar su contraseña.</b></td>" & "</tr>"
        contenido = contenido & "</table>"

        contenido = contenido & "<p style=""font-size: 10pt; font-family: Arial;"">Si usted <u>no ha solicitado</u> recuperar su contraseña, ignore este correo. " & _
                                "Si tiene dudas puede comunicarse con nosotros a través de la sección de consultas del sitio web www.portal.example.</a></p>"

        contenido = contenido & "<p style=""font-size: 10pt; font-family: Arial;"">Le saluda atentamente,</p>"
        contenido = contenido & "<p style=""font-size: 10pt; font-family: Arial;"">Proyecto Docentemás</p>"

        Return True

    End Function

    ''' <summary>
    ''' Page method that tells the client whether password recovery is open right now. An empty
    ''' __error means it is open. Otherwise __error holds a refusal text or an exception message.
    ''' </summary>
    <WebMethod()>
    Public Shared Function fnValidarFechaRecuperarPass() As String

        Dim strRetorno As String = String.Empty
        Dim fecha_inicio_sesion, fecha_apertura_autoevaluacion, fecha_apertura_portafolio, fecha_cierre_sesion, fecha_actual As Date
        Dim conn As SqlClient.SqlConnection
        Dim strSQL As String = String.Empty
        Dim cmd As SqlClient.SqlCommand

        Try

            conn = New SqlClient.SqlConnection(ConfigurationManager.AppSettings("hostname"))
            conn.Open()

            strSQL = "select convert(datetime, valor, 103) from bo_parametros where parametro = 'CIERRE_SESSION_DOCENTE'"
            cmd = New SqlClient.SqlCommand(strSQL, conn)
            cmd.CommandType = Data.CommandType.Text
            ' If a parameter row is missing, ExecuteScalar returns Nothing, which converts to the
            ' minimum Date. For the closing date, that means every current date counts as after
            ' closing.
            fecha_cierre_sesion = cmd.ExecuteScalar

            strSQL = "select convert(datetime, valor, 103) from bo_parametros where parametro = 'FECHA_INICIO_SESION_DOCENTE'"

            cmd = New SqlClient.SqlCommand(strSQL, conn)
            cmd.CommandType = Data.CommandType.Text
            fecha_inicio_sesion = cmd.ExecuteScalar

            strSQL = "select convert(datetime, valor, 103) from bo_parametros where parametro = 'APERTURA_ELABORACION_AE'"
            cmd = New SqlClient.SqlCommand(strSQL, conn)
            cmd.CommandType = Data.CommandType.Text
            fecha_apertura_autoevaluacion = cmd.ExecuteScalar


            strSQL = "select convert(datetime, valor, 103) from bo_parametros where parametro = 'APERTURA_ELABORACION_PF'"
            cmd = New SqlClient.SqlCommand(strSQL, conn)
            cmd.CommandType = Data.CommandType.Text
            fecha_apertura_portafolio = cmd.ExecuteScalar

            conn.Close()

            ' Formatting and converting back drops the time of day, using the web server clock. On
            ' the closing day, fecha_actual is midnight and is not greater than a closing date
            ' stored without a time, so recovery stays open for that whole day.
            fecha_actual = Date.Now.ToString("yyyy/MM/dd")

            Dim tmp As String()

            If fecha_actual < fecha_inicio_sesion Then
                ' Day and full month name of the opening date, split on the space for the message.
                tmp = Split(fecha_inicio_sesion.ToString("dd MMMMM"), " ")
                strRetorno = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Serialize("Estimado/a docente, el período de elaboración del Portafolio 2018 ha finalizado. A partir del " _
                                & tmp(0) & " de " & tmp(1) _
                                    & " podrá ingresar a validar su usuario para la elaboración del Portafolio 2019.", StringEscapeHandling.EscapeHtml) & "}" & "}"

            Else

                ' Anything after the session closing date is refused. Any date between the opening
                ' and closing dates, inclusive, returns an empty __error.
                If fecha_actual > fecha_cierre_sesion Then
                    strRetorno = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Serialize("La Plataforma se ha desactivado por término " & _
                        "del proceso 2019.", StringEscapeHandling.EscapeHtml) & "}" & "}"
                Else
                    strRetorno = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Chr(34) & Chr(34) & "}" & "}"
                End If

            End If

        Catch ex As Exception
            strRetorno = "{" & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" & Chr(34) & ":" & Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}" & "}"
        Finally
            cmd = Nothing
            ' conn stays Nothing if the constructor threw, hence the check before Close.
            If conn IsNot Nothing Then conn.Close()
            conn = Nothing

        End Try

        Return strRetorno
    End Function

End Class
