Imports System.Net
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>
''' The account pages through the running site: sign in (inicio.aspx), password recovery and change
''' (cambiarcontrasena.aspx), first visit (portada/DocentePrimeraVez.aspx) and staff's choice of a
''' teacher (portada/Seleccionar.aspx).
''' </summary>
Public Class CuentaTests

    Private Const Inicio As String = "inicio.aspx"
    ''' <summary>
    ''' Sign-in address whose ReturnUrl is "/portada/home.aspx" with its slashes URL-encoded as %2f.
    ''' Tests pass it as Ingresar's third argument so a successful sign-in lands on home.
    ''' </summary>
    Private Const AHome As String = "inicio.aspx?ReturnUrl=%2fportada%2fhome.aspx"
    Private Const PrimeraVez As String = "portada/DocentePrimeraVez.aspx"
    Private Const Seleccionar As String = "portada/Seleccionar.aspx"

    ''' <summary>
    ''' Takes the text between `&lt;span id="loginLabel"&gt;` and the next '&lt;', then HTML-decodes
    ''' it. If the page has no such span, Groups(1).Value is "", so a test expecting a message then
    ''' fails with an empty actual value.
    ''' </summary>
    Private Shared Function Etiqueta(html As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(html, "<span id=""loginLabel"">([^<]*)<").Groups(1).Value)
    End Function

    ''' <summary>The newest mail queued for that address: its subject and content.</summary>
    Private Shared Function UltimoCorreo(destino As String) As Data.DataRow
        ' "Newest" means the row with the largest ID_EMAIL for that DESTINO. If nothing was ever
        ' queued for the address, MAX is NULL, no row matches, and Rows(0) throws.
        Return Sitio.Consulta("SELECT ASUNTO, CONTENIDO FROM BO_EMAIL WHERE ID_EMAIL = (SELECT MAX(ID_EMAIL) FROM BO_EMAIL WHERE DESTINO = @p0)", destino).Rows(0)
    End Function

    ''' <summary>
    ''' Sends SavePass with correo and nombredocente always empty. Only the two password fields and
    ''' the aux/ap pair from the change link vary between calls.
    ''' </summary>
    Private Shared Function CambiarClave(web As Sitio, clave As String, reclave As String, aux As String, ap As String) As JToken
        Return web.Metodo("cambiarcontrasena.aspx", "SavePass", New With {.password = clave, .repassword = reclave, .correo = "", .nombredocente = "", .aux = aux, .ap = ap})
    End Function

    <Fact>
    Public Sub Ingresar_DocenteLlegaAHome()
        Dim web As New Sitio()
        ' Decoded first so accented text such as "Versión" matches whether the page writes it as a
        ' character or as an entity.
        Dim inicioHtml = WebUtility.HtmlDecode(web.Obtener(Inicio))
        Assert.Contains("Versión de ensamblado: ", inicioHtml)
        Assert.Matches("<div id=""banner_login"">.+</div>", inicioHtml)
        ' Ingresar is called here without a return URL, and the next assertion still expects the
        ' client to end on home.
        Assert.Contains("Bienvenido/a Ana Pérez Soto", WebUtility.HtmlDecode(web.Ingresar("12.345.678-5", "clave123")))
        Assert.EndsWith("/portada/home.aspx", web.UltimaUrl.AbsolutePath)
    End Sub

    ''' <summary>
    ''' One row per refusal reason: wrong password, empty rut, and three accounts in states that
    ''' block entry. Assert.Equal compares exactly, so the missing space after the comma in the last
    ''' message must stay.
    ''' </summary>
    <Theory>
    <InlineData("12.345.678-5", "otra", "Usuario o contraseña incorrectos.")>
    <InlineData("", "clave123", "Ingresar usuario y contraseña")>
    <InlineData("44.444.444-4", "clave123", "Estimado/a docente, Su evaluación docente de este año ha sido suspendida.")>
    <InlineData("55.555.555-5", "clave123", "Estimado/a docente, Usted ha sido eximido de la Evaluación Docente de este año.")>
    <InlineData("66.666.666-6", "clave123", "Estimado/a docente,Su inscripción en la Evaluación Docente de este año no se encuentra vigente.")>
    Public Sub Ingresar_Rechazado_QuedaEnInicioConElMensaje(rut As String, clave As String, mensaje As String)
        Dim web As New Sitio()
        Assert.Equal(mensaje, Etiqueta(web.Ingresar(rut, clave)))
        ' Every refused sign-in leaves the client on the sign-in page rather than redirecting it
        ' elsewhere.
        Assert.Equal("/inicio.aspx", web.UltimaUrl.AbsolutePath)
    End Sub

    ''' <summary>
    ''' Each row closes the period by a different parameter, a start date not yet reached or a close
    ''' date already past. Both sign-in and password recovery must refuse in each case.
    ''' </summary>
    <Theory>
    <InlineData("FECHA_INICIO_SESION_DOCENTE", "01/01/2099", "Portafolio 2098 ha finalizado. A partir del 01 de enero", "Portafolio 2018 ha finalizado. A partir del 01 de enero")>
    <InlineData("CIERRE_SESSION_DOCENTE", "01/01/2020", "de elaboración del Portafolio ha finalizado.", "La Plataforma se ha desactivado por término del proceso 2019.")>
    Public Sub PeriodoCerrado_NiIngresoNiRecuperacion(parametro As String, valor As String, enIngreso As String, enRecuperacion As String)
        ' The current value is read before changing it so Finally can put it back even when an
        ' assertion fails. Otherwise later tests would find the period closed.
        Dim antes = Sitio.Consulta("SELECT VALOR FROM bo_parametros WHERE PARAMETRO = @p0", parametro).Rows(0)(0)
        Try
            Sitio.Consulta("UPDATE bo_parametros SET VALOR = @p1 WHERE PARAMETRO = @p0", parametro, valor)
            Dim web As New Sitio()
            Assert.Contains(enIngreso, Etiqueta(web.Ingresar("12.345.678-5", "clave123")))
            ' The recovery-date check takes no arguments and reports the closed period in its
            ' __error field.
            Assert.Contains(enRecuperacion, CStr(web.Metodo(Inicio, "fnValidarFechaRecuperarPass")("__error")))
        Finally
            Sitio.Consulta("UPDATE bo_parametros SET VALOR = @p1 WHERE PARAMETRO = @p0", parametro, antes)
        End Try
    End Sub

    <Fact>
    Public Sub RecuperarClave_EncolaElCorreoConElLink()
        Dim web As New Sitio()
        web.Obtener(Inicio)
        ' With the period open, the recovery-date check must return an empty __error before
        ' recovery is attempted.
        Assert.Equal("", CStr(web.Metodo(Inicio, "fnValidarFechaRecuperarPass")("__error")))
        Dim r = web.Metodo(Inicio, "RecuperarClave", New With {.user = "33.333.333-3"})
        Assert.Equal("", CStr(r("__error")))
        ' The reply shows the address only in masked form; the full address is what the mail queue
        ' is searched by.
        Assert.Contains("daniel.contrxxxx@example.com", CStr(r("__message")))
        ' LOGIN holds the rut digits without dots or check digit, so 33.333.333-3 is stored as
        ' 33333333.
        Dim clave = CStr(Sitio.Consulta("SELECT PASSWORD FROM BO_USUARIO WHERE LOGIN = '33333333'").Rows(0)(0))
        ' The link carries the stored PASSWORD with each '+' swapped for '*', for example a stored
        ' "ab+c" appears as ap=ab*c. The closing quote makes the check require the value to end
        ' exactly there.
        Assert.Contains("cambiarcontrasena.aspx?aux=4&ap=" & clave.Replace("+", "*") & """", CStr(UltimoCorreo("daniel.contreras@example.com")("CONTENIDO")))
    End Sub

    ''' <summary>
    ''' An unregistered rut and an account not yet validated. EndsWith is used because only the tail
    ''' of each message is fixed; the double space in the second text is matched as it stands.
    ''' </summary>
    <Theory>
    <InlineData("98.765.432-1", "El usuario ingresado no se encuentra registrado en la plataforma Docentemás o ha sido inhabilitado.<br /> Si no recuerda su usuario escriba a consultas@portal.example.")>
    <InlineData("22.222.222-2", "no es posible recuperar su contraseña ya que aún no se  ha validado su usuario.")>
    Public Sub RecuperarClave_SinInscripcionOSinValidar_LoDice(rut As String, mensaje As String)
        Dim web As New Sitio()
        web.Obtener(Inicio)
        Assert.EndsWith(mensaje, CStr(web.Metodo(Inicio, "RecuperarClave", New With {.user = rut})("__error")))
    End Sub

    <Fact>
    Public Sub CambiarContrasena_ConElLinkGuardaLaNuevaYAvisaPorCorreo()
        ' PASSWORD and SALT are saved because the test replaces them, and other tests sign in to
        ' this account with clave123.
        Dim antes = Sitio.Consulta("SELECT PASSWORD, SALT FROM BO_USUARIO WHERE LOGIN = '33333333'").Rows(0)
        Dim web As New Sitio()
        Try
            ' Opens the link exactly as the recovery mail builds it, with '+' turned into '*'.
            Dim pagina = web.Obtener("cambiarcontrasena.aspx?aux=4&ap=" & CStr(antes("PASSWORD")).Replace("+", "*"))
            Assert.Contains("value=""33333333-3""", pagina)
            ' localurl must be the site base followed by inicio.aspx.
            Assert.Equal(Sitio.Base & "inicio.aspx", Sitio.Campo(pagina, "localurl"))
            ' aux and ap are read back from the page's form, not from the URL, so SavePass gets
            ' what the page itself would post.
            Dim aux = Sitio.Campo(pagina, "aux"), ap = Sitio.Campo(pagina, "ap")
            ' Re-entering the current password is refused before anything is stored.
            Assert.Equal("Debe ingresar una contraseña distinta a la actual.", CStr(CambiarClave(web, "clave123", "clave123", aux, ap)("__error")))
            Assert.Equal("Información actualizada correctamente.", CStr(CambiarClave(web, "nueva456", "nueva456", aux, ap)("__message")))
            Assert.StartsWith("Cambio de contraseña", CStr(UltimoCorreo("daniel.contreras@example.com")("ASUNTO")))
            ' A fresh client proves the change took effect: the old password stays on inicio.aspx,
            ' the new one reaches home.
            Dim otro As New Sitio()
            otro.Ingresar("33.333.333-3", "clave123", AHome)
            Assert.Equal("/inicio.aspx", otro.UltimaUrl.AbsolutePath)
            otro.Ingresar("33.333.333-3", "nueva456", AHome)
            Assert.Equal("/portada/home.aspx", otro.UltimaUrl.AbsolutePath)
        Finally
            Sitio.Consulta("UPDATE BO_USUARIO SET PASSWORD = @p0, SALT = @p1 WHERE LOGIN = '33333333'", antes("PASSWORD"), antes("SALT"))
        End Try
    End Sub

    ''' <summary>
    ''' The rows fix the order of checks. An empty password is reported first. "abc"/"abc" gets the
    ''' length message although both match, so length is checked before matching. "abcd"/"" gets the
    ''' missing-repeat message rather than the mismatch one.
    ''' </summary>
    <Theory>
    <InlineData("", "", "Debe ingresar una nueva contraseña.")>
    <InlineData("abc", "abc", "La contraseña debe tener al menos 4 caracteres.")>
    <InlineData("abcd", "", "Debe reingresar la nueva contraseña.")>
    <InlineData("abcd", "abce", "Las contraseñas son distintas.")>
    Public Sub CambiarContrasena_ClaveInvalida_LoDice(clave As String, reclave As String, mensaje As String)
        ' aux "4" and ap "x" are arbitrary here; the expected messages are the field checks on the
        ' two passwords.
        Assert.Equal(mensaje, CStr(CambiarClave(New Sitio(), clave, reclave, "4", "x")("__error")))
    End Sub

    <Fact>
    Public Sub CambiarContrasena_LinkRoto_MuestraQueNoEsValido()
        ' An ap that is not a real stored value must show the no_pass block and no new_pass form.
        Dim pagina = New Sitio().Obtener("cambiarcontrasena.aspx?aux=4&ap=roto")
        Assert.Contains("id=""no_pass""", pagina)
        Assert.DoesNotContain("id=""new_pass""", pagina)
    End Sub

    <Fact>
    Public Sub PrimeraVisita_GuardaDatosYClaveYSigueAHome()
        ' Every column the first-visit save may change is captured so Finally can restore both
        ' tables.
        Dim antes = Sitio.Consulta("SELECT u.PASSWORD, u.SALT, u.PRIMER_INGRESO, d.TELEFONO2, d.ID_COMUNA, d.SEXO, d.ANIO_NACIMIENTO, d.FECHA_ACTUALIZACION " &
                                   "FROM BO_USUARIO u, BO_DOCENTE d WHERE d.ID_USUARIO = u.ID_USUARIO AND u.LOGIN = '22222222'").Rows(0)
        Dim web As New Sitio()
        Try
            ' The sign-in response already carries the hidden field primeraVez set to "1" for this
            ' account.
            Assert.Equal("1", Sitio.Campo(web.Ingresar("22.222.222-2", "clave123", AHome), "primeraVez"))
            Dim pagina = web.Obtener(PrimeraVez)
            Assert.Equal("1", Sitio.Campo(pagina, "primeraVez"))
            ' The empty-password message is checked in the page's script file, not through a
            ' server call.
            Assert.Contains("mostrarError('Debe ingresar una contraseña.')", web.Obtener("Scripts/DocentePrimeraVez.js"))
            Assert.Contains("value=""Carla González Vera""", pagina)
            Assert.Contains("<option value=""9101"">Temuco</option>", pagina)
            ' Flat list of name/value pairs. email, numContac and direccion are copied from the
            ' page so those fields are resent unchanged; the last element is the password.
            Dim campos = {"sexo", "rdbHombre", "ANIO_NACIMIENTO", "1990", "email", Sitio.Campo(pagina, "email"), "numContac", Sitio.Campo(pagina, "numContac"),
                          "numContac2", "+56 2 2222 0000", "direccion", Sitio.Campo(pagina, "direccion"), "Dd1_Comunas", "9101", "password", "nueva789"}
            ' Pair i is (campos(2i), campos(2i+1)); the 16 entries give 8 pairs, for example i = 1
            ' gives ANIO_NACIMIENTO = 1990. The query is deferred and reads campos each time it is
            ' enumerated, which the second save relies on.
            Dim formVars = Enumerable.Range(0, campos.Length \ 2).Select(Function(i) New With {.name = campos(2 * i), .value = campos(2 * i + 1)})
            ' New With {formVars} creates an anonymous object whose single property is named
            ' formVars after the variable.
            Dim r = web.Metodo(PrimeraVez, "SaveData", New With {formVars})
            Assert.Equal("", CStr(r("__error")))
            Assert.Contains("¡IMPORTANTE!", CStr(web.Metodo(PrimeraVez, "MsjeImportante")("__body")))
            ' Blanking the last array element changes the password value sent by the same formVars
            ' query, with no need to rebuild it.
            campos(campos.Length - 1) = ""
            ' A second save with an empty password is accepted.
            Assert.Equal("", CStr(web.Metodo(PrimeraVez, "SaveData", New With {formVars})("__error")))
            Dim despues = Sitio.Consulta("SELECT d.SEXO, d.ID_COMUNA, u.PRIMER_INGRESO, u.FECHA_VALIDACION FROM BO_USUARIO u, BO_DOCENTE d WHERE d.ID_USUARIO = u.ID_USUARIO AND u.LOGIN = '22222222'").Rows(0)
            ' rdbHombre is stored as "M", the chosen comuna is kept, and PRIMER_INGRESO reads back
            ' as "False" through CStr.
            Assert.Equal({"M", "9101", "False"}, {CStr(despues(0)), CStr(despues(1)), CStr(despues(2))})
            Assert.Equal(Date.Today, CDate(despues(3)).Date)
            Dim otro As New Sitio()
            Assert.Equal("0", Sitio.Campo(otro.Ingresar("22.222.222-2", "nueva789", AHome), "primeraVez"))
        Finally
            ' FECHA_VALIDACION is set back to NULL because other tests use this account as not yet
            ' validated, for example the recovery test that expects that message.
            Sitio.Consulta("UPDATE BO_USUARIO SET PASSWORD = @p0, SALT = @p1, PRIMER_INGRESO = @p2, FECHA_VALIDACION = NULL WHERE LOGIN = '22222222'", antes("PASSWORD"), antes("SALT"), antes("PRIMER_INGRESO"))
            ' BO_DOCENTE is matched by RUT, the number without dots or check digit.
            Sitio.Consulta("UPDATE BO_DOCENTE SET TELEFONO2 = @p0, ID_COMUNA = @p1, SEXO = @p2, ANIO_NACIMIENTO = @p3, FECHA_ACTUALIZACION = @p4 WHERE RUT = 22222222",
                           antes("TELEFONO2"), antes("ID_COMUNA"), antes("SEXO"), antes("ANIO_NACIMIENTO"), antes("FECHA_ACTUALIZACION"))
        End Try
    End Sub

    <Fact>
    Public Sub PrimeraVisita_MismaClave_SeRechaza()
        Dim web As New Sitio()
        web.Ingresar("77.777.777-7", "clave123", AHome)
        web.Obtener(PrimeraVez)
        ' Only two fields are sent, with the year still on its placeholder; the expected refusal
        ' concerns the password alone.
        Dim formVars = {New With {.name = "password", .value = "clave123"}, New With {.name = "ANIO_NACIMIENTO", .value = "Seleccione"}}
        Assert.Equal("Debe ingresar una contraseña distinta a la actual.", CStr(web.Metodo(PrimeraVez, "SaveData", New With {formVars})("__error")))
    End Sub

    <Fact>
    Public Sub Seleccionar_PersonalEligeDocenteYHomeLoMuestra()
        Dim web As New Sitio()
        ' Opening the page without a session ends on the sign-in page, whose URL carries the
        ' return address.
        web.Obtener(Seleccionar)
        ' The sign-in page's path and query, without the leading slash, are passed as the target
        ' so that signing in returns to Seleccionar.
        web.Ingresar("9.999.999-3", "clave123", web.UltimaUrl.PathAndQuery.TrimStart("/"c))
        Assert.Equal("/portada/Seleccionar.aspx", web.UltimaUrl.AbsolutePath)
        Assert.Equal("", CStr(web.Metodo(Seleccionar, "SeleccionarDocente", New With {.rut = "11.111.111-1"})("__error")))
        ' After the choice, home greets the chosen teacher rather than the staff account.
        Assert.Contains("Bienvenido/a Bernardo Muñoz Lagos", WebUtility.HtmlDecode(web.Obtener("portada/home.aspx")))
    End Sub

    <Fact>
    Public Sub Seleccionar_RutSinInscripcion_LoDice()
        Dim web As New Sitio()
        ' Here the return URL is written out instead of being obtained by first opening the page.
        web.Ingresar("9.999.999-3", "clave123", "inicio.aspx?ReturnUrl=%2fportada%2fSeleccionar.aspx")
        Assert.Equal("El docente no está actualmente inscrito.", CStr(web.Metodo(Seleccionar, "SeleccionarDocente", New With {.rut = "98.765.432-1"})("__error")))
    End Sub

End Class
