Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Solex.Base.DataAccess
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.Web.Security
Imports System.Web.Services
Imports Solex.Base.Comun
Imports System.Reflection
Imports Newtonsoft.Json

''' <summary>
''' Code-behind for the login page. A postback handler checks the credentials, fills session state
''' for two kinds of profile, then redirects. Two shared page methods give client script hand-built
''' JSON strings: one handles password recovery and one checks the dates.
''' </summary>
Public Class LoginP
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These Protected WithEvents fields bind to the markup controls with the same IDs. Every login
    ''' outcome that does not redirect writes its text into loginLabel, and cargar_banner hides the
    ''' two banner rows when they have no content.
    ''' </summary>
    Protected WithEvents frmLogin As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents loginUser As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents loginPassword As System.Web.UI.HtmlControls.HtmlInputPassword
    Protected WithEvents btnLogin As System.Web.UI.HtmlControls.HtmlButton
    Protected WithEvents loginLabel As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tr_banner As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents banner_login As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents tr_banner2 As System.Web.UI.HtmlControls.HtmlTableRow
    Protected WithEvents banner_cllamados As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents loginVersion As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents txtLoginRecupera As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents rut_valido As System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' validarLogin fills this table with the key AE plus T1 to T5, and may rewrite them through
    ''' Utilities.CalcularTipoAcceso. btnLoginClick then stores it in Session("TipoAcceso"). It is
    ''' an instance field, so it starts empty on each request, which the Add calls in validarLogin
    ''' depend on.
    ''' </summary>
    Dim htTipoAcceso As New Hashtable
    ''' <summary>
    ''' Holds TIPO_ACCESO from the last row read in validarLogin. It is copied to
    ''' Session("TipoAccesoDocente") only after validarLogin returns True.
    ''' </summary>
    Dim tAD As String = String.Empty

    ' Elementos BO
    Private myBoSession As BOSession
    ''' <summary>
    ''' Holds the single user row loaded from boset 53 after a successful connect. It is handed to
    ''' validarLogin, whose queries and date reads run through it.
    ''' </summary>
    Private usuario As BOSET

    ''' <summary>
    ''' On the first GET only, this shows the version of the assembly that contains Inicio, sets the
    ''' period and loads the banners. None of this reruns on postback.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim tipoInicio As Type = GetType(Inicio)
        Dim asmName As New AssemblyName(Assembly.GetAssembly(tipoInicio).FullName)
        If Not (Page.IsPostBack) Then
            loginVersion.InnerText = "Versión de ensamblado: " & asmName.Version.ToString()
            cargar_periodo_actual()
            cargar_banner()

        End If
    End Sub

    ''' <summary>
    ''' Click handler for the login button. It normalizes the rut, rebuilds the session, connects,
    ''' and then branches on the profile. A handled rejection leaves its text in loginLabel and the
    ''' user stays on the page; any exception also ends here, with its message shown.
    ''' </summary>
    Public Sub btnLoginClick(ByVal sender As Object, ByVal e As EventArgs)
        Try

            ' Only the user box is checked here; an empty password is rejected by the length test
            ' further down.
            If loginUser.Value = "" Then
                loginLabel.InnerText = "Ingresar usuario y contraseña"
                Exit Sub
            End If

            'Elimina puntos y guiones y el dígito verificador del rut
            Dim rutToParse As String = Replace(loginUser.Value, ".", "")
            rutToParse = Replace(rutToParse, "-", "")
            ' Drops the last character, which is the check digit. For example "12.345.678-9"
            ' becomes "123456789" and then "12345678". An input made only of dots and dashes
            ' leaves an empty string, so Remove(-1) throws and the Catch shows the exception text.
            Dim cad As String = rutToParse.Remove(rutToParse.Length - 1)

            Dim rut As String = cad
            Dim strSqlAux As String = ""

            ' Reuses the BOSession already in the session, resetting it, or creates one. On this
            ' single-line If, the ResetBoSession call after the colon belongs to the Else branch
            ' only.
            If Session.Item("MySession") Is Nothing Then myBoSession = New BOSession _
            Else myBoSession = CType(Session.Item("MySession"), BOSession) : myBoSession.ResetBoSession()

            ' Clearing the session removes MySession and idPeriodo as well. From here the object
            ' lives only in myBoSession until it is added back after a successful connect.
            Session.Clear()

            ' Has to run after Session.Clear, because validarLogin and the docente query both read
            ' Session("idPeriodo").
            cargar_periodo_actual() 'debe estar casi al final

            ' Hostname is set on the BOSession type itself, so the value is shared by every
            ' session, not just this login.
            BOSession.Hostname = Application("hostname")
            myBoSession.LoginPasswordTable = "BO_Usuario"
            myBoSession.Login = cad
            myBoSession.Password = loginPassword.Value

            ' The password length is used as a number. True And a nonzero length stays nonzero, so
            ' the test passes only when both trimmed values are non-empty.
            If Len(Trim(cad)) > 0 And
               Len(Trim(loginPassword.Value)) Then

                ' Connect decides whether the login and password are accepted. When it returns
                ' False, its ErrorMessage is shown at the Else below.
                If myBoSession.Connect() Then
                    ' The cache entry is keyed by the rut and has no absolute expiry. It has a
                    ' sliding expiry equal to the session timeout in minutes: with Timeout = 20 it
                    ' lasts until 20 minutes without access. NotRemovable keeps it from being
                    ' evicted under memory pressure.
                    Dim timeout As New TimeSpan(0, 0, HttpContext.Current.Session.Timeout, 0, 0)
                    HttpContext.Current.Cache.Insert(rut, rut, Nothing, DateTime.MaxValue, timeout, Caching.CacheItemPriority.NotRemovable, Nothing)
                    Session("user") = rut
                    'inserta el BOSession al inicio del inicio de session
                    Session.Add("MySession", myBoSession)
                    ' Boset 1 is kept in the session, and is used right away to write the
                    ' connection log row.
                    Session("Boset_aux") = myBoSession.GetBoset(1, True)

                    'Modo de prueba para la generación de correos a docentes
                    If ConfigurationManager.AppSettings("execMode") = "Testing" Then
                        myBoSession.Testing = True
                    Else
                        myBoSession.Testing = False
                    End If

                    ' Logging is switched on only by the app setting log_conexion = "S". It
                    ' records the user id and the ASP.NET session id.
                    If ConfigurationManager.AppSettings("log_conexion") = "S" Then
                        Dim intentoConexion As String = "INSERT INTO LOG_CONEXION (ID_USUARIO,ID_SESSION,FECHA_INICIO) VALUES (" & myBoSession.UserID & ",'" & Session.SessionID & "', getdate())"
                        CType(Session("Boset_aux"), BOSET).ExecuteNonQuery(intentoConexion)
                    End If

                    ' Loads just one row of boset 53, filtered on the connected user's id.
                    ' GetInteger below reads ID_USUARIO from that row.
                    usuario = myBoSession.GetBoset(53, True)

                    usuario.Reset()
                    usuario.PageSize = 1
                    usuario.SearchFilter = "ID_USUARIO = '" & myBoSession.UserID & "' "
                    usuario.ApplyFilter = False
                    usuario.FillBoset(4)


                    Session("ID_Usuario") = usuario.GetInteger("ID_USUARIO")

                    'Identificación de perfil
                    If myBoSession.Profile <> 8 Then
                        ' Any profile other than 8 gets Primer_Ingreso = 0. Only 500 and 501 are
                        ' redirected; every other such profile sees the incorrect-credentials
                        ' message even though Connect succeeded.
                        Session("Primer_Ingreso") = 0
                        If myBoSession.Profile = 500 Or myBoSession.Profile = 501 Then
                            ' Issues a non-persistent forms-authentication ticket for the user
                            ' name and redirects to the return URL or the default page.
                            FormsAuthentication.RedirectFromLoginPage(myBoSession.UserName, False)
                        Else
                            loginLabel.InnerText = "Su usuario o contraseña son incorrectos"
                        End If
                    ElseIf myBoSession.Profile = 8 Then
                        ' Turns the PRIMER_INGRESO flag into 1 or 0 for the pages that read
                        ' Primer_Ingreso.
                        Session("Primer_Ingreso") = IIf(usuario.GetBoolean("PRIMER_INGRESO") = True, 1, 0)
                        ' This is the rut without its check digit, because Login was set to cad.
                        ' Both the docente query and validarLogin filter on it.
                        Session("RUT_DOCENTE") = usuario.BOSession.Login

                        ' This first name comes from the user table. It is overwritten with the
                        ' docente table's three-part name when the query below returns a row.
                        Session("Nombre_Docente") = usuario.GetString("NOMBRES") + " " + usuario.GetString("APELLIDOS")
                        ' validarLogin reads Session("idPeriodo") and RUT_DOCENTE, so they must be
                        ' set before this call. On False it has already written the reason into
                        ' loginLabel and no redirect happens.
                        If validarLogin(usuario) = True Then


                            'Buscar en la tabla docente el rut ingresado
                            strSqlAux = "SELECT D.ID_DOCENTE, D.DV,D.NOMBRES,D.APELLIDO_PATERNO,D.APELLIDO_MATERNO, E.ID_EVALUACION, P.ANO, CodNivel=B.CODIGO, Nivel=B.NOMBRE, CodSubSector=C.CODIGO, Subsector=C.NOMBRE, ART_70, E.ID_ESTABLECIMIENTO,E.PRIMER_INGRESO_MOD,EST.ID_COMUNA,DEPENDENCIA = EST.DEPENDENCIA "
                            strSqlAux = strSqlAux & " FROM BO_EVALUACION_DOCENTE E, BO_DOCENTE D, BO_PERIODO P, BO_CATEGORIA2 B, BO_CATEGORIA4 C,BO_ESTABLECIMIENTO EST "
                            strSqlAux = strSqlAux & "WHERE P.ID_PERIODO = E.ID_PERIODO AND E.ID_DOCENTE = D.ID_DOCENTE AND "
                            strSqlAux = strSqlAux & "E.ID_CATEGORIA2 = B.ID_CATEGORIA2 AND E.ID_CATEGORIA4 = C.ID_CATEGORIA4 AND "
                            strSqlAux = strSqlAux & "E.ID_ESTABLECIMIENTO = EST.ID_ESTABLECIMIENTO AND "
                            strSqlAux = strSqlAux & "E.ID_PERIODO = " & Session("idPeriodo") & " AND D.RUT =" & Session("RUT_DOCENTE")
                            Dim loginSqlData As SqlDataReader = usuario.ExecuteReader(strSqlAux)
                            ' When several rows match, the last one read wins. When none match,
                            ' keys such as ID_Docente and es_docente are never set, but the
                            ' redirect below still happens.
                            While loginSqlData.Read()
                                Session("Nombre_Docente") = loginSqlData("NOMBRES") & " " & loginSqlData("APELLIDO_PATERNO") & " " & loginSqlData("APELLIDO_MATERNO")
                                Session("es_docente") = True
                                Session("ID_Docente") = loginSqlData("ID_DOCENTE")
                                Session("IdEvaluacion") = loginSqlData("ID_EVALUACION")
                                Session("AnoPeriodo") = loginSqlData("ANO")
                                Session("CodNivel") = loginSqlData("CodNivel")
                                Session("Nivel") = loginSqlData("Nivel")
                                Session("CodSubSector") = loginSqlData("CodSubSector")
                                Session("Subsector") = loginSqlData("Subsector")
                                Session("Rut_DV") = loginSqlData("DV")
                                Session("ART_70") = loginSqlData("ART_70").ToString
                                Session("Id_Establecimiento") = loginSqlData("ID_ESTABLECIMIENTO")
                                Session("Id_Comuna") = loginSqlData("ID_COMUNA")
                                Session("Dependencia") = loginSqlData("DEPENDENCIA")
                                'para validar primer ingreso de modificación de autoevaluación
                                Session("Primer_Ingreso_Mod") = IIf(CBool(loginSqlData("PRIMER_INGRESO_MOD")) = True, 1, 0)
                            End While
                            loginSqlData.Close()
                            loginSqlData = Nothing

                            ' These two values were set by validarLogin on this same page
                            ' instance, so they only hold the computed access types because
                            ' validarLogin ran first in this request.
                            Session("TipoAcceso") = htTipoAcceso
                            Session("TipoAccesoDocente") = tAD
                            Session("Fecha_Alerta") = ""
                            FormsAuthentication.RedirectFromLoginPage(myBoSession.UserName, False)
                        End If
                    End If

                Else
                    ' Shows the reason Connect reported for rejecting the credentials.
                    loginLabel.InnerText = myBoSession.ErrorMessage
                End If

            Else
                ' Reached when the login or the password is empty after trimming.
                loginLabel.InnerText = "Su usuario o contraseña son incorrectos"
            End If
        Catch ex As Exception
            ' Any exception, including a failed parse or cast inside validarLogin, is shown to the
            ' user as its raw message.
            loginLabel.InnerText = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a profile-8 user may enter. The user passes only when an evaluation row
    ''' exists for the rut and period, today is inside the allowed dates, and the state is not one
    ''' of the three blocked codes. Along the way it sets session flags and the access-type table
    ''' that btnLoginClick stores.
    ''' </summary>
    Public Function validarLogin(ByVal myBoSet As BOSET) As Boolean

        Dim fecha_inicio_sesion_docente As Date
        Dim fecha_InicioPortafolio As Date
        Dim fecha_InicioAutoEvaluacion As Date
        Dim cierre_sesion_docente As Date
        Dim fin_elaboracion_ae, fin_elaboracion_pf, fecha_cierre_autorizacion, fecha_apertura_autorizacion As Date
        Dim fecha_auth_uso_datos As String = String.Empty
        Dim auth_uso_datos As Integer = 0
        Dim fecha_actual As Date
        Dim str_sql As String = String.Empty
        Dim idEstado As String = String.Empty

        ' Fetches the evaluation state, the access type and the data-use authorization for this
        ' rut in the current period.
        str_sql = "select e.ID_ESTADO, d.TIPO_ACCESO, e.AUTORIZA_USO_DATOS,e.FECHA_AUTORIZA_USO_DATOS from BO_EVALUACION_DOCENTE e, BO_DOCENTE d  where e.ID_PERIODO =  " & Session("idPeriodo") &
                  "and e.ID_DOCENTE = d.ID_DOCENTE " &
                  "and d.RUT = " & Session("RUT_DOCENTE")

        Dim SqlData As SqlDataReader = myBoSet.ExecuteReader(str_sql)
        ' The last row read wins. With no row, idEstado stays empty and the function ends with the
        ' incorrect-credentials message. A NULL AUTORIZA_USO_DATOS would throw on the Integer
        ' assignment.
        While SqlData.Read()
            idEstado = SqlData.Item("ID_ESTADO").ToString
            tAD = SqlData.Item("TIPO_ACCESO").ToString
            auth_uso_datos = SqlData.Item("AUTORIZA_USO_DATOS")
            fecha_auth_uso_datos = SqlData.Item("FECHA_AUTORIZA_USO_DATOS").ToString
        End While


        SqlData.Close()
        ' Every key starts as "E". Hashtable.Add throws on a key that already exists, so this
        ' block can run only once per page instance.
        htTipoAcceso.Add("AE", "E")
        htTipoAcceso.Add("T1", "E")
        htTipoAcceso.Add("T2", "E")
        htTipoAcceso.Add("T3", "E")
        htTipoAcceso.Add("T4", "E")
        htTipoAcceso.Add("T5", "E")

        'Fin asignación de tipos de acceso siempre vigentes

        If idEstado <> "" Then
            ' Takes today's date from the database with the time removed, so every comparison
            ' below is by whole day against the parameter dates.
            fecha_actual = myBoSet.GetDBDate.Date

            ' Each date is stored as text in bo_parametros and converted by SQL Server with style
            ' 103 (day/month/year). If a parameter row is missing, the scalar is Nothing and
            ' Date.Parse throws.
            fecha_inicio_sesion_docente = Date.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='FECHA_INICIO_SESION_DOCENTE'"))
            fecha_InicioAutoEvaluacion = Date.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='APERTURA_ELABORACION_AE'"))
            fecha_InicioPortafolio = Date.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='APERTURA_ELABORACION_PF'"))
            fin_elaboracion_ae = Date.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='CIERRE_AUTOEVALUACION'"))
            ' The closing dates are kept in the session so other pages can use them without
            ' querying again.
            Session("cierre_autoevaluacion") = fin_elaboracion_ae
            fin_elaboracion_pf = Date.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='CIERRE_PORTAFOLIO'"))
            Session("cierre_portafolio") = fin_elaboracion_pf
            cierre_sesion_docente = Date.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='CIERRE_SESSION_DOCENTE'"))
            fecha_apertura_autorizacion = Date.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='APERTURA_AUTORIZACION'"))
            fecha_cierre_autorizacion = Date.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='CIERRE_AUTORIZACION'"))
            ' These reread the same two opening-date parameters as above and store them for later
            ' pages.
            Session("fecha_InicioAE") = Date.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='APERTURA_ELABORACION_AE'"))
            Session("fecha_InicioPF") = Date.Parse(myBoSet.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro='APERTURA_ELABORACION_PF'"))

            ' Stores the raw valor text of these two parameters, with no conversion.
            Session("MostrarBotonCopia") = myBoSet.ExecuteScalar("select valor from bo_parametros where parametro='MUESTRA_INFORME_COPIA'")
            Session("MostrarBotonCopiaPSAD") = myBoSet.ExecuteScalar("select valor from bo_parametros where parametro='MUESTRA_INFORME_COPIAPSAD'")

            Session("idEstado") = idEstado
            Dim fecha As String()
            ' With this format the split gives the day, the full month name and the year, at
            ' indexes 0, 1 and 2 of fecha.
            fecha = Split(fecha_inicio_sesion_docente.ToString("dd MMMMM yyyy"), " ")
            If fecha_actual < fecha_inicio_sesion_docente Then
                ' Subtracting 1 from the year text relies on late-bound conversion to a number, so
                ' a year Y shows as Y-1 for the period that has ended.
                loginLabel.InnerText = "Estimado/a docente, el período de elaboración del Portafolio " & (fecha(2) - 1).ToString() & " ha finalizado. A partir del " & fecha(0) & " de " & fecha(1) & " podrá ingresar a validar su usuario para la elaboración del Portafolio " & fecha(2).ToString() & "."
                Return False
            ElseIf fecha_actual > cierre_sesion_docente Then
                If String.IsNullOrWhiteSpace(tAD) Then
                    loginLabel.InnerText = "Estimado/a docente, el período " & fecha(2).ToString() & " de elaboración del Portafolio ha finalizado."
                    Return False
                Else
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "AE", 0)
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "T1", 1)
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "T2", 2)
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "T3", 3)
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "T4", 4)
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "T5", 5)
                End If

            Else


                ' Within the open period, only the AE key is recalculated, and only once the
                ' self-evaluation closing date has passed.
                If fecha_actual > fin_elaboracion_ae Then
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "AE", 0)
                End If
                'Acuerdo uso de datos, solo debe mostrarse durante un periodo acotado de fechas
                If auth_uso_datos = 0 And fecha_auth_uso_datos = "" Then
                    If fecha_actual >= fecha_apertura_autorizacion And fecha_actual <= fecha_cierre_autorizacion Then
                        Session("MostrarFormAutorizacion") = 1
                    Else
                        Session("MostrarFormAutorizacion") = 0
                    End If
                Else
                    Session("MostrarFormAutorizacion") = 0
                End If
                'fin acuerdo 

                'Mostrar botón formulario de PSAD
                If fecha_actual >= fecha_InicioPortafolio And fecha_actual <= fin_elaboracion_pf Then
                    Session("MostarBotonFormulario") = 1
                Else
                    Session("MostarBotonFormulario") = 0
                End If
                'fin
                'Mostrar alerta cierre formulario de PSAD
                Session("MostrarAlertaCierrePortafolio") = 0
                ' Once the portfolio closing date has passed, the alert flag is raised and T1 to
                ' T5 are recalculated; AE was already handled above.
                If fecha_actual > fin_elaboracion_pf Then
                    Session("MostrarAlertaCierrePortafolio") = 1
                    'inserta tipos de acceso por defecto
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "T1", 1)
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "T2", 2)
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "T3", 3)
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "T4", 4)
                    Utilities.CalcularTipoAcceso(htTipoAcceso, tAD, "T5", 5)
                End If 'If fecha_actual > fin_elaboracion_pf Then
            End If
            'fin validaciones

            'inicio validaciones para los que no estan con estado de evaluacion activo
            If idEstado = "2001" Then
                loginLabel.InnerText = "Estimado/a docente, Su evaluación docente de este año ha sido suspendida."
                Return False
            ElseIf idEstado = "2002" Then
                loginLabel.InnerText = "Estimado/a docente, Usted ha sido eximido de la Evaluación Docente de este año."
                Return False
            ElseIf idEstado = "2008" Then
                loginLabel.InnerText = "Estimado/a docente,Su inscripción en la Evaluación Docente de este año no se encuentra vigente."
                Return False
            End If

        Else
            ' No evaluation row exists for this rut in the current period.
            loginLabel.InnerText = "Su usuario o contraseña son incorrectos."
            Return False

        End If
        Return True

    End Function

    ''' <summary>
    ''' The period id is fixed in code. It is called on first load and again after Session.Clear,
    ''' because the clear removes it.
    ''' </summary>
    Private Sub cargar_periodo_actual()
        Session("idPeriodo") = 16
    End Sub

    ''' <summary>
    ''' Loads two banner texts for profile 8 (SEQ 1 and SEQ 4) over one connection, opened and
    ''' closed for each query. When a query finds no row, the text is Nothing, which VB compares
    ''' equal to "", so that table row is hidden. A NULL CONTENIDO makes the CType throw, the empty
    ''' Catch swallows it, and the following steps are skipped.
    ''' </summary>
    Private Sub cargar_banner()
        Dim sqlCmd As SqlCommand
        Dim sqlConn As New SqlConnection(ConfigurationManager.AppSettings("Hostname"))
        Dim sqlQuery As String
        Dim contenido_banner As String = String.Empty
        Dim crono_llamados As String = String.Empty

        sqlQuery = String.Empty
        Try

            'obtenemos contenido de banner
            sqlQuery = "SELECT CONTENIDO FROM FO_BANNER WHERE ID_PERFIL = 8 AND ACTIVO = 1 AND SEQ = 1"
            sqlCmd = New SqlCommand(sqlQuery, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlConn.Open()
            contenido_banner = CType(sqlCmd.ExecuteScalar(), String)
            sqlConn.Close()

            'obtenemos contenido de cronograma de llamados
            sqlQuery = "SELECT CONTENIDO FROM FO_BANNER WHERE ID_PERFIL = 8 AND ACTIVO = 1 AND SEQ = 4"
            sqlCmd = New SqlCommand(sqlQuery, sqlConn)
            sqlCmd.CommandType = CommandType.Text
            sqlConn.Open()
            crono_llamados = CType(sqlCmd.ExecuteScalar(), String)
            sqlConn.Close()

            'asignamos contenido del banner
            If contenido_banner <> "" Then
                ' The banner text is inserted as raw HTML, so markup stored in FO_BANNER is
                ' rendered as it is.
                banner_login.InnerHtml = contenido_banner
            Else
                tr_banner.Visible = False
            End If

            'asignamos contenido del cronograma de llamados
            If crono_llamados <> "" Then
                banner_cllamados.InnerHtml = crono_llamados
            Else
                tr_banner2.Visible = False
            End If
        Catch objException As Exception

        Finally
            'Limpia los objetos ADO
            sqlCmd = Nothing
            ' Closing a connection that is already closed has no effect, so this is harmless after
            ' the normal path.
            sqlConn.Close()
            sqlConn = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Page method called from client script with the rut typed by the user. It always returns a
    ''' hand-built JSON string shaped as d.__error and d.__message. An empty __error means success,
    ''' and the text to show is in __message.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function RecuperarClave(ByVal user As String) As String
        Dim myConn As New SqlConnection(ConfigurationManager.AppSettings("hostname"))
        Dim myCMD As SqlCommand
        Dim myResp As String = String.Empty
        Dim strSqlAux As String = String.Empty
        Dim email As String = String.Empty
        Dim idUsuario As String = String.Empty
        Dim nombres As String = String.Empty
        Dim loginSqlData As SqlDataReader
        Dim asunto As String = String.Empty
        Dim contenido As String = String.Empty
        Dim tmp_mail() As String
        Dim cypher_mail As String = String.Empty
        Dim hora_recuperaPass As Date
        Dim fecha_actual As Date
        'rescate del rut del docente
        Dim RutDocente As String = user
        Dim pass As String = String.Empty
        Dim passEX As String = String.Empty
        Dim id_doc As String = String.Empty
        Dim validado As String = String.Empty
        Dim period_actual As String = String.Empty
        Dim idEval As String = String.Empty


        ' The connection is opened outside the Try. If Open fails, the exception reaches the
        ' caller rather than coming back as the JSON error.
        myConn.Open()
        Try

            'Elimina puntos y guiones y el dígito verificador del rut
            Dim _usrToParse As String = Replace(user.ToString(), ".", "")
            Dim usrToParse As String = Replace(_usrToParse, "-", "")
            user = usrToParse.Remove(usrToParse.Length - 1)
            'fin rescate de rut

            strSqlAux = "SELECT ID_USUARIO,LOGIN,PASSWORD,EMAIL,NOMBRES + ' ' + APELLIDOS AS NOMBRE, FECHA_ULT_RESET = isnull(FECHA_ULT_RESET,getdate() -1), FECHA_ACTUAL = GETDATE() FROM BO_USUARIO"
            strSqlAux = strSqlAux & " WHERE ID_PERFIL = 8 AND ACTIVO = 1 AND LOGIN = @login"
            myCMD = New SqlCommand(strSqlAux, myConn)
            myCMD.CommandType = CommandType.Text
            myCMD.Parameters.AddWithValue("@login", user)

            loginSqlData = myCMD.ExecuteReader()

            ' Only the first matching active profile-8 user is used.
            If loginSqlData.Read() Then
                'rescatamos los campos
                idUsuario = loginSqlData("ID_USUARIO").ToString()
                pass = loginSqlData("PASSWORD").ToString()
                email = loginSqlData("EMAIL").ToString()
                nombres = loginSqlData("NOMBRE").ToString()
                hora_recuperaPass = CDate(loginSqlData("FECHA_ULT_RESET"))
                fecha_actual = CDate(loginSqlData("FECHA_ACTUAL"))

            Else
                'devolvemos error de usuario
                myResp = "{""d"":{""__error"":" & Utilities.Serialize("El usuario ingresado no se encuentra registrado en la plataforma Docentemás o ha sido inhabilitado.<br /> Si no recuerda su usuario escriba a consultas@evaluacion.example.", StringEscapeHandling.EscapeHtml) & ","
                myResp = myResp & """__message"":""""}}"
                Exit Try
            End If
            loginSqlData.Close()

            ' The period comes from the caller's session, which the login page's first load sets.
            period_actual = HttpContext.Current.Session("idPeriodo")
            strSqlAux = "SELECT e.ID_EVALUACION AS EVALUACION ,u.ID_USUARIO as USUARIO,VALIDADO= CASE WHEN u.PRIMER_INGRESO = 1 THEN 'No' ELSE 'Sí' END  FROM BO_USUARIO u,BO_EVALUACION_DOCENTE e, BO_DOCENTE d WHERE u.ID_USUARIO = d.ID_USUARIO AND e.ID_PERIODO = " + period_actual + " AND e.ID_DOCENTE = d.ID_DOCENTE AND u.ACTIVO = 1 And d.RUT = @rut"
            myCMD = New SqlCommand(strSqlAux, myConn)
            myCMD.CommandType = CommandType.Text
            myCMD.Parameters.AddWithValue("@rut", user)
            loginSqlData = myCMD.ExecuteReader()
            ' The last row read wins. With no row, idEval stays empty and the not-enrolled message
            ' is returned.
            While loginSqlData.Read()
                validado = loginSqlData("VALIDADO").ToString
                idEval = loginSqlData("EVALUACION").ToString
            End While
            loginSqlData.Close()
            If idEval <> "" Then
                ' VALIDADO is 'Sí' whenever PRIMER_INGRESO is not 1, so only users who have
                ' already validated can recover a password.
                If validado = "Sí" Then
                    'Recuperación de contraseña ,solo para docentes validados
                    'ahora validamos que el usuario tenga email

                    If email <> "" Then
                        'enmascaramos el email
                        tmp_mail = Split(email, "@")

                        ' Masks the end of the part before @: up to 4 characters loses its last 2,
                        ' 5 or 6 characters lose the last 3, and longer ones lose the last 4. For
                        ' example "abcdefgh" becomes "abcdxxxx". A one-character local part, or an
                        ' address with no @, makes this throw, and the exception is returned as
                        ' __error.
                        If tmp_mail(0).Length <= 4 Then
                            cypher_mail = tmp_mail(0).Substring(0, tmp_mail(0).Length - 2) + "xx"
                        ElseIf tmp_mail(0).Length <= 6 Then
                            cypher_mail = tmp_mail(0).Substring(0, tmp_mail(0).Length - 3) + "xxx"
                        Else
                            cypher_mail = tmp_mail(0).Substring(0, tmp_mail(0).Length - 4) + "xxxx"
                        End If
                        cypher_mail = cypher_mail + "@" + tmp_mail(1)

                        'ahora validamos si han transcurrido mas de 60 minutos desde el último cambio de contraseña
                        If DateDiff(DateInterval.Minute, hora_recuperaPass, fecha_actual) >= 60 Then

                            ' The docente id and the exp_PASSWORD value read here become the aux
                            ' and ap parameters of the link in the email.
                            strSqlAux = "SELECT ID_DOCENTE,exp_PASSWORD FROM view_BO_DOCENTE WHERE RUT = @rut"

                            myCMD = New SqlCommand(strSqlAux, myConn)
                            myCMD.CommandType = CommandType.Text
                            myCMD.Parameters.AddWithValue("@rut", user)
                            loginSqlData = myCMD.ExecuteReader()
                            While loginSqlData.Read()
                                id_doc = loginSqlData("ID_DOCENTE").ToString
                                passEX = loginSqlData("exp_PASSWORD").ToString
                            End While
                            loginSqlData.Close()
                            'Si han transcurrido mas de 60 minutos podemos generar el correo

                            If GenerarCorreo(asunto, contenido, nombres, id_doc, passEX) = True Then
                                ' The insert runs inside a transaction begun on this connection
                                ' and committed right after it.
                                myCMD.Transaction = myConn.BeginTransaction()

                                ' Adds a BO_EMAIL row with PROCESADO = 0 and TIPO = 2 that holds
                                ' the recipient, subject and HTML body; this method does not send
                                ' mail itself.
                                strSqlAux = "INSERT INTO BO_EMAIL (FECHA_ENVIO,DESTINO,CC,ASUNTO,CONTENIDO,PROCESADO,OBSERVACION,TIPO) "
                                strSqlAux = strSqlAux & " VALUES (GETDATE(),@destino,'',@asunto,@contenido,0,'',2)"
                                myCMD.CommandText = strSqlAux
                                myCMD.Parameters.AddWithValue("@destino", email)
                                myCMD.Parameters.AddWithValue("@asunto", asunto)
                                myCMD.Parameters.AddWithValue("@contenido", contenido)
                                myCMD.ExecuteNonQuery()
                                myCMD.Transaction.Commit()

                                'devolvemos un ok
                                myResp = "{""d"":{""__error"":"""","
                                myResp = myResp & """__message"":" & Utilities.Serialize("Se le ha enviado un link de recuperación de contraseña a su correo electrónico registrado:<br />" & _
                                                                  "<b style='margin-left: 22px;'>" + cypher_mail + "</b><br /> " & _
                                                                  "Si no recibe el correo en 10 minutos, revise la carpeta de correos no deseados de su cuenta.", StringEscapeHandling.EscapeHtml) & "}}"
                            Else
                                myCMD.Transaction.Rollback()
                                'devolvemos error al generar el correo

                                myResp = "{""d"":{""__error"":" & Utilities.Serialize("Ha ocurrido un error en la generación del correo.<br /> Por favor, escríbanos a consultas@evaluacion.example", StringEscapeHandling.EscapeHtml) & ","
                                myResp = myResp & """__message"":""" & "" & """}}"
                            End If
                        Else
                            'no han transcurrido mas de 60 minutos
                            myResp = "{""d"":{""__error"":""" + "" & ""","
                            myResp = myResp & """__message"":" & Utilities.Serialize("Se le ha enviado un link de recuperación de contraseña a su correo electrónico registrado:<br />" & _
                                                                 "<b style='margin-left: 22px;'>" + cypher_mail + "</b><br /> " & _
                                                                 "Si no recibe el correo en 10 minutos, revise la carpeta de correos no deseados de su cuenta.", StringEscapeHandling.EscapeHtml) & "}}"

                        End If

                    Else
                        'al docente le falta el correo
                        'devolvemos error de correo
                        myResp = "{""d"":{""__error"":" & Utilities.Serialize("Ud. no cuenta con una dirección de correo electrónico registrada para recuperar la contraseña.<br /> Por favor, escríbanos a consultas@evaluacion.example", StringEscapeHandling.EscapeHtml) & ","
                        myResp = myResp & """__message"":""" & "" & """}}"
                    End If
                Else
                    ' usuario no validado
                    myResp = "{""d"":{""__error"":" & Utilities.Serialize("Estimado/a Docente, no es posible recuperar su contraseña ya que aún no se  ha validado su usuario.", StringEscapeHandling.EscapeHtml) & ","
                    myResp = myResp & """__message"":""" & "" & """}}"
                End If

            Else
                ' The rut has no evaluation in the session's period.
                myResp = "{""d"":{""__error"":" & Utilities.Serialize("El Rut que usted ha ingresado no se encuentra inscrito en el proceso de elaboración del Portafolio 2019.", StringEscapeHandling.EscapeHtml) & ","
                myResp = myResp & """__message"":""" & "" & """}}"
            End If


        Catch ex As Exception
            ' Any exception becomes the __error text, and __message stays empty.
            myResp = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & ","
            myResp = myResp & """__message"":""" & "" & """}}"
        Finally
            myCMD = Nothing
            ' Runs on every path, including Exit Try.
            myConn.Close()

            myConn = Nothing
        End Try

        Return myResp
    End Function
    ''' <summary>
    ''' Builds the recovery email through its ByRef parameters. The body is appended to whatever
    ''' contenido already holds, so the caller passes an empty string. The link is urlSitio followed
    ''' by the page name, so the setting must end with a slash.
    ''' </summary>
    Public Shared Function GenerarCorreo(ByRef asunto As String, ByRef contenido As String, ByVal nombre As String, ByVal iddocente As String, ByVal ant_pass As String) As Boolean
        Dim urlSitio As String = ConfigurationManager.AppSettings("urlSitio")
        ' A "+" in a query string is decoded as a space, so it is swapped for "*" before the value
        ' goes into the link.
        ant_pass = ant_pass.Replace("+", "*")
        asunto = "Recuperación de contraseña de la Plataforma Docentemás"
        contenido = contenido & "<p style=""font-size: 10pt; font-family: Arial;"">Estimado/a " & nombre & ":</p>"
        contenido = contenido & "<p style=""font-size: 10pt; font-family: Arial;"">De acuerdo a nuestros registros ha solicitado recuperar la contraseña de acceso a la Plataforma Docente, por lo que debe ingresar al siguiente link e ingresar una nueva contraseña:</p>"
        contenido = contenido & "<table width=""60%"">"
        contenido = contenido & "<tr><td style=""font-size: 10pt; font-family: Arial;""><b>Pinche <a href=""" & urlSitio & "cambiarcontrasena.aspx?aux=" & iddocente & "&ap=" & ant_pass & """> aquí </a> para cambiar su contraseña.</b></td></tr>"
        contenido = contenido & "</table>"
        contenido = contenido & "<p style=""font-size: 10pt; font-family: Arial;"">Si usted <u>no ha solicitado</u> recuperar su contraseña, ignore este correo. Si tiene dudas puede comunicarse con nosotros a través de la sección de consultas del sitio web www.evaluacion.example.</a></p>"
        contenido = contenido & "<p style=""font-size: 10pt; font-family: Arial;"">Le saluda atentamente,</p>"
        contenido = contenido & "<p style=""font-size: 10pt; font-family: Arial;"">Proyecto Docentemás</p>"
        ' The result is always True, so the caller always takes its commit path.
        Return True

    End Function

    ''' <summary>
    ''' Page method that tells client script whether password recovery is allowed today. It returns
    ''' an empty __error when today is between the session start and session close dates, both
    ''' included, and otherwise a message.
    ''' </summary>
    <WebMethod>
    Public Shared Function fnValidarFechaRecuperarPass() As String
        Dim jsonResp As String = String.Empty
        Dim error_text As String = String.Empty
        Dim fechaInicio As New Date()
        Dim fechaCierre As New Date()
        Dim fechaInicioElaboracionAE As New Date()
        Dim fechaInicioElaboracionPF As New Date()
        Dim fecha_actual As New Date()
        Dim myConn As SqlConnection
        Dim myCmd As SqlCommand


        Try
            ' The connection is created inside the Try, so a failure here becomes the JSON error.
            ' Finally checks for Nothing before closing.
            myConn = New SqlConnection(ConfigurationManager.AppSettings("hostname"))
            myConn.Open()

            'obtenemos fecha de cierre de sesión para docentes
            error_text = "select convert(datetime, valor, 103) from bo_parametros where parametro = 'CIERRE_SESSION_DOCENTE'"
            myCmd = New SqlCommand(error_text, myConn)
            myCmd.CommandType = CommandType.Text
            fechaCierre = CDate(myCmd.ExecuteScalar())

            'obtenemos fecha de inicio para docente
            error_text = "select convert(datetime, valor, 103) from bo_parametros where parametro = 'FECHA_INICIO_SESION_DOCENTE'"
            myCmd = New SqlCommand(error_text, myConn)
            myCmd.CommandType = CommandType.Text
            fechaInicio = CDate(myCmd.ExecuteScalar())

            'obtenemos fecha de apertura de autoevaluación para docente
            error_text = "select convert(datetime, valor, 103) from bo_parametros where parametro = 'APERTURA_ELABORACION_AE'"
            myCmd = New SqlCommand(error_text, myConn)
            myCmd.CommandType = CommandType.Text
            fechaInicioElaboracionAE = CDate(myCmd.ExecuteScalar())
            'obtenemos fecha de apertura de Portafolio para docente
            error_text = "select convert(datetime, valor, 103) from bo_parametros where parametro = 'APERTURA_ELABORACION_PF'"
            myCmd = New SqlCommand(error_text, myConn)
            myCmd.CommandType = CommandType.Text
            fechaInicioElaboracionPF = CDate(myCmd.ExecuteScalar())


            myConn.Close()

            ' Removes the time by formatting today and parsing it back. This uses the web server's
            ' clock, whereas validarLogin uses the database date.
            fecha_actual = CDate(Date.Now.ToString("yyyy/MM/dd"))

            If fecha_actual < fechaInicio Then

                Dim fecha As String()
                ' Splitting the formatted date gives the day at index 0 and the full month name at
                ' index 1.
                fecha = Split(fechaInicio.ToString("dd MMMMM"), " ")

                jsonResp = "{""d"":{""__error"":" & Utilities.Serialize("Estimado/a docente, el período de elaboración del Portafolio 2018 ha finalizado. A partir del " & fecha(0) & " de " & fecha(1) & " podrá ingresar a validar su usuario para la elaboración del Portafolio 2019.", StringEscapeHandling.EscapeHtml) & "}}"
            ElseIf fecha_actual > fechaCierre Then
                jsonResp = "{""d"":{""__error"":" & Utilities.Serialize("La Plataforma se ha desactivado por término del proceso 2019.", StringEscapeHandling.EscapeHtml) & "}}"
            Else
                ' An empty __error tells the client that recovery may go ahead.
                jsonResp = "{""d"":{""__error"":""" & "" & """}}"
            End If

        Catch ex As Exception
            jsonResp = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        Finally
            myCmd = Nothing
            ' myConn stays Nothing if the constructor threw, hence the check before Close.
            If myConn IsNot Nothing Then myConn.Close()
            myConn = Nothing
        End Try
        Return jsonResp
    End Function

End Class
