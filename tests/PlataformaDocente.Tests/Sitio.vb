Imports System.Collections.Generic
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq
Imports Xunit

' The tests share one running site and one database: they run one after another.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the running site as a browser does: keeps its cookies, posts a page's form back with
''' its hidden fields, and calls page methods.
''' </summary>
Public Class Sitio

    Public Shared ReadOnly Base As String = If(Environment.GetEnvironmentVariable("PD_URL"), "http://127.0.0.1:8080/")

    Public ReadOnly Cliente As HttpClient
    Public UltimaUrl As Uri

    Public Sub New()
        Dim manejador As New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = True}
        Cliente = New HttpClient(manejador) With {.BaseAddress = New Uri(Base), .Timeout = TimeSpan.FromSeconds(120)}
    End Sub

    Private Function Leer(respuesta As HttpResponseMessage) As String
        UltimaUrl = respuesta.RequestMessage.RequestUri
        Return respuesta.Content.ReadAsStringAsync().Result
    End Function

    Public Function Obtener(ruta As String) As String
        Return Leer(Cliente.GetAsync(ruta).Result)
    End Function

    ''' <summary>Posts the page's hidden inputs back with the given fields, as its form would.</summary>
    Public Function EnviarFormulario(ruta As String, html As String, campos As IDictionary(Of String, String)) As String
        Dim valores As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(html, "<input[^>]*type=""hidden""[^>]*>", RegexOptions.IgnoreCase)
            Dim nombre = Regex.Match(m.Value, "name=""([^""]*)""").Groups(1).Value
            If nombre <> "" Then valores(nombre) = WebUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        For Each par In campos
            valores(par.Key) = par.Value
        Next
        Return Leer(Cliente.PostAsync(ruta, New FormUrlEncodedContent(valores)).Result)
    End Function

    ''' <summary>Signs in on inicio.aspx with the RUT as typed and the password; returns the page it lands on.</summary>
    Public Function Ingresar(rut As String, clave As String, Optional ruta As String = "inicio.aspx") As String
        Dim pagina = Obtener(ruta)
        pagina = EnviarFormulario(ruta, pagina, New Dictionary(Of String, String) From {
            {"loginUser", rut}, {"loginPassword", clave}, {"__EVENTTARGET", "btnLogin"}, {"__EVENTARGUMENT", ""}})
        ' index.html sends the browser on to Home with a meta refresh.
        Return If(UltimaUrl.AbsolutePath.EndsWith("/index.html"), Obtener("portada/home.aspx"), pagina)
    End Function

    ''' <summary>A new browser signed in with the RUT and the seed's password.</summary>
    Public Shared Function Entrar(rut As String) As Sitio
        Dim sitio As New Sitio()
        sitio.Ingresar(rut, "clave123")
        Return sitio
    End Function

    ''' <summary>Calls a page method and returns what it wrote: its "d" member when it has one.</summary>
    Public Function Metodo(ruta As String, nombre As String, Optional datos As Object = Nothing) As JToken
        Dim cuerpo As New StringContent(If(datos Is Nothing, "{}", JObject.FromObject(datos).ToString()), Encoding.UTF8, "application/json")
        Dim texto = Leer(Cliente.PostAsync(ruta & "/" & nombre, cuerpo).Result)
        Dim d = JObject.Parse(texto)("d")
        If d.Type <> JTokenType.String OrElse CStr(d) = "" Then Return d
        Dim interior = JToken.Parse(CStr(d))
        Return If(interior.Type = JTokenType.Object AndAlso interior("d") IsNot Nothing, interior("d"), interior)
    End Function

    ''' <summary>Posts the fields to the download page, as the pages' download form does; returns its answer.</summary>
    Public Function Descargar(campos As IDictionary(Of String, String)) As HttpResponseMessage
        Return Cliente.PostAsync("AplicacionesBosetToFileDownload.aspx", New FormUrlEncodedContent(campos)).Result
    End Function

    Public Function Descargar(tipo As String, servidor As String, cliente As String) As HttpResponseMessage
        Return Descargar(New Dictionary(Of String, String) From {{"Tipo", tipo}, {"NombreServidor", servidor}, {"NombreCliente", cliente}})
    End Function

    ''' <summary>Value of an input, or text of a textarea, with the given id in the page's HTML.</summary>
    Public Shared Function Campo(html As String, id As String) As String
        Dim area = Regex.Match(html, "<textarea[^>]*id=""" & id & """[^>]*>\r?\n?([^<]*)</textarea>")
        If area.Success Then Return WebUtility.HtmlDecode(area.Groups(1).Value)
        Dim entrada = Regex.Match(html, "<input[^>]*id=""" & id & """[^>]*>").Value
        Return WebUtility.HtmlDecode(Regex.Match(entrada, "value=""([^""]*)""").Groups(1).Value)
    End Function

    Public Shared ReadOnly BaseDatos As String = If(Environment.GetEnvironmentVariable("PD_DB"),
        "Data Source=127.0.0.1,14330;Initial Catalog=PlataformaDocente;User ID=plataforma;Password=Docente.2019;Encrypt=False")

    ''' <summary>Runs one statement on the site's database with @p0, @p1... as parameters; returns its rows.</summary>
    Public Shared Function Consulta(sql As String, ParamArray valores() As Object) As Data.DataTable
        Dim tabla As New Data.DataTable()
        Using conexion As New Data.SqlClient.SqlConnection(BaseDatos), comando As New Data.SqlClient.SqlCommand(sql, conexion)
            For i = 0 To valores.Length - 1
                comando.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            conexion.Open()
            tabla.Load(comando.ExecuteReader())
        End Using
        Return tabla
    End Function

    ''' <summary>Checks the bytes are a PDF and returns its text as pdftotext reads it.</summary>
    Public Shared Function TextoPdf(pdf As Byte()) As String
        Assert.Equal("%PDF", Encoding.ASCII.GetString(pdf, 0, 4))
        Dim archivo = Path.GetTempFileName()
        File.WriteAllBytes(archivo, pdf)
        Dim p = Process.Start(New ProcessStartInfo("pdftotext", archivo & " -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8})
        Dim texto = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        File.Delete(archivo)
        Return texto
    End Function

End Class
