Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Progress pages (portada/AvanceAutoevaluacion.aspx, portada/AvancePortafolio.aspx): the progress table,
''' the printable report, the HTML copy and the PDF, through the running site and its PDF service.
''' </summary>
Public Class AvanceTests

    Private Const AE As String = "portada/AvanceAutoevaluacion.aspx"
    Private Const PF As String = "portada/AvancePortafolio.aspx"
    Private Const FormAE As String = "Formularios/Fichas/Autoevaluacion.aspx"

    ''' <summary>The fields the self-assessment form posts (hidden inputs, text areas, checked radios).</summary>
    Private Shared Function CamposAE(html As String) As Dictionary(Of String, String)
        Dim campos As New Dictionary(Of String, String)
        ' Hidden inputs are always kept; a radio is kept only if its tag contains "checked", so
        ' each group contributes the option a browser would post. A later input with the same name
        ' overwrites an earlier one.
        For Each m As Match In Regex.Matches(html, "<input[^>]*type=""(hidden|radio)""[^>]*>")
            Dim nombre = Regex.Match(m.Value, "name=""([^""]*)""").Groups(1).Value
            If nombre <> "" AndAlso (m.Groups(1).Value = "hidden" OrElse m.Value.Contains("checked")) Then
                ' The value attribute is entity-decoded, and an input without one is stored as an
                ' empty string.
                campos(nombre) = Net.WebUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
            End If
        Next
        ' Only text areas whose content has no '<' match; leading CR and LF are trimmed, as a
        ' browser drops a line break right after the opening tag.
        For Each m As Match In Regex.Matches(html, "<textarea[^>]*name=""([^""]*)""[^>]*>([^<]*)</textarea>")
            campos(m.Groups(1).Value) = Net.WebUtility.HtmlDecode(m.Groups(2).Value).TrimStart(ChrW(13), ChrW(10))
        Next
        Return campos
    End Function

    Private Shared Function GuardarAE(sitio As Sitio, campos As Dictionary(Of String, String)) As String
        ' Posts every field to the form's SaveData page method in update mode as name/value pairs;
        ' a non-empty __error fails the test at once.
        Dim r = sitio.Metodo(FormAE, "SaveData", New With {.mode = "update",
            .formVars = campos.Select(Function(c) New With {.name = c.Key, .value = c.Value}).ToArray()})
        Assert.Equal("", CStr(r("__error")))
        ' The returned ROWSTAMP is what the next save of the same record sends as MyRowstamp.
        Return CStr(r("ROWSTAMP"))
    End Function

    ''' <summary>Saves answers on the self-assessment form, runs the check, then saves back what was there.</summary>
    Private Shared Sub ConRespuestasAE(sitio As Sitio, revisar As Action)
        Dim antes = CamposAE(sitio.Obtener(FormAE))
        ' A copy, so antes keeps the loaded values for the restore while campos gets the test
        ' answers overlaid; fields not in Respuestas keep their saved values.
        Dim campos As New Dictionary(Of String, String)(antes)
        For Each par In Respuestas
            campos(par.Key) = par.Value
        Next
        ' The restore is sent with the rowstamp returned by the first save rather than the one
        ' loaded with the page. Finally runs it even when an assertion in revisar fails, so the
        ' record ends as it began.
        antes("MyRowstamp") = GuardarAE(sitio, campos)
        Try
            revisar()
        Finally
            GuardarAE(sitio, antes)
        End Try
    End Sub

    Private Shared ReadOnly Respuestas As New Dictionary(Of String, String) From {
        {"rec_AE_P1_T", "1234C"}, {"rec_AE_P2_T", "12_4D"}, {"rec_AE_FUND_CONS_CONTEXT", "Curso numeroso en jornada vespertina."}}

    <Fact>
    Public Sub AvanceAE_MuestraLasRespuestasGuardadas()
        Dim sitio As Sitio = Sitio.Entrar("12.345.678-5")
        ConRespuestasAE(sitio, Sub()
                                   Dim pagina = sitio.Obtener(AE)
                                   Assert.Contains("Indicadores completos</td><td colspan='1'>Competente", pagina)
                                   Assert.Contains("Indicadores incompletos</td><td colspan='1'>Destacado", pagina)
                                   Assert.Contains("Completa sección de Diálogo Profesional</b></td><td>No", pagina)
                                   ' The printable report comes back as the __body entry of the
                                   ' page method's result.
                                   Dim informe = CStr(sitio.Metodo(AE, "Informe_AvanceAE")("__body"))
                                   Assert.Contains("Curso numeroso en jornada vespertina.", informe)
                               End Sub)
    End Sub

    <Fact>
    Public Sub AvancePF_DocenteEMTP_VeLaVarianteTecnicoProfesional()
        Dim sitio As Sitio = Sitio.Entrar("11.111.111-1")
        sitio.Obtener("Formularios/Fichas/Tarea1.aspx")
        Dim pagina = sitio.Obtener(PF)
        Assert.Contains("Información general Planificación", pagina)
        Assert.Contains("Segmento grabado", pagina)
        Assert.DoesNotContain("Aún no se ha ingresado información", pagina)
    End Sub

    <Fact>
    Public Sub Avance_DocenteSinNadaGuardado_DiceQueNoHayInformacion()
        Dim sitio As Sitio = Sitio.Entrar("13.131.313-6")
        Assert.Contains("Aún no se ha ingresado información en su Autoevaluación.", sitio.Obtener(AE))
        ' Without saved data, each report method returns an empty body rather than an error.
        Assert.Equal("", CStr(sitio.Metodo(AE, "Informe_AvanceAE")("__body")))
        Assert.Contains("Aún no se ha ingresado información al Portafolio.", sitio.Obtener(PF))
        Assert.Equal("", CStr(sitio.Metodo(PF, "Informe_AvancePF")("__body")))
    End Sub

    <Fact>
    Public Sub GuardarHTML_SeDescargaConElInforme()
        Dim sitio As Sitio = Sitio.Entrar("12.345.678-5")
        ' The page, then its report method, then GuardarHTML are called in this order in one
        ' session before the copy is downloaded.
        sitio.Obtener(PF)
        sitio.Metodo(PF, "Informe_AvancePF")
        Dim r = sitio.Metodo(PF, "GuardarHTML")
        Assert.Equal("", CStr(r("__error")))
        ' The saved file is fetched by its server name with first argument "2" and read as UTF-8.
        Dim html = Text.Encoding.UTF8.GetString(sitio.Descargar("2", CStr(r("__NombreServidor")), "x").Content.ReadAsByteArrayAsync().Result)
        Assert.StartsWith("<html>", html)
        Assert.Contains("12345678-5", html)
        Assert.Contains("El curso tiene 32 estudiantes", html)
    End Sub

    <Fact>
    Public Sub DescargaPDFAE_TraeLasRespuestasDelDocente()
        Dim sitio As Sitio = Sitio.Entrar("12.345.678-5")
        ConRespuestasAE(sitio, Sub()
                                   ' The regex isolates the tag with id Mostrar_Avance_PDF_AE, so
                                   ' the display:normal check looks at that control only, after
                                   ' the answers are saved.
                                   Assert.Contains("display:normal", Regex.Match(sitio.Obtener(AE), "<input[^>]*id=""Mostrar_Avance_PDF_AE""[^>]*>").Value)
                                   Dim r = sitio.Metodo(AE, "descargaPDFAE")
                                   Assert.Equal("", CStr(r("__error")))
                                   Assert.Equal("2019_12345678_AvanceAE.pdf", CStr(r("__NombreServidor")))
                                   ' Unlike the HTML copy, the PDF is checked through the text
                                   ' Sitio.TextoPdf extracts; it is downloaded with first argument
                                   ' "5", while the portfolio PDF uses "6".
                                   Dim texto = Sitio.TextoPdf(sitio.Descargar("5", CStr(r("__NombreServidor")), "x").Content.ReadAsByteArrayAsync().Result)
                                   Assert.Contains("12345678-5", texto)
                                   Assert.Contains("Pérez", texto)
                                   Assert.Contains("Competente", texto)
                                   Assert.Contains("Curso numeroso en jornada vespertina.", texto)
                               End Sub)
    End Sub

    <Fact>
    Public Sub DescargaPDFPF_TraeLasRespuestasDelPortafolio()
        Dim sitio As Sitio = Sitio.Entrar("12.345.678-5")
        sitio.Obtener(PF)
        Dim r = sitio.Metodo(PF, "descargaPDFPF")
        Assert.Equal("", CStr(r("__error")))
        Dim texto = Sitio.TextoPdf(sitio.Descargar("6", CStr(r("__NombreServidor")), "x").Content.ReadAsByteArrayAsync().Result)
        Assert.Contains("12345678-5", texto)
        Assert.Contains("El curso tiene 32 estudiantes", texto)
        Assert.DoesNotContain("slx", texto, StringComparison.OrdinalIgnoreCase)
    End Sub

End Class
