Imports System.Collections.Generic
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>
''' The comparative evidence report on Home: button, grid, detail and PDF, for teacher A, whose answers
''' BO_DETECCION matches with teacher 13.131.313-6's of 2016 to 2018.
''' </summary>
Public Class InformeCopiaTests

    Private Const Home As String = "portada/home.aspx"

    ''' <summary>Calls showInformeCopia with the grid fields of Home's markup, as home.js does.</summary>
    Private Shared Function Grilla(sitio As Sitio) As JObject
        Dim pagina = sitio.Obtener(Home)
        ' Fixed paging fields: echo 1, ten rows from row 0, ascending, and no selected-ids filter.
        Dim campos As New List(Of Object) From {New With {.name = "sEcho", .value = "1"}, New With {.name = "iDisplayLength", .value = "10"},
            New With {.name = "iDisplayStart", .value = "0"}, New With {.name = "sSortDir_0", .value = "asc"}, New With {.name = "bOnlySelectedIds", .value = "false"}}
        ' Copies id and value of the hidden inputs named LISTA_CAMPOS_* and the three other grid
        ' fields. The pattern needs type, id, name and value in that order with double quotes; an
        ' input written otherwise is skipped silently.
        For Each m As Match In Regex.Matches(pagina, "<input type=""hidden"" id=""(LISTA_CAMPOS_\w+|stRefrescarBoset|iLinkColum|stPreFilter)"" name=""\w+"" value=""([^""]*)""")
            campos.Add(New With {.name = m.Groups(1).Value, .value = m.Groups(2).Value})
        Next
        Dim cuerpo As New StringContent(New JObject From {{"gridParams", JArray.FromObject(campos)}}.ToString(), Text.Encoding.UTF8, "application/json")
        ' The reply's "d" is itself a JSON string, so it is parsed a second time; the result holds
        ' aaData and its own nested "d".
        Return JObject.Parse(CStr(JObject.Parse(sitio.Cliente.PostAsync(Home & "/showInformeCopia", cuerpo).Result.Content.ReadAsStringAsync().Result)("d")))
    End Function

    <Fact>
    Public Sub Boton_SoloParaEstado2009ConSuGrupoHabilitado()
        ' One account gets the button's markup, the other an empty body.
        Assert.Contains("id='btnInformeCopia'", CStr(Sitio.Entrar("12.345.678-5").Metodo(Home, "BtsCopia")("__body")))
        Assert.Equal("", CStr(Sitio.Entrar("11.111.111-1").Metodo(Home, "BtsCopia")("__body")))
    End Sub

    <Fact>
    Public Sub Grilla_MuestraLasFilasDeBoDeteccionSobre80PorCiento()
        Dim r = Grilla(Sitio.Entrar("12.345.678-5"))
        Assert.Equal("", CStr(r("d")("__error")))
        ' aaData becomes an array of string arrays, one per row; three rows are expected.
        Dim filas = r("aaData").ToObject(Of String()())()
        Assert.Equal(3, filas.Length)
        Dim f2016 = filas.Single(Function(f) f(1).Contains("2016"))
        Assert.Contains("Ximena Araya Campos", f2016(0))
        ' The 2016 row's fourth column carries a mostrar_copia link and its seventh carries none.
        Assert.Contains("mostrar_copia(""10"",2,", f2016(3))
        Assert.DoesNotContain("mostrar_copia", f2016(6))
    End Sub

    <Fact>
    Public Sub Detalle_MuestraLasDosRespuestas()
        Dim sitio As Sitio = Sitio.Entrar("12.345.678-5")
        ' Each detail and PDF test runs the grid call first, in the same order as the page.
        Grilla(sitio)
        Dim r = sitio.Metodo(Home, "InformeCopia", New With {.idEva = "12", .Tarea = "5", .NomTarea1 = "T5_TC_BALANCE", .NomTarea2 = "", .NomTarea3 = "", .Periodo = "2018"})
        Assert.Equal("", CStr(r("__error")))
        Assert.Contains("DATOS DOCENTE 2", CStr(r("__body")))
        Assert.Contains("Ximena Araya Campos", CStr(r("__body")))
        Assert.EndsWith("en la participación de los estudiantes.", CStr(r("__T5C1_1")))
        Assert.EndsWith("en la participación de mis estudiantes.", CStr(r("__T5C2_1")))
    End Sub

    <Fact>
    Public Sub Detalle_RechazaNombresDeColumnaQueNoSonIdentificadores()
        Dim sitio As Sitio = Sitio.Entrar("12.345.678-5")
        Grilla(sitio)
        ' A column name carrying spaces and further words must be refused with the generic
        ' message.
        Dim r = sitio.Metodo(Home, "InformeCopia", New With {.idEva = "12", .Tarea = "5", .NomTarea1 = "T5_TC_BALANCE FROM PD_T5 --", .NomTarea2 = "", .NomTarea3 = "", .Periodo = "2018"})
        Assert.Equal("Parámetros no válidos.", CStr(r("__error")))
    End Sub

    <Fact>
    Public Sub Pdf_ListaLasFilasDelDocente()
        Dim sitio As Sitio = Sitio.Entrar("12.345.678-5")
        Grilla(sitio)
        Dim r = sitio.Metodo(Home, "descargaPDFCOPIA")
        Assert.Equal("", CStr(r("__error")))
        ' The file name joins a year, the rut digits without dots or check digit, and a fixed
        ' suffix.
        Assert.Equal("2019_12345678_InformeComparativo.pdf", CStr(r("__NombreServidor")))
        Dim campos As New Dictionary(Of String, String) From {{"Tipo", "7"}, {"NombreServidor", CStr(r("__NombreServidor"))}, {"NombreCliente", "informe.pdf"}}
        Dim texto = Sitio.TextoPdf(sitio.Descargar(campos).Content.ReadAsByteArrayAsync().Result)
        ' The name appears once per grid row, three times in all.
        Assert.Equal(3, Regex.Matches(texto, "Ximena Araya Campos").Count)
        Assert.DoesNotContain("slx_", texto)
    End Sub

End Class
