' Shows a teacher the progress of their self-evaluation and prepares the files used to download
' it. On the first load, Page_Load reads two BOSET objects through the BOSession held in session,
' and writes a summary table of twelve questions and the professional-dialogue choice into
' TablaAvanceAE. Informe_AvanceAE builds a detailed report with Avance_AE and keeps it in
' Session("AvanceAE"). GuardarHTML writes that stored HTML to a file, so Informe_AvanceAE must run
' first in the same session. descargaPDFAE delegates PDF generation to ClassAvancePFAE and then
' updates the progress state. Each AE_P answer string holds four indicator characters followed by
' one performance-level letter.
Imports System.Web
Imports System.Web.Services

Imports Solex.Base.DataAccess
Imports Solex.Base.Comun

Imports System.IO
Imports System.Text
Imports System.Configuration
Imports Newtonsoft.Json

''' <summary>
''' Code-behind page whose shared web methods get all their state from the ASP.NET session, because
''' they have no page instance.
''' </summary>
Public Class AvanceAutoevaluacion
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Taken from Session("MySession") on the first load and used to request both BOSET objects
    ''' that Page_Load fills.
    ''' </summary>
    Private myBoSession As BOSession
    ''' <summary>
    ''' BOSET for application 83, cached in session under "83_Boset" so it lasts across requests and
    ''' descargaPDFAE can reuse it.
    ''' </summary>
    Private myBoSet As BOSET
    ''' <summary>
    ''' BOSET 290, which holds the self-evaluation answer columns (AE_P1 to AE_P12, AE_OPCION_DP,
    ''' AE_FUND_APORTE) that are read to build the summary.
    ''' </summary>
    Private myBosetAE As BOSET
    ''' <summary>
    ''' Used as the prefix of the session key "83_Boset". descargaPDFAE repeats the same number
    ''' locally, so the two values must stay equal.
    ''' </summary>
    Private Aplicacion_Id As Integer = 83
    ''' <summary>
    ''' View name assigned as CurrentTable of the cached BOSET before it is filtered and filled.
    ''' </summary>
    Private TablaMaestra As String = "PD_CLT_ESTADO_AVANCE_PF_AE_view"

    ''' <summary>
    ''' Builds the summary only when the request is not a postback. The Rut_Docente hidden field is
    ''' refreshed on every request, including postbacks.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Nivel As String = String.Empty
        Dim Habilitar_Descarga As String = String.Empty
        If Not Page.IsPostBack Then
            myBoSession = CType(Session("MySession"), BOSession)
            ' The first visit creates the BOSET and turns its filter on. Later visits reuse the
            ' cached object and clear its SelectedIDs, so an earlier selection does not carry
            ' over.
            If CType(Session(Aplicacion_Id & "_Boset"), BOSET) Is Nothing Then
                Session(Aplicacion_Id & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Aplicacion_Id, True)
                CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyFilter = True
            Else
                CType(Session(Aplicacion_Id & "_Boset"), BOSET).SelectedIDs.Clear()
            End If

            ' Reads the cached BOSET back through HttpContext, which points to the same session
            ' object that the lines above created or cleared.
            myBoSet = CType(HttpContext.Current.Session(Aplicacion_Id & "_Boset"), BOSET)
            myBoSet.CurrentTable = TablaMaestra
            ' Session values are concatenated into the filter text as they are, with no quotes.
            myBoSet.SearchFilter = "RUT = " & Session("RUT_DOCENTE")
            myBoSet.SearchFilter = "ID_EVALUACION = " & Session("IdEvaluacion")
            myBoSet.FillBoset(4)


            ' A fresh BOSET 290 is requested on each first load and is not cached. ApplyTop is
            ' turned off before filling it by the current evaluation id.
            myBosetAE = myBoSession.GetBoset(290, True)
            myBosetAE.ApplyTop = False
            myBosetAE.SearchFilter = "ID_EVALUACION =" & Session("IdEvaluacion")
            myBosetAE.FillBoset(4)


            Dim strHTML As New StringBuilder
            ' The parameter value comes back as text. The comparison with 1 relies on VB's
            ' implicit string-to-number conversion, and only a match makes the PDF download
            ' container visible.
            Habilitar_Descarga = myBoSet.ExecuteScalar("select valor from bo_parametros where parametro='HABILITAR DESCARGA PDF AUTOEVALUACION'")
            If Habilitar_Descarga = 1 Then
                Mostrar_Avance_PDF_AE.Style.Add("display", "normal")
            End If


            Dim varCelTitulo As Integer = 0
            Dim varCelTitulo2 As String = ""

            ' With no answer rows, the table is not built and a single "no information yet"
            ' message is shown instead.
            If myBosetAE.RowCount > 0 Then


                Dim resRespuesta() As String

                ' The header has four columns. Each data row fills them with a domain cell (only
                ' on some rows), the question number, and the two cells returned by
                ' ValidacionTextoRespuesta.
                strHTML.Append("<table class='ResultadosTabla' width='100%' cellspacing='0' cellpadding='0'>")
                strHTML.Append("<tr>")
                strHTML.Append("<td colspan='1'>Dominio</td>")
                strHTML.Append("<td colspan='1'>Pregunta</td>")
                strHTML.Append("<td colspan='1'>Indicadores</td>")
                strHTML.Append("<td colspan='1'>Nivel de desempeño</td>")
                strHTML.Append("</tr>")

                ' Questions 1 to 12 map to columns AE_P1 to AE_P12. Every third question starts a
                ' new domain, so A covers 1–3, B 4–6, C 7–9 and D 10–12.
                For i = 1 To 12

                    varCelTitulo2 = ""

                    ' Type 1 always returns two cells: indicator completeness at index 0 and
                    ' performance level at index 1.
                    resRespuesta = ValidacionTextoRespuesta(myBosetAE.GetString("AE_P" & i.ToString), 1)
                    ' Only the first question of each domain emits a domain cell with rowspan 3.
                    ' For example, at i = 5 varCelTitulo2 stays empty because the B cell from row
                    ' 4 already spans rows 4, 5 and 6.
                    If i = 1 Then
                        varCelTitulo2 = "<td class='tituloDominioAvanceAE' rowspan='3'><b>A</b></td>"
                    End If
                    If i = 4 Then
                        varCelTitulo2 = "<td class='tituloDominioAvanceAE' rowspan='3'><b>B</b></td>"
                    End If
                    If i = 7 Then
                        varCelTitulo2 = "<td class='tituloDominioAvanceAE' rowspan='3'><b>C</b></td>"
                    End If
                    If i = 10 Then
                        varCelTitulo2 = "<td class='tituloDominioAvanceAE' rowspan='3'><b>D</b></td>"
                    End If

                    ' The row has no cell of its own for the domain column when varCelTitulo2 is
                    ' empty, which keeps the rowspan layout aligned.
                    strHTML.Append("<tr>" & varCelTitulo2 & "<td style='text-align:center; font-weight:bold;'>" & i.ToString & "</td>" & resRespuesta(0) & resRespuesta(1) & "</tr>")

                    varCelTitulo2 = ""

                Next

                strHTML.Append("<tr>")
                strHTML.Append("<td class ='tituloDominio_PregAvanceAE' colspan='4' align='center'><b>A partir de la reflexión que hizo para autoevaluarse:</b></td>")
                strHTML.Append("</tr>")

                strHTML.Append("<tr>")
                ' The comparison is case-sensitive with "S". Any other value, including an empty
                ' one, shows "No" and skips the row for the question to the directors.
                If myBosetAE.GetString("AE_OPCION_DP") = "S" Then
                    strHTML.Append("<td class ='tituloDominio_PregAvanceAE' colspan='3'><b>Completa sección de Diálogo Profesional</b></td>" & "<td>Sí</td>")
                    strHTML.Append("</tr>")
                    strHTML.Append("<tr>")
                    strHTML.Append("<td class ='tituloDominio_PregAvanceAE' colspan='3'><b>Plantee a sus directivos una inquietud, pregunta o idea, que usted encuentra importante para su práctica pedagógica o para el aprendizaje de sus estudiantes.</b></td>")

                    resRespuesta = Nothing

                    ' Type 2 returns a single cell, so only index 0 exists. It reports whether the
                    ' text box has content and never shows the text itself.
                    resRespuesta = ValidacionTextoRespuesta(myBosetAE.GetString("AE_FUND_APORTE"), 2)
                    strHTML.Append(resRespuesta(0) & "</tr>")
                Else
                    strHTML.Append("<td class ='tituloDominio_PregAvanceAE' colspan='3'><b>Completa sección de Diálogo Profesional</b></td>" & "<td>No</td>")
                    strHTML.Append("</tr>")
                End If

                strHTML.Append("</table><br/><br/>")

                resRespuesta = Nothing
            Else
                strHTML.Append("<div class='sinEvaluacionAvanceAE'>" & "Aún no se ha ingresado información en su Autoevaluación." & "</div>")

            End If

            ' Writes the whole HTML string in one assignment. On a postback this line is not
            ' reached, so the table is not rebuilt.
            TablaAvanceAE.InnerHtml = strHTML.ToString

        End If

        ' Copies the teacher RUT into the hidden field outside the IsPostBack check, so client
        ' script can always read it.
        Rut_Docente.Value = Session("RUT_DOCENTE")

    End Sub


    ''' <summary>
    ''' Función para obtener si una respuesta solicitada de la autovaluación esta vacío
    ''' </summary>
    ''' <param name="strRespuesta">Respuesta a evaluar</param>
    ''' <param name="tipoPregunta">Tipo de pregunta : 1 -> del cuestionario , 2 -> pregunta del tipo opinión sacada de la sección de diálogo profésional de la autoevaluación</param>
    ''' <returns>String indicando si está vacío o no</returns>
    ''' <remarks></remarks>
    Public Shared Function ValidacionTextoRespuesta(ByVal strRespuesta As String, ByVal tipoPregunta As Integer) As String()
        ' With tipoPregunta = 1 the input must be empty or have at least five characters:
        ' positions 0–3 are indicators and position 4 is the level. For example, "12 4C" has a
        ' space at position 2, which gives "Indicadores incompletos", and "C" gives "Competente".
        ' Any other tipoPregunta returns a one-element array that only says whether the text is
        ' empty.
        Dim strResultado() As String = Nothing
        If tipoPregunta = 1 Then
            Dim strCaracter As String = ""
            Dim contadorEspacio As Integer = 0
            Dim varIterador As Integer
            strResultado = New String() {"", ""}

            ' VB string comparison treats Nothing as "", so a null column value takes the empty
            ' branch below.
            If strRespuesta <> "" Then
                For varIterador = 1 To 4
                    ' Indexing a String gives a Char, which is stored as a one-character string so
                    ' it can be compared with " ".
                    strCaracter = strRespuesta(varIterador - 1)

                    ' A space marks an unanswered indicator. Any space among the first four
                    ' positions makes the indicators count as incomplete.
                    If strCaracter = " " Then
                        contadorEspacio = contadorEspacio + 1
                    End If
                Next

                If contadorEspacio = 0 Then
                    strResultado(0) = "<td colspan='1'>" & "Indicadores completos" & "</td>"
                Else
                    strResultado(0) = "<td colspan='1' class='td_IndicadoresIncompletosAvanceAE'>" & "Indicadores incompletos" & "</td>"
                End If

                ' The fifth character holds the level. A space means no level was chosen.
                strCaracter = strRespuesta(4)

                If strCaracter = " " Then
                    strResultado(1) = "<td colspan='1' class='td_SinRespuestaAvanceAE'>" & "Sin respuesta" & "</td>"
                Else
                    ' ToUpper makes the letter match case-insensitive. A character other than I,
                    ' B, C or D leaves index 1 as "", so the row gets no level cell.
                    If strCaracter.ToUpper = "I" Then
                        strResultado(1) = "<td colspan='1'>" & "Insatisfactorio" & "</td>"
                    End If
                    If strCaracter.ToUpper = "B" Then
                        strResultado(1) = "<td colspan='1'>" & "Básico" & "</td>"
                    End If
                    If strCaracter.ToUpper = "C" Then
                        strResultado(1) = "<td colspan='1'>" & "Competente" & "</td>"
                    End If
                    If strCaracter.ToUpper = "D" Then
                        strResultado(1) = "<td colspan='1'>" & "Destacado" & "</td>"
                    End If
                End If

            Else
                ' An empty answer string means nothing was entered, so both cells get the styles
                ' for incomplete and unanswered.
                strResultado(0) = "<td colspan='1' class='td_IndicadoresIncompletosAvanceAE'>" & "Indicadores incompletos" & "</td>"
                strResultado(1) = "<td colspan='1' class='td_SinRespuestaAvanceAE'>" & "Sin respuesta" & "</td>"
            End If

        Else
            If strRespuesta <> "" Then
                ' A non-empty string counts as having text, even if it holds only spaces.
                strResultado = New String() {"<td colspan='1'>" & "Recuadro tiene texto" & "</td>"}
            Else
                strResultado = New String() {"<td colspan='1'  class='td_IndicadoresIncompletosAvanceAE'>" & "Recuadro SIN texto" & "</td>"}
            End If

        End If


        Return strResultado
    End Function

    ''' <summary>
    ''' Writes the report HTML stored in Session("AvanceAE") to a file named after the session id,
    ''' so each session overwrites only its own file. If Informe_AvanceAE has not run, the value is
    ''' Nothing and concatenates as an empty body. The result is a JSON-like string built by hand
    ''' with a "d" wrapper, an empty __error and the file name in __NombreServidor.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function GuardarHTML() As String
        Dim strResultado As String = String.Empty
        Try
            Dim html As String = HttpContext.Current.Session("AvanceAE")
            Dim ruta As String = ConfigurationManager.AppSettings("pathDescargar")
            ' The folder comes from the pathDescargar setting and is joined by plain
            ' concatenation, so that setting must end with a path separator.
            Dim nombreArchivo As String = "AvanceAE_" & HttpContext.Current.Session.SessionID & ".html"

            'sw sirve para escribir el html y convertirlo a pdf
            Dim sw As StreamWriter = New StreamWriter(ruta & nombreArchivo)

            With sw
                ' Wraps the stored fragment in a full HTML document with UTF-8 meta and the
                ' ResultadosTabla/ResultadoDetalle styles, because the report markup uses those
                ' class names.
                .WriteLine("<html> " & _
                           "<head> " & _
                           "<style>  " & _
                               "<!--" & _
                               ".ResultadosTabla {border-collapse: collapse;" & _
                               "font-family:" & _
                               "}" & _
                               ".ResultadoDetalle {border-right: gray 1px solid;" & _
                               "border-top: gray 1px solid;" & _
                               "border-left: gray 1px solid;" & _
                               "border-bottom: gray 1px solid;" & _
                               "padding: 3px;" & _
                               "}-->" & _
                           " </style> " & _
                           "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" /> " & _
                           "<title>" & nombreArchivo & "</title> " & _
                           "</head> " & _
                           "" & _
                           "<body style='font-family: segoe ui,Arial,sans-serif;'> " & html & " </body> " & _
                           "" & _
                           "</html>")
                ' Close flushes the buffered text to disk before the file name is returned to the
                ' caller.
                .Close()
            End With

            ' Each value goes through Serialize with StringEscapeHandling.EscapeHtml before it is
            ' put into the JSON text. An empty __error tells the client that the call succeeded.
            strResultado = "{""d"":{""__error"":" & Serialize("", StringEscapeHandling.EscapeHtml) & ","
            strResultado = strResultado & """__NombreServidor"":" & Serialize(nombreArchivo, StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            ' On failure only __error is returned and __NombreServidor is left out, so the client
            ' must check __error first.
            strResultado = "{""d"":{""__error"":" & Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return strResultado
    End Function

    ''' <summary>
    ''' GenerarAvanceAE returns "error|file name". A non-empty first part is returned as __error,
    ''' and the state is not updated. Otherwise ID_ESTADO_INFORME_AE is set to 3 for the current
    ''' evaluation and the file name is returned. The update runs through the BOSET cached by
    ''' Page_Load under "83_Boset".
    ''' </summary>
    <WebMethod()> _
    Public Shared Function descargaPDFAE() As String
        Dim varStrResultado As String = String.Empty
        ' A Shared method cannot read the instance field Aplicacion_Id, so the value is repeated
        ' here and must match it.
        Dim varAplicacionId As Integer = 83
        Dim varBoSet As BOSET

        Try
            Dim varClassAvancePFAE As New ClassAvancePFAE
            varBoSet = CType(HttpContext.Current.Session(varAplicacionId & "_Boset"), BOSET)
            ' CInt turns a missing IdEvaluacion (Nothing) into 0.
            Dim varResultadoEvento As String = varClassAvancePFAE.GenerarAvanceAE(CInt(HttpContext.Current.Session("IdEvaluacion")))
            ' The second part is read before the error check, so a result without "|" raises an
            ' exception, which is reported through the Catch below.
            Dim varNombreServidor As String = varResultadoEvento.Split("|")(1)
            If varResultadoEvento.Split("|")(0) <> "" Then
                varStrResultado = "{""d"":{""__error"":" & Serialize(varResultadoEvento.Split("|")(0), StringEscapeHandling.EscapeHtml) & "}}"
                ' Exit Try leaves the block with the error JSON already set, which skips the state
                ' update.
                Exit Try
            End If

            ' Runs only after a successful generation, so the state changes only when a file name
            ' exists.
            varBoSet.ExecuteNonQuery("UPDATE PD_ESTADO_AVANCE SET ID_ESTADO_INFORME_AE = 3 WHERE ID_EVALUACION = " & HttpContext.Current.Session("IdEvaluacion"))
            varStrResultado = "{""d"":{""__error"":" & Serialize("", StringEscapeHandling.EscapeHtml) & ","
            varStrResultado = varStrResultado & """__NombreServidor"":" & Serialize(varNombreServidor, StringEscapeHandling.EscapeHtml) & "}}"
        Catch ex As Exception
            varStrResultado = "{""d"":{""__error"":" & Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return varStrResultado
    End Function

    ''' <summary>
    ''' Builds the detailed report for the evaluation in session, keeps the HTML in
    ''' Session("AvanceAE") for GuardarHTML, and returns it as __body in the same JSON-like form as
    ''' the other web methods.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function Informe_AvanceAE() As String
        Dim strResultado As String = String.Empty
        Dim htmlString As String = String.Empty
        Dim myBoSession As BOSession
        Dim myBosetInformeAE As BOSET

        Dim totExito As String = String.Empty
        ' The conversion runs before the Try, so a session value that cannot be converted is not
        ' turned into an __error response.
        Dim IdEvaluacion As Integer = CInt(HttpContext.Current.Session("IdEvaluacion"))

        Try
            myBoSession = CType(HttpContext.Current.Session("MySession"), BOSession)
            ' Requests its own BOSET 290 with the same settings Page_Load uses. It does not depend
            ' on any object cached by the page.
            myBosetInformeAE = myBoSession.GetBoset(290, True)
            myBosetInformeAE.ApplyTop = False
            myBosetInformeAE.SearchFilter = "ID_EVALUACION =" & IdEvaluacion
            myBosetInformeAE.FillBoset(4)
            ' htmlString starts empty and Avance_AE appends to it through ByRef. With no rows it
            ' stays empty, and an empty body is stored and returned.
            Avance_AE(htmlString, myBosetInformeAE)

            ' GuardarHTML reads this value later, which is why the report must be built before the
            ' file is saved.
            HttpContext.Current.Session("AvanceAE") = htmlString

            strResultado = "{""d"":{""__error"":" & Serialize("", StringEscapeHandling.EscapeHtml) & ","
            strResultado = strResultado & """__body"":" & Serialize(htmlString, StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            strResultado = "{""d"":{""__error"":" & Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return strResultado
    End Function


    ''' <summary>
    ''' Funcion que retorna un arreglo con una cadena vacia por cada nombre de posición
    ''' : La función si existe un valor distinto a vacio dentro de la respuesta retorna un string: Básico, Competente, Destacado, Inicial, En desarrollo, Instalado, No sé / No aplica
    ''' </summary>
    ''' <param name="strRespuesta">Respuesta Almacenada de la firma del documento por cada una de las preguntas que respondio el evaluador</param>
    ''' <returns>Arreglo de strings con las respuesta</returns>
    ''' <remarks></remarks>
    Public Shared Function obtenerNombreRespuestas(ByVal strRespuesta As String) As String()
        ' Maps each character of an answer string to a label in a five-slot array. Positions 0–3
        ' use the digits 1–4, and position 4 uses the letters I/B/C/D. For example, "123 B" gives
        ' Inicial, En desarrollo, Instalado, "", Básico. The input is expected to have at most
        ' five characters. An empty string returns five empty labels.
        Dim resRespuesta() As String = {"", "", "", "", ""}
        Dim strCaracter As String = ""

        For varIterador = 0 To strRespuesta.Length - 1
            ' Upper-casing lets lowercase level letters match. Digits are not affected.
            strCaracter = strRespuesta(varIterador).ToString.ToUpper

            ' Only the fifth position is a performance level. The first four are indicator
            ' frequencies, so the same character means different things depending on its position.
            If varIterador = 4 Then
                If strCaracter = "I" Then
                    resRespuesta(varIterador) = "Insatisfactorio"
                End If
                If strCaracter = "B" Then
                    resRespuesta(varIterador) = "Básico"
                End If
                If strCaracter = "C" Then
                    resRespuesta(varIterador) = "Competente"
                End If
                If strCaracter = "D" Then
                    resRespuesta(varIterador) = "Destacado"
                End If
            Else
                If strCaracter = "1" Then
                    resRespuesta(varIterador) = "Inicial"
                End If
                If strCaracter = "2" Then
                    resRespuesta(varIterador) = "En desarrollo"
                End If
                If strCaracter = "3" Then
                    resRespuesta(varIterador) = "Instalado"
                End If
                If strCaracter = "4" Then
                    resRespuesta(varIterador) = "No sé / No aplica"
                End If
            End If
        Next

        Return resRespuesta
    End Function

    ''' <summary>
    ''' Returns seven texts for questions "1" to "12". Index 0 is the title, 1 and 2 are the row
    ''' labels for indicator pairs, and 3–6 are the indicator texts that match answer positions 0–3.
    ''' Any other value returns Nothing. The texts contain &lt;b&gt; markup and are inserted into
    ''' the report without encoding.
    ''' </summary>
    Public Shared Function obtenerListadoPreguntasTabla(ByVal varNumPregunta As String) As String()
        Dim resArreglo() As String = Nothing
        Select Case varNumPregunta
            Case "1"
                resArreglo = New String() {"1.-¿Conozco las características, conocimientos y experiencias de mis estudiantes?",
                                           "En mi trabajo <b>durante este semestre...</b>",
                                           "Cuando pienso en <b>mis estudiantes</b>, he observado que...",
                                           "Preparo mis clases considerando las fortalezas y debilidades de mis estudiantes.",
                                           "Establezco relaciones entre los contenidos abordados y el contexto familiar y cultural de mis estudiantes.",
                                           "Pueden aportar desde sus experiencias en las actividades propuestas.",
                                           "Pueden comprender los contenidos e involucrarse en las actividades, independiente de sus distintos ritmos de aprendizaje."}
            Case "2"
                resArreglo = New String() {"2.-¿Tengo en cuenta las características de mis estudiantes y el marco curricular cuando planifico mis clases?",
                                           "En las clases que he realizado <b>durante este semestre...</b>",
                                           "Cuando pienso en <b>mis estudiantes</b>, he observado que...",
                                           "Selecciono actividades y recursos variados para involucrar a todos mis estudiantes.",
                                           "Planifico actividades que abordan los contenidos y habilidades desde distintas perspectivas.",
                                           "Se motivan con las actividades propuestas, realizándolas con interés.",
                                           "Logran comprender un mismo contenido desde distintas perspectivas."}
            Case "3"
                resArreglo = New String() {"3.-¿Mis evaluaciones son coherentes con lo planificado y permiten a todos mis estudiantes demostrar lo aprendido?",
                                           "<b>Durante este semestre...</b>",
                                           "Las <b>evaluaciones que aplico</b> (formativas y/o sumativas)...",
                                           "Diseño estrategias de evaluación coherentes con lo trabajado en clases.",
                                           " Diseño diversas instancias de evaluación para que todos mis estudiantes puedan demostrar lo aprendido.",
                                           "Me permiten hacer adecuaciones durante el proceso de aprendizaje.",
                                           "Me permiten conocer el nivel de logro de mis estudiantes."}
            Case "4"
                resArreglo = New String() {"4.-¿Promuevo un clima de aceptación, confianza y respeto entre mis estudiantes?",
                                           "En las clases que he realizado <b>durante este semestre...</b>",
                                           "Cuando pienso en <b>mis estudiantes</b>, he observado que...",
                                           "Genero un espacio de confianza donde todos pueden plantear sus puntos de vista.",
                                           "Estimulé que mis estudiantes se conozcan y valoren sus diferencias.",
                                           "Participan y aportan en las actividades sin miedo a equivocarse.",
                                           "Escuchan atentamente las intervenciones de sus compañeros y las mías."}
            Case "5"
                resArreglo = New String() {"5.-¿Tengo altas expectativas de todos mis estudiantes?",
                                           "En las clases que he realizado <b>durante este semestre...</b>",
                                           "Cuando pienso en <b>mis estudiantes</b>, he observado que...",
                                           "Estimulé el esfuerzo y la perseverancia para realizar trabajos de alta calidad.",
                                           "Me preocupo de estimular su curiosidad y vincularla con lo que estamos viendo en clases.",
                                           "Trabajan de manera autónoma, opinan y buscan sus propias soluciones.",
                                           "Saben que creo en ellos y confío en que pueden desarrollar al máximo su potencial."}

            Case "6"
                resArreglo = New String() {"6.-¿Promuevo normas de convivencia en el aula?",
                                           "En las clases que he realizado <b>durante este semestre...</b>",
                                           "Cuando pienso en <b>mis estudiantes</b>, he observado que...",
                                           "Genero acuerdos y normas de convivencia junto a mis estudiantes.",
                                           "Abordo los quiebres de convivencia (ej. peleas, interrupciones a la clase, etc.) como una oportunidad de aprendizaje.",
                                           "Entienden que las normas y acuerdos favorecen el aprendizaje de todos.",
                                           "Trabajan en un ambiente organizado que les permite concentrarse en las actividades."}
            Case "7"
                resArreglo = New String() {"7.-¿Suelo utilizar estrategias de enseñanza que son desafiantes y significativas para mis estudiantes?",
                                           "En las clases que he realizado <b>durante este semestre...</b>",
                                           "Cuando pienso en <b>mis estudiantes</b>, he observado que...",
                                           "Utilizo variados recursos para lograr un aprendizaje que sea significativo.",
                                           "Propongo a mis estudiantes que apliquen lo aprendido a situaciones nuevas.",
                                           "Se mantienen interesados en las actividades y contenidos que les planteo.",
                                           "Buscan activamente distintas soluciones a los desafíos que les planteo."}
            Case "8"
                resArreglo = New String() {"8.-¿Aprovecho el tiempo disponible en mis clases, dedicándolo al aprendizaje de mis estudiantes? ",
                                           "En las clases que he realizado <b>durante este semestre...</b>",
                                           "Cuando pienso en <b>mis estudiantes</b>, he observado que...",
                                           "Ocupo el tiempo de la clase en actividades que contribuyen directamente al aprendizaje.",
                                           "Voy adaptando los tiempos planificados de acuerdo a los avances y dificultades que observo en mis estudiantes.",
                                           "La mayor parte del tiempo se encuentran activos y ocupados en las actividades propias de la clase.",
                                           "Pueden realizar las actividades de acuerdo a sus ritmos de aprendizaje."}
            Case "9"
                resArreglo = New String() {"9.-¿Suelo utilizar estrategias que promueven el desarrollo del pensamiento de mis estudiantes?",
                "En las clases que he realizado <b>durante este semestre...</b>",
                "Cuando pienso en <b>mis estudiantes</b>, he observado que...",
                "Realizo actividades que favorecen el pensamiento crítico y reflexivo de mis estudiantes y no solo la transmisión de contenidos.",
                "Aprovecho los errores de mis estudiantes como oportunidades para enriquecer su aprendizaje.",
                "Demuestran una actitud curiosa, crítica y reflexiva.",
                "Son capaces de plantear opiniones o hacer propuestas autónomas y/o creativas."}
            Case "10"
                ' Index 2 is empty for question 10 because Avance_AE uses only the label at index
                ' 1 for this question, spanning all four indicators.
                resArreglo = New String() {"10.-¿Analizo y reflexiono regularmente sobre mi práctica?",
                "En <b>mi práctica</b> como docente...",
"",
"Converso con colegas para ayudarme a reflexionar sobre mi quehacer como docente.",
"Busco activamente oportunidades para desarrollar áreas en las que necesito mayor información o apoyo.",
"Ajusto mis planificaciones a partir de los aprendizajes que están logrando mis alumnos.",
"Analizo el nivel de participación e interés de mis estudiantes para adaptar mis metodologías."}
            Case "11"
                resArreglo = New String() {"11.-¿Construyo relaciones colaborativas y de equipo con mis colegas?",
                "En <b>mi práctica</b> como docente...",
                "Cuando pienso en la percepción que tienen <b>mis colegas</b> de mi...",
"Pido opiniones o consejos a colegas, coordinadores o directivos cuando enfrento un problema.",
"Trabajo en colaboración con otros colegas, diseñando o implementando ideas o proyectos.",
"Mis colegas consideran que estoy disponible para escucharlos y apoyarlos en su práctica pedagógica.",
"Mis colegas consideran que soy un aporte en instancias de reflexión y trabajo grupal."}
            Case "12"
                resArreglo = New String() {"12.-¿Me preocupo por orientar y apoyar a mis alumnos en su desarrollo personal?",
                "En <b>mi práctica</b> como docente...",
                "Cuando pienso en <b>mis estudiantes</b>, he observado que...",
"Identifico y destaco las fortalezas y logros de mis estudiantes.",
"Busco cómo apoyar a mis estudiantes de acuerdo a las necesidades que veo en ellos, ya sea directamente o a través de otros.",
"Mis estudiantes han compartido conmigo sus intereses y motivaciones.",
"Mis estudiantes han compartido conmigo sus necesidades de apoyo o dificultades."}
        End Select
        Return resArreglo
    End Function


    ''' <summary>
    ''' Subrutina que arma el formato HTML para el cuadro de la sección de avance del dashboard
    ''' </summary>
    ''' <param name="html">Contiene el formato del cuadro de la sección de avance en formato HTML</param>
    ''' <param name="myBosetAE">Contiene la información de la sección de autoevaluación</param>
    ''' <remarks></remarks>
    Public Shared Sub Avance_AE(ByRef html As String, ByVal myBosetAE As BOSET)
        ' When the BOSET has rows, appends the teacher data table, twelve question tables (domains
        ' A–D), contextual considerations and the professional dialogue section to html. With no
        ' rows, html is left unchanged.
        If myBosetAE.RowCount > 0 Then
            ' The download date comes from GetDBDate rather than the web server clock.
            Dim FechaDescarga As String = myBosetAE.GetDBDate
            ' ASP.NET session keys are case-insensitive, so "Rut_Docente" reads the same value
            ' Page_Load reads as "RUT_DOCENTE".
            Dim RutDocente As String = HttpContext.Current.Session("Rut_Docente") & "-" & HttpContext.Current.Session("Rut_DV")
            Dim NombreDocente As String = HttpContext.Current.Session("Nombre_Docente")
            Dim Asignatura As String = HttpContext.Current.Session("Nivel") & "-" & HttpContext.Current.Session("Subsector")

            Dim varRespuestas() As String
            Dim varPreguntas() As String
            html &=
           "<table class='ResultadosTabla'>"

            html &= "<tr style ='height:40px'>" & _
                    " <td> <b>Datos Docente </b> </br> </td>" & _
                    " </tr>"

            ' Teacher data from the session is HTML-encoded before it is inserted. The date below
            ' is inserted as it is.
            html &= "<tr>" & _
                    "<td Class='ResultadoDetalle'> <b> Nombre:</b> " & HttpUtility.HtmlEncode(NombreDocente) & "</td>" & _
                    "<td Class='ResultadoDetalle'> <b> Rut:</b> " & HttpUtility.HtmlEncode(RutDocente) & "</td>" & _
                    "</tr>"

            html &= "<tr>" & _
                    "<td Class='ResultadoDetalle'> <b> Asignatura: </b>" & HttpUtility.HtmlEncode(Asignatura) & "</td>" & _
                    "<td Class='ResultadoDetalle'> <b> Fecha Descarga: </b>" & FechaDescarga & "</td>" & _
                    "</tr>"

            html &= "</table></br>"
            varRespuestas = Nothing
            varPreguntas = Nothing
            Dim strCF As String = ""
            Dim varContador As String = ""
            ' Iterations 1–12 render the questions, 13 renders contextual considerations and 14
            ' renders professional dialogue. The order matters, because iteration 14 reuses the
            ' arrays set at 13.
            For varIterador = 1 To 14
                strCF = ""

                If varIterador > 12 Then
                    ' Both free-text answers are HTML-encoded because they are typed by the
                    ' teacher. Index varIterador - 13 gives 0 at step 13 and 1 at step 14.
                    If varIterador = 13 Then
                        varRespuestas = Nothing
                        varRespuestas = New String() {HttpUtility.HtmlEncode(myBosetAE.GetString("AE_FUND_CONS_CONTEXT")), HttpUtility.HtmlEncode(myBosetAE.GetString("AE_FUND_APORTE"))}

                        varPreguntas = Nothing
                        varPreguntas = New String() {"Si usted estima que existen situaciones o condiciones de la escuela o del estudiando que afectan positiva o negativamente su labor docente y que deben ser consideradas en la evaluación de su desempeño profesional, por favor describalas brevemente en el siguiente recuadro.",
                                                         "Plantee a sus directivos una inquietud, pregunta o idea, que usted encuentra importante para su práctica pedagógica o para el aprendizaje de sus estudiantes."}
                    End If

                    If varIterador = 13 Then
                        strCF = "<label><b>" & "Consideraciones contextuales" & "</b></label>"
                        html &= strCF & "<table class='ResultadosTabla'  border='1' width='100%' cellspacing='0' cellpadding='0'>"

                        html &= "<tr>"
                        html &= "<td Class='ResultadoDetalle'><b>" & varPreguntas(varIterador - 13) & "</b></td>"
                        html &= "</tr>"
                        html &= "<tr>"
                        html &= "<td  class='ResultadoDetalle'>" & varRespuestas(varIterador - 13) & "</td>"
                        html &= "</tr>"
                        html &= "</table>"
                        html &= "<br/>"
                    ElseIf varIterador = 14 Then
                        strCF = "<label><b>" & "Diálogo Profesional (sección voluntaria)" & "</b></label>"
                        html &= strCF & "<table class='ResultadosTabla'  border='1' width='100%' cellspacing='0' cellpadding='0'>"

                        html &= "<tr>"
                        html &= "<td style='width:85%;' Class='ResultadoDetalle'><b>" & "¿Desea completarla?" & "</b></td>"
                        ' Only "S" adds a second table with the question to the directors and its
                        ' answer. Otherwise the section shows just "No", and that answer is left
                        ' out.
                        If myBosetAE.GetString("AE_OPCION_DP") = "S" Then
                            html &= "<td style='width:15%;' class='ResultadoDetalle'>" & "Sí" & "</td>"
                            html &= "</tr>"
                            html &= "</table><br/>"
                            html &= "<table class='ResultadosTabla'  border='1' width='100%' cellspacing='0' cellpadding='0'>"

                            html &= "<tr>"
                            html &= "<td Class='ResultadoDetalle'><b>" & varPreguntas(varIterador - 13) & "</b></td>"
                            html &= "</tr>"
                            html &= "<tr>"
                            html &= "<td  class='ResultadoDetalle'>" & varRespuestas(varIterador - 13) & "</td>"
                            html &= "</tr>"
                            html &= "</table>"
                            html &= "<br/>"
                        Else
                            html &= "<td style='width:15%;' class='ResultadoDetalle'>" & "No" & "</td>"
                            html &= "</tr>"
                            html &= "</table>"


                        End If
                    End If
                Else

                    ' Questions 1, 4, 7 and 10 open domains A to D, so strCF puts a domain label
                    ' before their tables. The other questions get no label.
                    If varIterador = 1 Then
                        strCF = "<label> <b> " & "Dominio A: Preparación de la enseñanza" & "</b></label>"
                    End If

                    If varIterador = 4 Then
                        strCF = "<br/><label> <b> " & "Dominio B: Creación de un ambiente propicio para el aprendizaje" & "</b></label>"
                    End If
                    If varIterador = 7 Then
                        strCF = "<br/><label> <b> " & "Dominio C: Enseñanza para el aprendizaje de todos mis estudiantes" & "</b></label>"
                    End If
                    If varIterador = 10 Then
                        strCF = "<br/><label> <b> " & "Dominio D: Responsabilidades profesionales" & "</b></label>"
                    End If

                    ' varRespuestas(4) is the level, and 0–3 are the indicator labels matched by
                    ' position with varPreguntas(3) to varPreguntas(6).
                    varRespuestas = obtenerNombreRespuestas(myBosetAE.GetString("AE_P" & varIterador.ToString))
                    varPreguntas = obtenerListadoPreguntasTabla(varIterador.ToString)

                    ' The title row spans two columns and ends with the level. Each later row
                    ' holds an indicator text and its answer, with a left label cell covering them
                    ' through rowspan.
                    html &= strCF & "<table class='ResultadosTabla'  border='1' width='100%' cellspacing='0' cellpadding='0'>"
                    html &= "<tr>"
                    html &= "<td class='ResultadoDetalle' colspan='2'><b>" & varPreguntas(0) & "</b></td>"
                    html &= "<td class='ResultadoDetalle' ><b>" & varRespuestas(4) & "</b></td>"
                    html &= "</tr>"
                    html &= "<tr>"
                    ' For most questions, label 1 spans indicators 1–2 and label 2 spans
                    ' indicators 3–4. Question 10 uses a single label with rowspan 4 instead, so
                    ' no second label cell is written.
                    If varIterador <> 10 Then
                        html &= "<td style='width:25%;' class='ResultadoDetalle' rowspan='2'>" & varPreguntas(1) & "</td>"
                        html &= "<td class='ResultadoDetalle'>" & varPreguntas(3) & "</td>"
                        html &= "<td style='width:15%;' class='ResultadoDetalle' >" & varRespuestas(0) & "</td>"
                        html &= "</tr>"
                        html &= "<tr>"
                        html &= "<td class='ResultadoDetalle'>" & varPreguntas(4) & "</td>"
                        html &= "<td class='ResultadoDetalle'>" & varRespuestas(1) & "</td>"
                        html &= "</tr>"
                        ' Opens the third indicator row with the second label already placed. The
                        ' cells added after the If complete that row.
                        html &= "<tr><td  style='width:25%;'  class='ResultadoDetalle' rowspan='2'>" & varPreguntas(2) & "</td>"
                    Else
                        html &= "<td style='width:25%;'  class='ResultadoDetalle' rowspan='4'>" & varPreguntas(1) & "</td>"
                        html &= "<td class='ResultadoDetalle'>" & varPreguntas(3) & "</td>"
                        html &= "<td style='width:15%;'  class='ResultadoDetalle' >" & varRespuestas(0) & "</td>"
                        html &= "</tr>"
                        html &= " <tr>"
                        html &= "<td Class='ResultadoDetalle'>" & varPreguntas(4) & "</td>"
                        html &= "<td class='ResultadoDetalle'>" & varRespuestas(1) & "</td>"
                        html &= "</tr>"
                        ' For question 10 the third row opens without a label, because the
                        ' rowspan-4 cell above already covers it.
                        html &= "<tr>"

                    End If
                    ' Shared by both layouts: these two rows show indicators 3 and 4 with answer
                    ' positions 2 and 3.
                    html &= "<td class='ResultadoDetalle'>" & varPreguntas(5) & "</td>"
                    html &= "<td  style='width:15%;'  class='ResultadoDetalle'>" & varRespuestas(2) & "</td>"
                    html &= "</tr>"
                    html &= "<tr>"
                    html &= "<td class='ResultadoDetalle'>" & varPreguntas(6) & "</td>"
                    html &= "<td class='ResultadoDetalle'>" & varRespuestas(3) & "</td>"
                    html &= "</tr>"
                    html &= "</table><br/>"
                End If
            Next
        End If

    End Sub

End Class
