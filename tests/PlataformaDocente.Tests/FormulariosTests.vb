Imports System.Collections.Generic
Imports System.Linq
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq
Imports Xunit

' Fichas, the self-assessment and the tasks T1 to T5 with their attachments, as a teacher uses
' them. Saves use teacher H (77.777.777-7) and the EMTP teacher B (11.111.111-1).
Public Class FormulariosTests

    Private Const Ruta As String = "Formularios/Fichas/"
    Private Const DocenteH As String = "77.777.777-7"

    ''' <summary>
    ''' Finds the first input tag with that id and reports whether the tag's text contains "checked"
    ''' anywhere. A missing tag gives "" and so False.
    ''' </summary>
    Private Shared Function Marcado(html As String, id As String) As Boolean
        Return Regex.Match(html, "<input[^>]*id=""" & id & """[^>]*>").Value.Contains("checked")
    End Function

    ''' <summary>
    ''' Adds or overwrites MyRowstamp in the caller's dictionary, then sends every entry as a
    ''' name/value pair with mode "update". The reply's ROWSTAMP is what a further save from the
    ''' same page must use.
    ''' </summary>
    Private Shared Function Guardar(s As Sitio, pagina As String, rowstamp As String, campos As Dictionary(Of String, String)) As JToken
        campos("MyRowstamp") = rowstamp
        Dim vars = campos.Select(Function(p) New With {.name = p.Key, .value = p.Value}).ToArray()
        Return s.Metodo(Ruta & pagina, "SaveData", New With {.mode = "update", .formVars = vars})
    End Function

    <Fact>
    Public Sub FichasMuestraDocenteYFichaElegida()
        Dim s = Sitio.Entrar(DocenteH)
        Dim html = s.Obtener(Ruta & "Fichas.aspx?Ficha=T2")
        Assert.Contains("Héctor", WebUtility.HtmlDecode(html))
        ' tipo_ficha follows the Ficha query value.
        Assert.Equal("T2", Sitio.Campo(html, "tipo_ficha"))
        Dim id = Sitio.Campo(html, "idEvaluacion")
        Assert.Equal("S", CStr(s.Metodo(Ruta & "Fichas.aspx", "validar_evaluacion", New With {.idEvaluacion = id})("__Estado")))
        ' Appending "0" gives a different id, for example "123" becomes "1230", and
        ' validar_evaluacion must answer N for it.
        Assert.Equal("N", CStr(s.Metodo(Ruta & "Fichas.aspx", "validar_evaluacion", New With {.idEvaluacion = id & "0"})("__Estado")))
    End Sub

    <Fact>
    Public Sub AutoevaluacionGuardaRespuestasYDialogo()
        Dim s = Sitio.Entrar(DocenteH)
        Dim html = s.Obtener(Ruta & "Autoevaluacion.aspx")
        Dim r = Guardar(s, "Autoevaluacion.aspx", Sitio.Campo(html, "MyRowstamp"), New Dictionary(Of String, String) From {
            {"rec_AE_P1_T", "1234D"}, {"rec_AE_P12_T", "4__1_"}, {"radio_si", "OpS"}, {"rec_AE_FUND_APORTE", "Mi aporte"},
            {"rec_AE_FUND_CONS_CONTEXT", "Contexto"}})
        Assert.Equal("", CStr(r("__error")))
        ' The returned rowstamp lets the same page save again.
        r = Guardar(s, "Autoevaluacion.aspx", CStr(r("ROWSTAMP")), New Dictionary(Of String, String) From {
            {"rec_AE_P1_T", "1234D"}, {"rec_AE_P12_T", "4__1_"}, {"radio_si", "OpS"}, {"rec_AE_FUND_APORTE", "Mi aporte 2"},
            {"rec_AE_FUND_CONS_CONTEXT", "Contexto"}})
        Assert.Equal("", CStr(r("__error")))
        html = s.Obtener(Ruta & "Autoevaluacion.aspx")
        Assert.Equal("1234D", Sitio.Campo(html, "rec_AE_P1_T"))
        ' The value saved as "4__1_" reads back with each underscore shown as a space.
        Assert.Equal("4  1 ", Sitio.Campo(html, "rec_AE_P12_T"))
        Assert.True(Marcado(html, "radio_si"))
        Assert.Equal("Mi aporte 2", Sitio.Campo(html, "rec_AE_FUND_APORTE"))
    End Sub

    <Fact>
    Public Sub GuardarDesdePaginaViejaSeRechaza()
        Dim s = Sitio.Entrar(DocenteH)
        ' A single rowstamp is read once and used for both saves below.
        Dim viejo = Sitio.Campo(s.Obtener(Ruta & "Tarea3.aspx"), "MyRowstamp")
        Dim r = Guardar(s, "Tarea3.aspx", viejo, New Dictionary(Of String, String) From {{"rec_T3_CARACT_ALUMNOS", "Primera"}})
        Assert.Equal("", CStr(r("__error")))
        ' Reusing a rowstamp that already produced a save is refused with the other-tab message,
        ' and the first save's text remains stored.
        r = Guardar(s, "Tarea3.aspx", viejo, New Dictionary(Of String, String) From {{"rec_T3_CARACT_ALUMNOS", "Pestaña vieja"}})
        Assert.Equal("Esta sesión expiró. Existe una sesión activa en otra pestaña.", CStr(r("__error")))
        Assert.Equal("Primera", Sitio.Campo(s.Obtener(Ruta & "Tarea3.aspx"), "rec_T3_CARACT_ALUMNOS"))
    End Sub

    ''' <summary>
    ''' Unlike the test above, the second writer here is another session, staff acting for the same
    ''' teacher, and the refusal message differs.
    ''' </summary>
    <Fact>
    Public Sub GuardarSobreLoQueOtraSesionGuardoSeRechaza()
        Dim docente = Sitio.Entrar(DocenteH)
        Dim viejo = Sitio.Campo(docente.Obtener(Ruta & "Tarea3.aspx"), "MyRowstamp")
        Dim personal = Sitio.Entrar("9.999.999-3")
        personal.Obtener("portada/Seleccionar.aspx")
        personal.Metodo("portada/Seleccionar.aspx", "SeleccionarDocente", New With {.rut = DocenteH})
        Dim html = personal.Obtener(Ruta & "Tarea3.aspx")
        ' Staff saves with a rowstamp from its own fresh page load, so the teacher's earlier
        ' rowstamp is out of date.
        Assert.Equal("", CStr(Guardar(personal, "Tarea3.aspx", Sitio.Campo(html, "MyRowstamp"), New Dictionary(Of String, String) From {{"rec_T3_CARACT_ALUMNOS", "Del personal"}})("__error")))
        Dim r = Guardar(docente, "Tarea3.aspx", viejo, New Dictionary(Of String, String) From {{"rec_T3_CARACT_ALUMNOS", "Del docente"}})
        Assert.Equal("Los datos fueron modificados por otra sesión. Vuelva a cargar la página.", CStr(r("__error")))
        Assert.Equal("Del personal", Sitio.Campo(docente.Obtener(Ruta & "Tarea3.aspx"), "rec_T3_CARACT_ALUMNOS"))
    End Sub

    <Fact>
    Public Sub Tarea2GuardaTipoDeEvaluacion()
        Dim s = Sitio.Entrar(DocenteH)
        Dim html = s.Obtener(Ruta & "Tarea2.aspx")
        ' rec_ID_EVALUACION is resent from the page along with the choice.
        Dim r = Guardar(s, "Tarea2.aspx", Sitio.Campo(html, "MyRowstamp"), New Dictionary(Of String, String) From {
            {"rec_ID_EVALUACION", Sitio.Campo(html, "rec_ID_EVALUACION")}, {"op_T2_TIPO_EVALUACION", "OpcionB"}, {"rec_T2_INSTRUCCION", "Instrucción"}})
        Assert.Equal("", CStr(r("__error")))
        html = s.Obtener(Ruta & "Tarea2.aspx")
        ' The posted "OpcionB" shows on reload as the OPCION2 input checked and OPCION1 unchecked.
        Assert.True(Marcado(html, "rec_T2_TIPO_EVALUACION_OPCION2"))
        Assert.False(Marcado(html, "rec_T2_TIPO_EVALUACION_OPCION1"))
        Assert.Equal("Instrucción", Sitio.Campo(html, "rec_T2_INSTRUCCION"))
    End Sub

    <Fact>
    Public Sub Tarea5SinModulo3BorraLosTextos()
        Dim s = Sitio.Entrar(DocenteH)
        Dim r = Guardar(s, "T5_Gestion_de_la_Formacion_en_Aula.aspx", Sitio.Campo(s.Obtener(Ruta & "T5_Gestion_de_la_Formacion_en_Aula.aspx"), "MyRowstamp"),
                        New Dictionary(Of String, String) From {{"op_T5_M3_OPCION", "Opcion1"}, {"rec_T5_TC_GENERAL", "General"}})
        Assert.Equal("", CStr(r("__error")))
        Dim html = s.Obtener(Ruta & "T5_Gestion_de_la_Formacion_en_Aula.aspx")
        Assert.True(Marcado(html, "rec_T5_M3_OPCION1"))
        Assert.Equal("General", Sitio.Campo(html, "rec_T5_TC_GENERAL"))
        ' Saving with Opcion2 empties rec_T5_TC_GENERAL even though "General" is sent again in the
        ' same save.
        r = Guardar(s, "T5_Gestion_de_la_Formacion_en_Aula.aspx", Sitio.Campo(html, "MyRowstamp"),
                    New Dictionary(Of String, String) From {{"op_T5_M3_OPCION", "Opcion2"}, {"rec_T5_TC_GENERAL", "General"}})
        Assert.Equal("", CStr(r("__error")))
        html = s.Obtener(Ruta & "T5_Gestion_de_la_Formacion_en_Aula.aspx")
        Assert.True(Marcado(html, "rec_T5_M3_OPCION2"))
        Assert.Equal("", Sitio.Campo(html, "rec_T5_TC_GENERAL"))
    End Sub

    <Fact>
    Public Sub DocenteEMTPGuardaLosCamposTP()
        Dim s = Sitio.Entrar("11.111.111-1")
        Dim html = s.Obtener(Ruta & "Tarea1.aspx")
        Assert.Equal("EMTP", Sitio.Campo(html, "Cod_Nivel"))
        ' rec_T1_CURSO is sent as well, to show it does not fill the TP course field, which stays
        ' empty on reload.
        Dim r = Guardar(s, "Tarea1.aspx", Sitio.Campo(html, "MyRowstamp"), New Dictionary(Of String, String) From {
            {"rec_T1_TP_MODULO", "Módulo de soldadura"}, {"rec_T1_TP_2_FECHA", "10/04"}, {"rec_T1_CURSO", "no es TP"}})
        Assert.Equal("", CStr(r("__error")))
        html = s.Obtener(Ruta & "Tarea1.aspx")
        Assert.Equal("Módulo de soldadura", Sitio.Campo(html, "rec_T1_TP_MODULO"))
        Assert.Equal("10/04", Sitio.Campo(html, "rec_T1_TP_2_FECHA"))
        Assert.Equal("", Sitio.Campo(html, "rec_T1_TP_CURSO"))
    End Sub

    <Fact>
    Public Sub PerfilDeConsultaNoGuardaLaAutoevaluacion()
        Dim s = Sitio.Entrar("8.888.888-K")
        s.Obtener("portada/Seleccionar.aspx")
        s.Metodo("portada/Seleccionar.aspx", "SeleccionarDocente", New With {.rut = DocenteH})
        Dim html = s.Obtener(Ruta & "Autoevaluacion.aspx")
        ' This profile's page carries acceso "V".
        Assert.Equal("V", Sitio.Campo(html, "acceso"))
        Dim r = Guardar(s, "Autoevaluacion.aspx", Sitio.Campo(html, "MyRowstamp"), New Dictionary(Of String, String) From {{"rec_AE_P1_T", "1111I"}})
        ' The save reply's __datefinal is "N" for this profile.
        Assert.Equal("N", CStr(r("__datefinal")))
    End Sub

    ''' <summary>
    ''' Builds the upload as multipart form fields plus the file as UTF-8 bytes. idDocumento "0"
    ''' adds a document, an existing id replaces it. idTabla Nothing falls back to the page's
    ''' rec_ID_TABLA. The reply is read synchronously and unwrapped from "d".
    ''' </summary>
    Private Shared Function Subir(s As Sitio, html As String, idDocumento As String, nombre As String, contenido As String, Optional idTabla As String = Nothing) As JToken
        Dim datos As New MultipartFormDataContent()
        datos.Add(New StringContent(Sitio.Campo(html, "rec_NOMBRE_TABLA")), "rec_NOMBRE_TABLA")
        datos.Add(New StringContent(If(idTabla, Sitio.Campo(html, "rec_ID_TABLA"))), "rec_ID_TABLA")
        datos.Add(New StringContent(idDocumento), "rec_ID_DOCUMENTO")
        datos.Add(New StringContent("REC"), "rec_NOMBRE_CAMPO")
        datos.Add(New StringContent(Sitio.Campo(html, "Id_Aplicacion")), "Id_Aplicacion")
        datos.Add(New StringContent("REC"), "tipoMaterial")
        datos.Add(New ByteArrayContent(Encoding.UTF8.GetBytes(contenido)), "archivo", nombre)
        Return JObject.Parse(s.Cliente.PostAsync(Ruta & "SubirDocumento.ashx", datos).Result.Content.ReadAsStringAsync().Result)("d")
    End Function

    Private Shared Function Lista(s As Sitio, html As String) As String
        ' CInt throws if rec_ID_TABLA is not numeric. The list markup comes back in __body.
        Return CStr(s.Metodo(Ruta & "Tarea4.aspx", "cargarTabla", New With {.nombreTabla = "T4", .idTabla = CInt(Sitio.Campo(html, "rec_ID_TABLA")), .tipoMaterial = "REC"})("__body"))
    End Function

    <Fact>
    Public Sub AdjuntoSeSubeDescargaReemplazaYElimina()
        Dim s = Sitio.Entrar(DocenteH)
        Dim html = s.Obtener(Ruta & "Tarea4.aspx")
        ' A 32-hex-digit name with no hyphens, so files left by other runs cannot match the
        ' Contains and DoesNotContain checks.
        Dim nombre = Guid.NewGuid().ToString("N")
        Dim r = Subir(s, html, "0", nombre & "-1.txt", "uno")
        Assert.Equal("", CStr(r("__error")))
        Dim id = CStr(r("__ID_DOCUMENTO"))
        Assert.Contains(nombre & "-1.txt", Lista(s, html))

        ' Uploading again under the returned id replaces the file: the list then shows -2 and no
        ' longer -1.
        Assert.Equal("", CStr(Subir(s, html, id, nombre & "-2.txt", "dos")("__error")))
        Dim cuerpo = Lista(s, html)
        Assert.Contains(nombre & "-2.txt", cuerpo)
        Assert.DoesNotContain(nombre & "-1.txt", cuerpo)

        Dim d = s.Metodo(Ruta & "Fichas.aspx", "DescargaDocumento", New With {.idDocumento = id})
        Assert.Equal("", CStr(d("__error")))
        ' The fields returned by DescargaDocumento are passed to Descargar with Tipo 0, and the
        ' body is the replacing file's content.
        Dim archivo = s.Descargar(New Dictionary(Of String, String) From {
            {"Tipo", "0"}, {"Ano", CStr(d("__ano"))}, {"Evaluacion", CStr(d("__eval"))}, {"NombreServidor", CStr(d("__servidor"))},
            {"NombreCliente", CStr(d("__cliente"))}}).Content.ReadAsStringAsync().Result
        Assert.Equal("dos", archivo)

        Dim e = s.Metodo(Ruta & "Fichas.aspx", "EliminarDocumento", New With {.idDocumento = id, .idTabla = Sitio.Campo(html, "rec_ID_TABLA"), .Tabla = "T4", .idApliccion = "294"})
        Assert.Equal("", CStr(e("__error")))
        ' After deletion the name is absent from the list, and a download request reports that the
        ' teacher has no documents.
        Assert.DoesNotContain(nombre, Lista(s, html))
        Assert.Equal("Docente no tiene documentos.", CStr(s.Metodo(Ruta & "Fichas.aspx", "DescargaDocumento", New With {.idDocumento = id})("__error")))
    End Sub

    <Fact>
    Public Sub ImagenDeDesempenoSoloSiExisteElArchivo()
        Dim s = Sitio.Entrar(DocenteH)
        ' DesEsp holds an image path on Tarea1 and is empty on Tarea3.
        Assert.Equal("../../Archivos/QME_T1EM_2019.png", Sitio.Campo(s.Obtener(Ruta & "Tarea1.aspx"), "DesEsp"))
        Assert.Equal("", Sitio.Campo(s.Obtener(Ruta & "Tarea3.aspx"), "DesEsp"))
    End Sub

End Class
