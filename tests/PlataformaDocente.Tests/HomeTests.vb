Imports System.Collections.Generic
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Home (portada/home.aspx), help (portada/Ayuda.aspx) and the download page, through the running site.
''' </summary>
Public Class HomeTests

    Private Const Home As String = "portada/home.aspx"
    Private Const Ayuda As String = "portada/Ayuda.aspx"

    <Fact>
    Public Sub Home_MuestraDocenteBannersDeSuGrupoYAbreLasFichas()
        ' VB names ignore case, so below, Sitio and this local sitio are one name, and the shared
        ' Campo is reached through the instance.
        Dim sitio As New Sitio()
        Dim pagina = Net.WebUtility.HtmlDecode(sitio.Ingresar("12.345.678-5", "clave123"))
        Assert.EndsWith(Home, sitio.UltimaUrl.AbsolutePath)
        Assert.Contains("Bienvenido/a Ana Pérez Soto", pagina)
        ' Only the banner for this account's school group is shown.
        Assert.Contains("Docentes de establecimientos municipales", pagina)
        Assert.DoesNotContain("Docentes de establecimientos particulares", pagina)
        ' _Ficha is the property name as sent, leading underscore included.
        Assert.Equal("", CStr(sitio.Metodo("Formularios/Fichas/Fichas.aspx", "fnValidarIngreso", New With {._Ficha = "PF"})("__error")))
    End Sub

    <Fact>
    Public Sub PersonalSinDocenteElegido_LlevaALaPaginaDeError()
        Dim s = Sitio.Entrar("9.999.999-3")
        ' A staff account with no teacher chosen is sent to the error page when it opens home.
        Assert.Contains("Ha ocurrido un error en la aplicación.", s.Obtener(Home))
        Assert.Equal("/AplicacionesError.aspx", s.UltimaUrl.AbsolutePath)
    End Sub

    <Fact>
    Public Sub Manuales_SeDescarganConElNombreDelCliente()
        Dim sitio As New Sitio()
        Dim pagina = sitio.Ingresar("12.345.678-5", "clave123")
        ' manual_PF_Serv holds the server file name without extension, so ".pdf" is appended.
        Dim servidor = Sitio.Campo(pagina, "manual_PF_Serv") & ".pdf"
        Assert.Equal("", CStr(sitio.Metodo(Home, "DescargarManuales")("__error")))
        Assert.Equal("", CStr(sitio.Metodo(Home, "DescargarArchivo", New With {.keypath = "PathAyudaDocente", .nombre_servidor = servidor})("__error")))
        Dim r = sitio.Descargar("1", servidor, Sitio.Campo(pagina, "manual_PF_Cli") & ".pdf")
        ' Content-Disposition names the download after the client file, not the server one.
        ' GetValues returns a sequence, so it is joined before comparing.
        Assert.Equal("attachment; filename=Manual_Educacion_Media.pdf", String.Join("", r.Content.Headers.GetValues("Content-Disposition")))
        ' The first four bytes must be the "%PDF" header that starts every PDF file.
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(r.Content.ReadAsByteArrayAsync().Result, 0, 4))
    End Sub

    <Fact>
    Public Sub DescargarArchivo_SinArchivo_LoDice()
        Dim sitio As New Sitio()
        sitio.Ingresar("11.111.111-1", "clave123")
        Assert.Equal("No existe archivo para descargar.",
            CStr(sitio.Metodo(Home, "DescargarArchivo", New With {.keypath = "PathAyudaDocente", .nombre_servidor = "Man_EMTP_1900.pdf"})("__error")))
    End Sub

    <Fact>
    Public Sub Descarga_CadaTipoLeeSuCarpetaYNoSaleDeElla()
        Dim sitio As New Sitio()
        sitio.Ingresar("12.345.678-5", "clave123")
        ' Body length in bytes of a download of the given type and name; a refused request yields
        ' 0.
        Dim largo = Function(tipo As String, nombre As String) sitio.Descargar(tipo, nombre, "x").Content.ReadAsByteArrayAsync().Result.Length
        ' A manual name requested under type 2 yields nothing, so each type reads only its own
        ' folder.
        Assert.Equal(0, largo("2", "Man_AE_2019.pdf"))
        ' A relative path climbing out of the folder also yields an empty body.
        Assert.Equal(0, largo("1", "../../web.config"))
    End Sub

    <Fact>
    Public Sub Autorizacion_SeGuardaYNoVuelveAMostrarse()
        Dim sitio As New Sitio()
        sitio.Ingresar("77.777.777-7", "clave123")
        Dim antes = sitio.Metodo(Home, "showFormAutorizacion")
        Assert.Equal("77.777.777-7", CStr(antes("__Rut")))
        ' Saves the opposite of the stored mark, for example 1 becomes 2, so the test passes
        ' whatever state an earlier run left.
        Dim autoriza = If(CInt(antes("__Marca")) = 1, 2, 1)
        Assert.Equal("", CStr(sitio.Metodo(Home, "SaveDataFormAutorizacion", New With {.autoriza = autoriza})("__error")))
        Assert.Equal(autoriza, CInt(sitio.Metodo(Home, "showFormAutorizacion")("__Marca")))
        ' Once a choice is saved, a new sign-in gets MostrarFormAutorizacion "0".
        Assert.Equal("0", Sitio.Campo(New Sitio().Ingresar("77.777.777-7", "clave123"), "MostrarFormAutorizacion"))
    End Sub

    <Fact>
    Public Sub Ayuda_MenuAbreUnTema()
        Dim sitio As New Sitio()
        sitio.Ingresar("12.345.678-5", "clave123")
        ' Takes the digits of the first CargarAcordeon( call in the menu as the topic id.
        Dim id = Regex.Match(sitio.Obtener(Ayuda), "CargarAcordeon\((\d+),").Groups(1).Value
        Dim r = sitio.Metodo(Ayuda, "CargarAcordeon", New With {.idBanner = id})
        Assert.Equal("", CStr(r("__error")))
        Assert.Contains("<div id='divDetalleAyuda'><h3>", CStr(r("__PregFrecuente")))
    End Sub

    <Fact>
    Public Sub Ayuda_TemaSegunGrupoDelColegio()
        Dim sitio As New Sitio()
        sitio.Ingresar("12.345.678-5", "clave123")
        sitio.Obtener(Ayuda)
        ' Topic 12's text depends on the school group: this account gets the municipal version and
        ' not the subsidized private one.
        Dim tema = CStr(sitio.Metodo(Ayuda, "CargarAcordeon", New With {.idBanner = "12"})("__PregFrecuente"))
        Assert.Contains("Borrador_Portafolio_NOTP_2019.docx", tema)
        Assert.Contains("establecimientos municipales", tema)
        Assert.DoesNotContain("particulares subvencionados", tema)
        ' An id that is not a plain number must come back with a non-empty error.
        Assert.NotEqual("", CStr(sitio.Metodo(Ayuda, "CargarAcordeon", New With {.idBanner = "12 OR 1=1"})("__error")))
    End Sub

End Class
