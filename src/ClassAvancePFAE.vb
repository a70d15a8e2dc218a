' Builds a portfolio progress report and a self-evaluation progress report as Word files for one
' evaluation, then waits for a matching PDF to appear in a download folder. Each public generator
' opens a SQL connection and loads the attachment rows into dtAdjuntos and the report row into a
' data reader. It copies a template into a Temp folder and fills its placeholders from that row.
' Header placeholders go through Tags_Comunes, body placeholders through the PF, PFTP or AE tag
' methods, and long texts through TextToHtml and ProcesamientoHTML into tagged content controls.
' Instance fields carry per-report state between these calls, so one instance should build one
' report at a time.
Imports System
Imports System.Data.SqlClient
Imports Solex.Base.Comun
Imports System.Configuration
Imports System.Web.Mail
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports NotesFor.HtmlToOpenXml
Imports System.Threading

Public Class ClassAvancePFAE
    ''' <summary>
    ''' Kept as a field rather than a local so that each generator's Finally block can close and
    ''' dispose the package when an exception leaves it open in the middle of filling. On the normal
    ''' path the generator closes it and sets it to Nothing first, so the Finally check then skips
    ''' it. When the Finally does close an interrupted package, the partly edited Temp copy is saved
    ''' and stays in Temp, because the move into the download folder is never reached.
    ''' </summary>
    Dim MyWordProcessingDocument As WordprocessingDocument
    ''' <summary>
    ''' Closing code of the row being processed. The generator loop writes it before the headers are
    ''' filled, and only Tags_Comunes reads it. The query maps a missing PD_ESTADO_AVANCE row to an
    ''' empty string, so in that case the slxCodCierre placeholder is simply erased from the header.
    ''' </summary>
    Dim Cod_Cierre As String
    ''' <summary>
    ''' Nombre_Docente, Asignatura and Rut are set together by DatosDocente from the current reader
    ''' row and read by the body tag methods. For that reason, DatosDocente must run for a row
    ''' before any tag method fills that row's document.
    ''' </summary>
    Private Nombre_Docente As String
    Private Asignatura As String
    Private Rut As String
    Private stSql As String
    ''' <summary>
    ''' HTML-to-OpenXML converter bound to the main document part of the report being built. Both
    ''' generators create it right after opening the package and before any tag method runs.
    ''' ProcesamientoHTML calls it, so calling ProcesamientoHTML on an instance whose generator has
    ''' not yet opened a document finds it still Nothing.
    ''' </summary>
    Private converter As HtmlConverter

    ''' <summary>
    ''' Objeto Adaptador de Datos
    ''' </summary>
    ''' <remarks></remarks>
    Private daAdjunto As New SqlClient.SqlDataAdapter
    ''' <summary>
    ''' Holds the PD_DOCUMENTO rows of the current evaluation. Both loaders clear it before
    ''' refilling, so it only reflects the latest idEvaluacion. The PF and PFTP tag methods filter
    ''' it by TIPO_MATERIAL or NOMBRE_TABLA and list the NOMBRE_DOCUMENTO_REAL values of the
    ''' matching rows in the report.
    ''' </summary>
    Private dtAdjuntos As New DataTable

    Private cmd As SqlClient.SqlCommand

#Region "Generar PDF's"

    ''' <summary>
    ''' Produces the portfolio progress report for idEvaluacion and returns a string split by a
    ''' pipe. The part before the pipe is an error message; the part after it is the PDF file name.
    ''' Success looks like "|7_1234567_AvancePF.pdf" for period 7 and RUT 1234567, and failures
    ''' return text with nothing after the pipe. The Word file is rebuilt only when
    ''' ID_ESTADO_INFORME_PF is 1; otherwise the method just waits for a PDF that already exists.
    ''' </summary>
    Public Function GenerarAvancePF(ByVal idEvaluacion As Integer) As String

        Dim myConnection As New SqlClient.SqlConnection(ConfigurationManager.AppSettings("hostname"))
        ' The connection is opened before the Try, so a failure to open it reaches the caller as
        ' an exception instead of as the error string. It has to stay open for the whole method,
        ' because the reader returned by CargarPortafolio streams from it until it is closed after
        ' the loop.
        myConnection.Open()

        Dim stNomInformeAvance As String
        ' The Temp/ folder and the file names are appended straight onto this value. It must
        ' therefore end with a path separator, and a Temp folder must exist under it.
        Dim stPathDescarga As String = ConfigurationManager.AppSettings("pathDescargarPDFPF")
        Dim stNombre_archivo As String
        ' Read from the ASP.NET session and converted implicitly to Integer. This needs a current
        ' HTTP request with session state and a numeric value, and it also runs before the Try.
        ' The value becomes the first segment of both file names.
        Dim AnoPeriodo As Integer = System.Web.HttpContext.Current.Session.Item("AnoPeriodo")
        Dim nom_archivoPdfsinext As String = Nothing
        ' Declared outside the Try so that the Catch and the timeout log can include it. It stays
        ' 0 if the failure happens before the first row is read.
        Dim Rut_Docente As Integer

        Try

            Dim dr_Avance As SqlDataReader
            Dim idEstadoInforme As Integer
            Dim Espere_Hasta As Integer

            ' CargarPortafolio returns True whenever it returns, because it rethrows its failures,
            ' so the reader is set whenever this branch is entered. Each row read builds one
            ' document. With more than one row, each row overwrites nom_archivoPdfsinext, and the
            ' wait below only looks for the last row's PDF.
            If CargarPortafolio(dr_Avance, idEvaluacion, myConnection) = True Then
                Do While dr_Avance.Read()
                    '==================================================
                    ' Hay algunos detalles que son comunes para todos
                    ' los informes, he tratado de centralizarlo un poco
                    '==================================================
                    Cod_Cierre = dr_Avance("CODIGO_CIERRE")
                    ' ID_ESTADO_INFORME_PF comes from a left join that has no ISNULL. For an
                    ' evaluation without a PD_ESTADO_AVANCE row, the value is DBNull, this Integer
                    ' assignment throws, and the method returns its generic error text from the
                    ' Catch.
                    idEstadoInforme = dr_Avance("ID_ESTADO_INFORME_PF")
                    ' The RUT is turned into text and then back into an Integer by implicit
                    ' conversion, so the column must hold a value that fits an Integer.
                    Rut_Docente = dr_Avance("RUT").ToString

                    ' Stable PDF base name with no time stamp. Period 7 and RUT 1234567 give
                    ' "7_1234567_AvancePF", and this is the name the wait loop and the return
                    ' value use.
                    nom_archivoPdfsinext = AnoPeriodo & "_" & Rut_Docente & "_AvancePF"
                    ' The Word file name adds the current time as HHmmss. At 09:30:15 it becomes
                    ' "093015_7_1234567_AvancePF", so rebuilds in different seconds do not
                    ' collide, while the PDF name stays the same across runs.
                    stNomInformeAvance = Now.ToString("HHmmss") & "_" & AnoPeriodo & "_" & Rut_Docente & "_AvancePF"


                    stNombre_archivo = stPathDescarga & "Temp/" & stNomInformeAvance & ".docx"
                    Dim stPathNomPlantillaPF As String
                    ' COD_NIVEL "EMTP" selects the second template here and selects Tags_BodyPFTP
                    ' further down instead of Tags_BodyPF. Both checks must stay in step, because
                    ' each tag method picks tables by position and expects its own template's
                    ' layout.
                    If Not dr_Avance("COD_NIVEL") = "EMTP" Then
                        stPathNomPlantillaPF = ConfigurationManager.AppSettings("stPath_Plantilla") & ConfigurationManager.AppSettings("stNombre_AvancePF")
                    Else
                        stPathNomPlantillaPF = ConfigurationManager.AppSettings("stPath_Plantilla") & ConfigurationManager.AppSettings("stNombre_AvancePFTP")
                    End If


                    ' Runs for every row, including rows whose state is not 1, so the teacher
                    ' fields always hold the data of the last row read.
                    DatosDocente(dr_Avance)

                    ' Only state 1 rebuilds the document. In that case any earlier PDF with the
                    ' stable name is deleted first, so the wait loop cannot mistake an old PDF for
                    ' the new one. With any other state nothing is written, and the wait only
                    ' reports whether a PDF from an earlier run is still there.
                    If idEstadoInforme = 1 Then
                        If System.IO.File.Exists(stPathDescarga & nom_archivoPdfsinext & ".pdf") Then System.IO.File.Delete(stPathDescarga & nom_archivoPdfsinext & ".pdf")
                        ' Overwrite is enabled, so a Temp file left behind under the same
                        ' time-stamped name is replaced by a clean copy of the template.
                        System.IO.File.Copy(stPathNomPlantillaPF, stNombre_archivo, True)

                        ' Opened for editing, so the changes made below are written to the Temp
                        ' copy when the package is closed.
                        MyWordProcessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(stNombre_archivo, True)

                        Dim mainPart As MainDocumentPart = MyWordProcessingDocument.MainDocumentPart
                        ' The body is cloned and then emptied, and the tag methods work on a
                        ' detached clone, newBody. When filling ends, the clone's children are
                        ' copied back into the emptied live body. The header parts, by contrast,
                        ' are edited in place through the package.
                        Dim originalBody As Body = DirectCast(MyWordProcessingDocument.MainDocumentPart.Document.Body.CloneNode(True), Body)
                        MyWordProcessingDocument.MainDocumentPart.Document.Body.RemoveAllChildren()
                        Dim NuevoBody As Body = MyWordProcessingDocument.MainDocumentPart.Document.Body
                        ' The converter is built on this document's main part, so what it produces
                        ' belongs to the package being filled. It must exist before the tag
                        ' methods below call ProcesamientoHTML.
                        converter = New HtmlConverter(mainPart)

                        Dim newBody As Body = DirectCast(originalBody.CloneNode(True), Body)

                        Dim paragraphs = newBody.Descendants(Of Paragraph)()

                        Dim headers As List(Of HeaderPart) = MyWordProcessingDocument.MainDocumentPart.HeaderParts.ToList()

                        ' Every header part of the template is scanned, whatever section or page
                        ' type it serves. Only slxCodCierre is replaced there, and footers are not
                        ' visited.
                        For pos As Integer = 0 To MyWordProcessingDocument.MainDocumentPart.HeaderParts.Count - 1
                            Dim head As Header = headers(pos).Header
                            paragraphs = head.Descendants(Of Paragraph)()
                            ' The loop variable is typed Object, so Tags_Comunes reaches
                            ' ChildElements through late binding. This relies on Option Strict
                            ' being off for this file.
                            For Each paragraph As Object In paragraphs
                                Tags_Comunes(paragraph)
                            Next
                        Next

                        ' The variable was reused for the header paragraphs, so it is pointed back
                        ' at newBody here. Each call to Tags_BodyPF or Tags_BodyPFTP walks every
                        ' paragraph of the tblPFTP control by itself. After the first call, the
                        ' placeholders it handled are already replaced or removed, so later calls
                        ' find little or nothing left to change.
                        paragraphs = newBody.Descendants(Of Paragraph)()
                        If Not dr_Avance("COD_NIVEL") = "EMTP" Then
                            For Each paragraph As Object In paragraphs
                                Tags_BodyPF(paragraph, dr_Avance, newBody)

                            Next
                        Else
                            For Each paragraph As Object In paragraphs
                                Tags_BodyPFTP(paragraph, dr_Avance, newBody)

                            Next
                        End If

                        'Barremos el nuevo body agregando al original los elementos del documento
                        Dim childeElement = newBody.ChildElements

                        ' Each top-level child is deep-cloned before being appended, because an
                        ' OpenXML element can have only one parent and these still belong to
                        ' newBody. The inserted HTML content and the removed table rows travel
                        ' with the clones.
                        For Each element As OpenXmlElement In childeElement
                            Dim el = element.CloneNode(True)
                            NuevoBody.Append(el)
                        Next

                        ' Close writes the filled package to stNombre_archivo. The field is then
                        ' cleared, so the Finally does not close the package a second time.
                        MyWordProcessingDocument.Close()
                        MyWordProcessingDocument.Dispose()
                        MyWordProcessingDocument = Nothing

                        If System.IO.File.Exists(stNombre_archivo) Then
                            ' Moves the finished file out of Temp under its time-stamped name, so
                            ' it reaches the download folder only after the package has been
                            ' saved. File.Move throws if a file with that name is already there,
                            ' as when the same report is built twice within one second; the Catch
                            ' then returns the error text.
                            System.IO.File.Move(stNombre_archivo, stPathDescarga & stNomInformeAvance & ".docx")

                        End If

                    End If

                Loop
                ' The reader is closed here on the normal path, before the Finally closes the
                ' connection; CargarPortafolio leaves closing it to the caller.
                dr_Avance.Close()
            End If

            ' The PDF is not produced in this class; this loop only watches stPathDescarga for the
            ' stable name. It checks up to ten times and sleeps two seconds after each miss, so
            ' the request blocks for at most about twenty seconds. If no row was read, the name is
            ' still Nothing and the check looks for a file named just ".pdf".
            For Espere_Hasta = 1 To 10
                If System.IO.File.Exists(stPathDescarga & nom_archivoPdfsinext & ".pdf") Then
                    Exit For
                Else
                    Thread.Sleep(2000)
                End If
            Next



            ' A For loop that runs to its end without Exit For leaves its counter one past the
            ' limit, so 11 here means all ten checks missed. An Exit For on, say, the third check
            ' leaves 3, and the method goes on to return the file name.
            If Espere_Hasta > 10 Then
                cLog.WriteMessage("servicio que convierte a pdf tardo demasiado: " & Rut_Docente)
                Return "Servicio no disponible, intente nuevamente.|"
            End If

            ' The empty part before the pipe tells the caller there was no error; the file name
            ' follows the pipe.
            Return "|" & nom_archivoPdfsinext & ".pdf"


        Catch ex As Exception
            ' Any failure inside the Try ends here. That includes the exceptions rethrown by
            ' CargarPortafolio and the tag methods, and failures of the file copy, delete and
            ' move. The result is a log line plus a pipe-terminated message with no file name.
            cLog.WriteMessage("Error al generar Informe Avance Portafolio: " & Rut_Docente & " - " & ex.Message)
            Return "Error al generar Informe Avance Portafolio|"

        Finally
            ' Runs on success, on error and after both early returns. It closes the connection and
            ' disposes a package that an exception left open.
            cmd = Nothing
            myConnection.Close()
            myConnection = Nothing
            If MyWordProcessingDocument IsNot Nothing Then
                MyWordProcessingDocument.Close()
                MyWordProcessingDocument.Dispose()
                MyWordProcessingDocument = Nothing
            End If

        End Try

    End Function


    ''' <summary>
    ''' Self-evaluation counterpart of GenerarAvancePF with the same pipe-separated result, such as
    ''' "|7_1234567_AvanceAE.pdf" on success. It reads ID_ESTADO_INFORME_AE, uses one template for
    ''' all levels, fills the body with Tags_BodyAE and then PreguntasAE, and writes to the folder
    ''' from pathDescargarPDFAE. That folder setting is separate from the portfolio one and needs
    ''' the same trailing separator and Temp subfolder.
    ''' </summary>
    Public Function GenerarAvanceAE(ByVal idEvaluacion As Integer) As String

        Dim myConnection As New SqlClient.SqlConnection(ConfigurationManager.AppSettings("hostname"))
        myConnection.Open()


        Dim stNomInformeAvance As String
        ' Built once before the loop, because this report does not branch on the level code.
        Dim stPathNomPlantillaAE As String = ConfigurationManager.AppSettings("stPath_Plantilla") & ConfigurationManager.AppSettings("stNombre_AvanceAE")
        Dim stPathDescarga As String = ConfigurationManager.AppSettings("pathDescargarPDFAE")
        Dim stNombre_archivo As String
        Dim AnoPeriodo As Integer = System.Web.HttpContext.Current.Session.Item("AnoPeriodo")
        Dim nom_archivoPdfsinext As String = Nothing
        Dim Rut_Docente As Integer

        Try

            Dim dr_Avance As SqlDataReader
            Dim idEstadoInforme As Integer
            Dim Espere_Hasta As Integer

            If CargarAE(dr_Avance, idEvaluacion, myConnection) = True Then
                Do While dr_Avance.Read()
                    '==================================================
                    ' Hay algunos detalles que son comunes para todos
                    ' los informes, he tratado de centralizarlo un poco
                    '==================================================
                    Cod_Cierre = dr_Avance("CODIGO_CIERRE")
                    ' Also selected without ISNULL, so a missing PD_ESTADO_AVANCE row makes this
                    ' assignment throw and the method return its error text.
                    idEstadoInforme = dr_Avance("ID_ESTADO_INFORME_AE")
                    Rut_Docente = dr_Avance("RUT").ToString


                    ' Same naming as the portfolio report with the suffix AvanceAE. For example,
                    ' "7_1234567_AvanceAE" is the PDF base name and "093015_7_1234567_AvanceAE"
                    ' the Word name.
                    nom_archivoPdfsinext = AnoPeriodo & "_" & Rut_Docente & "_AvanceAE"
                    stNomInformeAvance = Now.ToString("HHmmss") & "_" & AnoPeriodo & "_" & Rut_Docente & "_AvanceAE"

                    stNombre_archivo = stPathDescarga & "Temp/" & stNomInformeAvance & ".docx"

                    DatosDocente(dr_Avance)

                    ' As in the portfolio report, only state 1 deletes the old PDF and rebuilds
                    ' the Word file; any other state just waits for an existing PDF.
                    If idEstadoInforme = 1 Then
                        If System.IO.File.Exists(stPathDescarga & nom_archivoPdfsinext & ".pdf") Then System.IO.File.Delete(stPathDescarga & nom_archivoPdfsinext & ".pdf")
                        System.IO.File.Copy(stPathNomPlantillaAE, stNombre_archivo, True)

                        MyWordProcessingDocument = DocumentFormat.OpenXml.Packaging.WordprocessingDocument.Open(stNombre_archivo, True)

                        Dim mainPart As MainDocumentPart = MyWordProcessingDocument.MainDocumentPart
                        ' Same detach-and-copy scheme as the portfolio report: the tag methods
                        ' edit a clone, and its children are copied back into the emptied live
                        ' body at the end.
                        Dim originalBody As Body = DirectCast(MyWordProcessingDocument.MainDocumentPart.Document.Body.CloneNode(True), Body)
                        MyWordProcessingDocument.MainDocumentPart.Document.Body.RemoveAllChildren()
                        Dim NuevoBody As Body = MyWordProcessingDocument.MainDocumentPart.Document.Body
                        converter = New HtmlConverter(mainPart)

                        Dim newBody As Body = DirectCast(originalBody.CloneNode(True), Body)

                        Dim paragraphs = newBody.Descendants(Of Paragraph)()

                        Dim headers As List(Of HeaderPart) = MyWordProcessingDocument.MainDocumentPart.HeaderParts.ToList()

                        For pos As Integer = 0 To MyWordProcessingDocument.MainDocumentPart.HeaderParts.Count - 1
                            Dim head As Header = headers(pos).Header
                            paragraphs = head.Descendants(Of Paragraph)()
                            For Each paragraph As Object In paragraphs
                                Tags_Comunes(paragraph)
                            Next
                        Next

                        paragraphs = newBody.Descendants(Of Paragraph)()
                        ' Unlike the portfolio tag methods, Tags_BodyAE only edits the paragraph
                        ' it is given, so this loop visits each body paragraph once.
                        For Each paragraph As Object In paragraphs
                            Tags_BodyAE(paragraph, dr_Avance)

                        Next

                        ' Runs once for the whole body after the simple placeholders are filled.
                        ' It only handles the tblReflexion control, where free-text answers are
                        ' inserted as HTML and the optional question rows are removed or kept
                        ' depending on AE_OPCION_DP.
                        PreguntasAE(newBody, dr_Avance)

                        'Barremos el nuevo body agregando al original los elementos del documento
                        Dim childeElement = newBody.ChildElements

                        ' Deep clones again, since an element attached to newBody cannot also be
                        ' appended to the live body.
                        For Each element As OpenXmlElement In childeElement
                            Dim el = element.CloneNode(True)
                            NuevoBody.Append(el)
                        Next


                        MyWordProcessingDocument.Close()
                        MyWordProcessingDocument.Dispose()
                        MyWordProcessingDocument = Nothing

                        If System.IO.File.Exists(stNombre_archivo) Then
                            ' Same move out of Temp as in the portfolio report, with the same
                            ' failure when the time-stamped name already exists in the AE folder.
                            System.IO.File.Move(stNombre_archivo, stPathDescarga & stNomInformeAvance & ".docx")
                        End If

                    End If

                Loop
                dr_Avance.Close()
            End If

            ' Same wait of up to ten checks two seconds apart, this time for the AvanceAE name in
            ' the AE folder.
            For Espere_Hasta = 1 To 10
                If System.IO.File.Exists(stPathDescarga & nom_archivoPdfsinext & ".pdf") Then
                    Exit For
                Else
                    Thread.Sleep(2000)
                End If
            Next



            ' Eleven means the loop ran through all ten checks without finding the PDF.
            If Espere_Hasta > 10 Then
                cLog.WriteMessage("servicio que convierte a pdf tardo demasiado: " & Rut_Docente)
                Return "Servicio no disponible, intente nuevamente.|"
            End If

            Return "|" & nom_archivoPdfsinext & ".pdf"


        Catch ex As Exception
            cLog.WriteMessage("Error al generar Informe Avance AE: " & Rut_Docente & " - " & ex.Message)
            Return "Error al generar Informe Avance AE|"

        Finally
            cmd = Nothing
            myConnection.Close()
            myConnection = Nothing
            If MyWordProcessingDocument IsNot Nothing Then
                MyWordProcessingDocument.Close()
                MyWordProcessingDocument.Dispose()
                MyWordProcessingDocument = Nothing
            End If

        End Try
    End Function


#End Region

#Region "Metodos Generales"


    ''' <summary>
    ''' Replaces the contents of the block-level content control whose tag equals nom_block with the
    ''' HTML in contenido. All paragraphs inside the control are removed, including the one that
    ''' held the placeholder, and the converted elements are appended to its content. Callers pass
    ''' the placeholder text itself as the tag, so the template must wrap each long-text placeholder
    ''' in a content control tagged with the same string, inside the body rather than a header.
    ''' </summary>
    Sub ProcesamientoHTML(ByRef NuevoBody As Body, nom_block As String, contenido As String)
        ' The lambda reads the Tag of every block-level content control in the body, so each of
        ' them must carry a tag. SingleOrDefault throws when two controls share the tag and
        ' returns Nothing when none matches, and the next line then fails on that Nothing.
        Dim bloque As SdtBlock = NuevoBody.Descendants(Of SdtBlock)().Where(Function(r) r.SdtProperties.GetFirstChild(Of Tag).Val = nom_block).SingleOrDefault()
        Dim paragraphs = bloque.Descendants(Of Paragraph)()

        For Each para As Object In paragraphs
            para.Remove()
        Next

        Dim newRun As New Run()
        ' The HTML comes either from TextToHtml or from a file list joined with "<br>". The
        ' converter turns it into OpenXML block elements for this document, and those elements
        ' replace the removed paragraphs.
        Dim newElements As IList(Of OpenXmlCompositeElement) = converter.Parse(contenido)
        bloque.SdtContentBlock.Append(newElements)

    End Sub


    ''' <summary>
    ''' Runs two queries on the caller's open connection. The first fills dtAdjuntos with the
    ''' evaluation's attachments; the second returns, through the ByRef reader, the teacher, level,
    ''' subject and every module field the portfolio tag methods need. The reader is still open on
    ''' return, and the caller must close it. The function returns True whenever it returns; on any
    ''' error it logs and throws a new Exception carrying only the original message.
    ''' </summary>
    Public Function CargarPortafolio(ByRef ObjSqlDt_AvancePF As SqlDataReader, ByVal idEvaluacion As Integer, ByVal myConnection As SqlConnection) As Boolean
        Dim bExiste As Boolean = False
        Dim sql As String = String.Empty
        Dim cmd As SqlClient.SqlCommand
        bExiste = True

        '=======================
        'Carga Adjuntos Básicos
        '=======================
        Try
            ' Clear drops the rows of an earlier evaluation but keeps the columns, so the
            ' attachment lists only show this evaluation's files.
            dtAdjuntos.Clear()
            sql = "Select *"
            sql &= " From PD_DOCUMENTO"
            sql &= " WHERE ID_EVALUACION = @ID_EVALUACION"
            cmd = New SqlClient.SqlCommand(sql, myConnection)
            ' The parameter stays on cmd and is reused by the second query, which is why that
            ' query filters on the same @ID_EVALUACION name.
            cmd.Parameters.AddWithValue("@ID_EVALUACION", idEvaluacion)
            daAdjunto.SelectCommand = cmd
            ' The connection is already open, so Fill leaves it open afterwards, and the reader
            ' query below can run on it.
            daAdjunto.Fill(dtAdjuntos)

            ' Every optional module column is wrapped in ISNULL, so the tag methods can compare
            ' with "" without checking for DBNull. Text columns default to an empty string.
            ' T4_CANTIDAD defaults to -1 instead, because on a numeric column ISNULL with '' would
            ' give 0 and a saved count of zero could not be told apart from no answer.
            sql = "Select NOMBRE = D.NOMBRES "
            sql &= ", APELLIDO = D.APELLIDO_PATERNO + ' ' + D.APELLIDO_MATERNO"
            sql &= ", RUT = D.RUT"
            sql &= ", DV = D.DV"
            sql &= ", NIVEL = C2.NOMBRE"
            sql &= ", SUBSECTOR = C4.NOMBRE"
            sql &= ", COD_SUBSECTOR = C4.CODIGO"
            sql &= ", COD_NIVEL = C2.CODIGO"
            sql &= ", ID_EVALUACION = ED.ID_EVALUACION"
            sql &= ", T1_ASIGNATURA_EAEMCN = ISNULL(T1.T1_ASIGNATURA_EAEMCN,'')"
            sql &= ", T1_CURSO = ISNULL(T1.T1_CURSO,'')"
            sql &= ", T1_OBJ_CURR_TXT = ISNULL(T1.T1_OBJ_CURR_TXT,'')"
            sql &= ", T1_1_OBJETIVOS = ISNULL(T1.T1_1_OBJETIVOS,'')"
            sql &= ", T1_1_DESCRIPCION = ISNULL(T1.T1_1_DESCRIPCION,'')"
            sql &= ", T1_2_OBJETIVOS = ISNULL(T1.T1_2_OBJETIVOS,'')"
            sql &= ", T1_2_DESCRIPCION = ISNULL(T1.T1_2_DESCRIPCION,'')"
            sql &= ", T1_3_OBJETIVOS = ISNULL(T1.T1_3_OBJETIVOS,'')"
            sql &= ", T1_3_DESCRIPCION = ISNULL(T1.T1_3_DESCRIPCION,'')"
            sql &= ", T1_1_FECHA = ISNULL(T1.T1_1_FECHA,'')"
            sql &= ", T1_1_DURACION = ISNULL(T1.T1_1_DURACION,'')"
            sql &= ", T1_2_FECHA = ISNULL(T1.T1_2_FECHA,'')"
            sql &= ", T1_2_DURACION = ISNULL(T1.T1_2_DURACION,'')"
            sql &= ", T1_3_FECHA = ISNULL(T1.T1_3_FECHA,'')"
            sql &= ", T1_3_DURACION = ISNULL(T1.T1_3_DURACION,'')"
            sql &= ", T1_MODULO = ISNULL(T1.T1_MODULO,'')"
            sql &= ", T1_APREN_ESP_TXT = ISNULL(T1.T1_APREN_ESP_TXT,'')"
            sql &= ", T1_CRITE_ACTIV_TXT = ISNULL(T1.T1_CRITE_ACTIV_TXT,'')"
            sql &= ", T2_TIPO_EVALUACION = ISNULL(T2.T2_TIPO_EVALUACION,'')"
            sql &= ", T2_ACTIVIDAD_EVALUACION = ISNULL(T2.T2_ACTIVIDAD_EVALUACION,'')"
            sql &= ", T2_OBJ_EVALUACION = ISNULL(T2.T2_OBJ_EVALUACION,'')"
            sql &= ", T2_ANALISIS_RESULT = ISNULL(T2.T2_ANALISIS_RESULT,'')"
            sql &= ", T2_DESAF_ESTRATEG = ISNULL(T2.T2_DESAF_ESTRATEG,'')"
            sql &= ", T2_INSTRUCCION = ISNULL(T2.T2_INSTRUCCION,'')"
            sql &= ", T3_CARACT_ALUMNOS = ISNULL(T3.T3_CARACT_ALUMNOS,'')"
            sql &= ", T3_CONTEX_ERROR = ISNULL(T3.T3_CONTEX_ERROR,'')"
            sql &= ", T3_DESCRIP_ERROR = ISNULL(T3.T3_DESCRIP_ERROR,'')"
            sql &= ", T3_RETRO_ERROR = ISNULL(T3.T3_RETRO_ERROR,'')"
            sql &= ", T4_ASIGNATURA_EAEMCN = ISNULL(T4.T4_ASIGNATURA_EAEMCN,'')"
            sql &= ", T4_OB_CURRICULAR = ISNULL(T4.T4_OB_CURRICULAR,'')"
            sql &= ", T4_OB_CLASE = ISNULL(T4.T4_OB_CLASE,'')"
            sql &= ", T4_MODULO = ISNULL(T4.T4_MODULO,'')"
            sql &= ", T4_APREN_ESP_TXT = ISNULL(T4.T4_APREN_ESP_TXT,'')"
            sql &= ", T4_CRITE_CLASE = ISNULL(T4.T4_CRITE_CLASE,'')"
            sql &= ", T4_CONTEX_CLASE = ISNULL(T4.T4_CONTEX_CLASE,'')"
            sql &= ", T4_SITUACION = ISNULL(T4.T4_SITUACION,'')"
            sql &= ", T4_CURSO = ISNULL(T4.T4_CURSO,'')"
            sql &= ", T4_CANTIDAD = ISNULL(T4.T4_CANTIDAD,-1)"
            sql &= ", T5_OPCION_M3 = ISNULL(T5.T5_OPCION_M3,'')"
            sql &= ", T5_TC_MOTIVACION = ISNULL(T5.T5_TC_MOTIVACION,'')"
            sql &= ", T5_TC_EXPERIENCIA = ISNULL(T5.T5_TC_EXPERIENCIA,'')"
            sql &= ", T5_TC_GENERAL = ISNULL(T5.T5_TC_GENERAL,'')"
            sql &= ", T5_TC_BALANCE = ISNULL(T5.T5_TC_BALANCE,'')"
            ' CODIGO_CIERRE is defaulted to '' but ID_ESTADO_INFORME_PF is not, so the caller's
            ' Integer assignment relies on a PD_ESTADO_AVANCE row being present.
            sql &= ", isnull(PD.CODIGO_CIERRE,'') as CODIGO_CIERRE, PD.ID_ESTADO_INFORME_PF"
            sql &= " From BO_EVALUACION_DOCENTE ED"
            ' The three inner joins require the teacher and both category rows to exist; without
            ' them the reader has no rows and the generator builds nothing. The left joins keep
            ' the row when a module or the status was never saved, but a second matching row in
            ' any of those tables would duplicate the result row.
            sql &= " INNER Join BO_DOCENTE D On D.ID_DOCENTE = ED.ID_DOCENTE"
            sql &= " INNER Join BO_CATEGORIA2 C2 On C2.ID_CATEGORIA2 = ED.ID_CATEGORIA2"
            sql &= " INNER Join BO_CATEGORIA4 C4 On C4.ID_CATEGORIA4 = ED.ID_CATEGORIA4"
            sql &= " left outer Join PD_T1 T1 On T1.ID_EVALUACION = ED.ID_EVALUACION"
            sql &= " left outer Join PD_T2 T2 On T2.ID_EVALUACION = ED.ID_EVALUACION"
            sql &= " left outer Join PD_T3 T3 On T3.ID_EVALUACION = ED.ID_EVALUACION "
            sql &= " left outer Join PD_T4 T4 On T4.ID_EVALUACION = ED.ID_EVALUACION "
            sql &= " left outer Join PD_T5 T5 On T5.ID_EVALUACION = ED.ID_EVALUACION "
            sql &= " LEFT OUTER Join PD_ESTADO_AVANCE PD ON ED.ID_EVALUACION = PD.ID_EVALUACION "
            sql &= " WHERE ED.ID_EVALUACION = @ID_EVALUACION"

            ' The command built for the attachment query is reused: only its text changes, and its
            ' parameter collection still holds @ID_EVALUACION.
            cmd.CommandText = sql
            cmd.CommandType = CommandType.Text
            ' The reader is tied to the connection and keeps it busy until the caller closes it,
            ' so no other command can run on that connection meanwhile unless multiple active
            ' result sets are enabled.
            ObjSqlDt_AvancePF = cmd.ExecuteReader()

        Catch e As Exception
            bExiste = False
            cLog.WriteMessage("Error al obtener datos del portafolio " & e.Message)
            ' The new exception carries only the message text, which is what the generator's Catch
            ' logs and discards before returning its own error string.
            Throw New Exception(e.Message)
        Finally
            cmd = Nothing
        End Try

        Return bExiste
    End Function

    ''' <summary>
    ''' Same two-step load as CargarPortafolio and the same contract: an open reader through the
    ''' ByRef argument, with True or an exception as the outcome. The second query returns the
    ''' twelve self-evaluation answer strings AE_P1 to AE_P12, two free-text answers and the option
    ''' flag instead of the module fields.
    ''' </summary>
    Public Function CargarAE(ByRef ObjSqlDt_AvancePF As SqlDataReader, ByVal idEvaluacion As Integer, ByVal myConnection As SqlConnection) As Boolean
        Dim bExiste As Boolean = False
        Dim sql As String = String.Empty
        Dim cmd As SqlClient.SqlCommand
        bExiste = True

        '=======================
        'Carga Adjuntos Básicos
        '=======================
        Try
            ' Cleared and refilled as in CargarPortafolio. The self-evaluation tag methods do not
            ' read these rows, but the table is still refreshed for this evaluation.
            dtAdjuntos.Clear()
            sql = "Select *"
            sql &= " From PD_DOCUMENTO"
            sql &= " WHERE ID_EVALUACION = @ID_EVALUACION"
            cmd = New SqlClient.SqlCommand(sql, myConnection)
            cmd.Parameters.AddWithValue("@ID_EVALUACION", idEvaluacion)
            daAdjunto.SelectCommand = cmd
            daAdjunto.Fill(dtAdjuntos)

            sql = "Select NOMBRE = D.NOMBRES "
            sql &= ",APELLIDO = D.APELLIDO_PATERNO + ' ' + D.APELLIDO_MATERNO"
            sql &= ",RUT = D.RUT"
            sql &= ",DV = D.DV"
            sql &= ",NIVEL = C2.NOMBRE"
            sql &= ",SUBSECTOR = C4.NOMBRE"
            sql &= ",COD_SUBSECTOR = C4.CODIGO"
            sql &= ",ID_EVALUACION = ED.ID_EVALUACION"
            ' Each AE_Pn is a short code string that obtenerNombreRespuestas decodes. ISNULL turns
            ' a missing answer into "", which decodes to five empty labels.
            sql &= ",AE_P1 = ISNULL(AE.AE_P1,'')"
            sql &= ",AE_P2 = ISNULL(AE.AE_P2,'')"
            sql &= ",AE_P3 = ISNULL(AE.AE_P3,'')"
            sql &= ",AE_P4 = ISNULL(AE.AE_P4,'')"
            sql &= ",AE_P5 = ISNULL(AE.AE_P5,'')"
            sql &= ",AE_P6 = ISNULL(AE.AE_P6,'')"
            sql &= ",AE_P7 = ISNULL(AE.AE_P7,'')"
            sql &= ",AE_P8 = ISNULL(AE.AE_P8,'')"
            sql &= ",AE_P9 = ISNULL(AE.AE_P9,'')"
            sql &= ",AE_P10 = ISNULL(AE.AE_P10,'')"
            sql &= ",AE_P11 = ISNULL(AE.AE_P11,'')"
            sql &= ",AE_P12 = ISNULL(AE.AE_P12,'')"
            ' The two free-text answers become HTML in PreguntasAE when they are non-empty; the
            ' empty default makes it erase their placeholders instead.
            sql &= ",AE_FUND_APORTE = ISNULL(AE.AE_FUND_APORTE,'')"
            sql &= ",AE_FUND_CONS_CONTEXT = ISNULL(AE.AE_FUND_CONS_CONTEXT,'')"
            sql &= ",isnull(PD.CODIGO_CIERRE,'') as CODIGO_CIERRE, PD.ID_ESTADO_INFORME_AE"
            ' Defaults to 'N' rather than ''. A missing self-evaluation row therefore takes the
            ' "No" path in PreguntasAE, which also removes the optional question rows.
            sql &= ",AE_OPCION_DP = ISNULL(AE.AE_OPCION_DP,'N')"

            sql &= " From BO_EVALUACION_DOCENTE ED"
            sql &= " INNER Join BO_DOCENTE D On D.ID_DOCENTE = ED.ID_DOCENTE"
            sql &= " INNER Join BO_CATEGORIA2 C2 On C2.ID_CATEGORIA2 = ED.ID_CATEGORIA2"
            sql &= " INNER Join BO_CATEGORIA4 C4 On C4.ID_CATEGORIA4 = ED.ID_CATEGORIA4"
            sql &= " left outer Join PD_AE AE On AE.ID_EVALUACION = ED.ID_EVALUACION"
            sql &= " Left OUTER JOIN PD_ESTADO_AVANCE PD ON ED.ID_EVALUACION = PD.ID_EVALUACION"
            sql &= " WHERE ED.ID_EVALUACION = @ID_EVALUACION"

            cmd.CommandText = sql
            cmd.CommandType = CommandType.Text
            ObjSqlDt_AvancePF = cmd.ExecuteReader()

        Catch e As Exception
            bExiste = False
            cLog.WriteMessage("Error al obtener datos de autoevaluación " & e.Message)
            Throw New Exception(e.Message)
        Finally
            cmd = Nothing
        End Try

        Return bExiste
    End Function

    ''' <summary>
    ''' Copies three display values from the current row into fields. Rut joins RUT and DV with a
    ''' hyphen, so 1234567 and K give "1234567-K". Nombre_Docente is NOMBRE, a space and APELLIDO,
    ''' which the query already built from both surnames. Asignatura joins NIVEL and SUBSECTOR with
    ''' a hyphen. The reader must already be positioned on a row by Read.
    ''' </summary>
    Public Sub DatosDocente(ByRef dr_Avance As SqlDataReader)
        Rut = dr_Avance("RUT").ToString & "-" & dr_Avance("DV")                            'Obtiene Rut
        Nombre_Docente = dr_Avance("NOMBRE") & " " & dr_Avance("APELLIDO")        'Obtiene Nombre del Docente
        Asignatura = dr_Avance("NIVEL").ToString & "-" & dr_Avance("SUBSECTOR")                   'Obtiene Asignatura
    End Sub

    ''' <summary>
    ''' Decodes an answer string into five labels, one per character position. Positions 0 to 3 take
    ''' digits: 1 Inicial, 2 En desarrollo, 3 Instalado, 4 No sé / No aplica. Position 4 takes a
    ''' letter, compared after upper-casing: I, B, C or D. Any other character leaves its slot
    ''' empty. For "1342c" the result is Inicial, Instalado, No sé / No aplica, En desarrollo,
    ''' Competente; "13" leaves slots 2 to 4 empty.
    ''' </summary>
    Public Shared Function obtenerNombreRespuestas(ByVal strRespuesta As String) As String()

        ' Five slots, indices 0 to 4, all preset to "" so that unmatched or missing positions
        ' print as nothing. The input must not be longer than five characters: at index 5, a digit
        ' 1 to 4 would write past the array and throw IndexOutOfRangeException, while any other
        ' character there is ignored. A Nothing argument throws on Length; the queries always
        ' supply at least "".
        Dim arrRespuestas(4) As String
        Dim respuesta As String = ""

        arrRespuestas(0) = ""
        arrRespuestas(1) = ""
        arrRespuestas(2) = ""
        arrRespuestas(3) = ""
        arrRespuestas(4) = ""

        ' An empty string skips the loop and leaves all five labels empty.
        For it As Integer = 0 To strRespuesta.Length - 1
            respuesta = strRespuesta(it).ToString.ToUpper

            ' Only the last position uses the letter scale; every other index is read on the digit
            ' scale.
            If it = 4 Then
                If respuesta = "I" Then
                    arrRespuestas(it) = "Insatisfactorio"
                End If
                If respuesta = "B" Then
                    arrRespuestas(it) = "Básico"
                End If
                If respuesta = "C" Then
                    arrRespuestas(it) = "Competente"
                End If
                If respuesta = "D" Then
                    arrRespuestas(it) = "Destacado"
                End If
            Else 'posiciones del 0 al 3
                If respuesta = "1" Then
                    arrRespuestas(it) = "Inicial"
                End If
                If respuesta = "2" Then
                    arrRespuestas(it) = "En desarrollo"
                End If
                If respuesta = "3" Then
                    arrRespuestas(it) = "Instalado"
                End If
                If respuesta = "4" Then
                    arrRespuestas(it) = "No sé / No aplica"
                End If
            End If

        Next

        Return arrRespuestas

    End Function

    ''' <summary>
    ''' Prepares stored free text for HtmlConverter. It drops control characters, escapes angle
    ''' brackets and turns carriage returns into line-break tags. The order matters: brackets are
    ''' escaped before "&lt;br&gt;" is inserted, because escaping afterwards would turn the inserted
    ''' tags into visible text.
    ''' </summary>
    Public Shared Function TextToHtml(ByVal stTexto As String) As String
        '----------------------------------------
        'Reemplaza todos los caracteres de control
        '----------------------------------------
        stTexto = stTexto.Replace(Chr(0), "")
        ' Chr(9), Chr(10) and Chr(13), that is tab, line feed and carriage return, are not in this
        ' list, so tabs and line feeds pass through unchanged and carriage returns are converted
        ' further down.
        stTexto = stTexto.Replace(Chr(1), "")
        stTexto = stTexto.Replace(Chr(2), "")
        stTexto = stTexto.Replace(Chr(3), "")
        stTexto = stTexto.Replace(Chr(4), "")
        stTexto = stTexto.Replace(Chr(5), "")
        stTexto = stTexto.Replace(Chr(6), "")
        stTexto = stTexto.Replace(Chr(7), "")
        stTexto = stTexto.Replace(Chr(8), "")
        stTexto = stTexto.Replace(Chr(11), "")
        stTexto = stTexto.Replace(Chr(12), "")
        stTexto = stTexto.Replace(Chr(14), "")
        stTexto = stTexto.Replace(Chr(15), "")
        stTexto = stTexto.Replace(Chr(16), "")
        stTexto = stTexto.Replace(Chr(17), "")
        stTexto = stTexto.Replace(Chr(18), "")
        stTexto = stTexto.Replace(Chr(19), "")
        stTexto = stTexto.Replace(Chr(20), "")
        stTexto = stTexto.Replace(Chr(21), "")
        stTexto = stTexto.Replace(Chr(22), "")
        stTexto = stTexto.Replace(Chr(23), "")
        stTexto = stTexto.Replace(Chr(24), "")
        stTexto = stTexto.Replace(Chr(25), "")
        stTexto = stTexto.Replace(Chr(26), "")
        stTexto = stTexto.Replace(Chr(27), "")
        stTexto = stTexto.Replace(Chr(28), "")
        stTexto = stTexto.Replace(Chr(29), "")
        stTexto = stTexto.Replace(Chr(30), "")
        stTexto = stTexto.Replace(Chr(31), "")

        '------------------------------------------------------------------------------------------
        ' Reemplaza los caracteres que pudieran confundir html con el comando que se haya escrito.
        '------------------------------------------------------------------------------------------
        stTexto = stTexto.Replace("<", "&lt")
        stTexto = stTexto.Replace(">", "&gt")

        '----------------------------------------------------------
        'Reemplaza los Enter para poder ver saltos de línea en Web
        '----------------------------------------------------------
        stTexto = stTexto.Replace(Chr(13), "<br>")

        ' Example: "a<b" followed by CR, LF and "c" becomes "a&ltb<br>", then LF, then "c". A lone
        ' LF does not become a break; only CR does.
        Return stTexto
    End Function

#End Region

#Region "Rellenado de Tags"
    ''' <summary>
    ''' Replaces slxCodCierre with the current Cod_Cierre in one header paragraph. Only Text
    ''' elements that sit directly inside Runs that are direct children of the paragraph are
    ''' examined. A placeholder inside a hyperlink or an inline content control, or one split across
    ''' several runs, is therefore left as it is. The result is True, or the exception is rethrown.
    ''' </summary>
    Private Function Tags_Comunes(Parrafo As Object) As Boolean
        'Func que rellena los tags con valor de informe y con label de pregunta 
        Try
            Dim OpenEl As Object
            Dim open_type_name As String
            Dim open_run As Run
            Dim open_child_el As Object
            Dim open_child_type_name As String
            Dim open_child_text As Text
            ' Matching on the upper-cased runtime type name picks out Run and Text elements
            ' without a typed cast. Elements such as paragraph properties, hyperlinks or bookmarks
            ' fall through the Select Case untouched.
            For Each OpenEl In Parrafo.ChildElements()
                open_type_name = OpenEl.GetType().Name.ToUpper()
                Select Case open_type_name
                    Case "RUN"
                        open_run = CType(OpenEl, Run)
                        For Each open_child_el In open_run.ChildElements
                            open_child_type_name = open_child_el.GetType().Name.ToUpper()
                            Select Case open_child_type_name
                                Case "TEXT"
                                    open_child_text = CType(open_child_el, Text)
                                    ' Contains is an ordinal, case-sensitive test, so the template
                                    ' text must match "slxCodCierre" exactly, letter case
                                    ' included.
                                    If open_child_text.Text.Contains("slxCodCierre") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxCodCierre", Cod_Cierre)
                                    End If
                            End Select
                        Next

                End Select
            Next
            Return True
        Catch e As Exception
            Throw e
        End Try
    End Function
    ''' <summary>
    ''' Fills the simple placeholders of one body paragraph of the self-evaluation report: the
    ''' teacher data, the generation time and sixty answer labels, five for each of the twelve
    ''' questions. Each placeholder suffix maps to a slot of the decoded AE_Pn string: _1 takes slot
    ''' 4, the letter rating, and _2 to _5 take slots 0 to 3. The same run and text walk as
    ''' Tags_Comunes applies.
    ''' </summary>
    Private Function Tags_BodyAE(Parrafo As Object, dr_AvanceAE As SqlDataReader) As Boolean
        Dim OpenEl As Object
        Dim open_type_name As String
        Dim open_run As Run
        Dim open_child_el As Object
        Dim open_child_type_name As String
        Dim open_child_text As Text
        Try
            For Each OpenEl In Parrafo.ChildElements()
                open_type_name = OpenEl.GetType().Name.ToUpper()
                Select Case open_type_name
                    Case "RUN"
                        open_run = CType(OpenEl, Run)
                        For Each open_child_el In open_run.ChildElements
                            open_child_type_name = open_child_el.GetType().Name.ToUpper()
                            Select Case open_child_type_name
                                Case "TEXT"
                                    open_child_text = CType(open_child_el, Text)
                                    If open_child_text.Text.Contains("slxNombre") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxNombre", Nombre_Docente)
                                    End If
                                    If open_child_text.Text.Contains("slxAsignatura") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxAsignatura", Asignatura)
                                    End If
                                    If open_child_text.Text.Contains("slxRut") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxRut", Rut)
                                    End If
                                    ' Date.Now.ToString formats with the current thread culture,
                                    ' so the printed generation time follows the server's regional
                                    ' settings.
                                    If open_child_text.Text.Contains("slxFechaGeneracion") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxFechaGeneracion", Date.Now.ToString)
                                    End If
                                    ' #####DOMINIO A#######################################################################
                                    If open_child_text.Text.Contains("slxDomA_P1_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P1_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P1"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P1_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P1_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P1"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P1_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P1_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P1"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P1_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P1_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P1"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P1_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P1_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P1"))(3))
                                    End If

                                    If open_child_text.Text.Contains("slxDomA_P2_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P2_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P2"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P2_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P2_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P2"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P2_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P2_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P2"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P2_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P2_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P2"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P2_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P2_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P2"))(3))
                                    End If

                                    If open_child_text.Text.Contains("slxDomA_P3_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P3_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P3"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P3_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P3_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P3"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P3_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P3_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P3"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P3_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P3_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P3"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomA_P3_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomA_P3_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P3"))(3))
                                    End If

                                    ' #####DOMINIO B#######################################################################

                                    If open_child_text.Text.Contains("slxDomB_P4_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P4_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P4"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P4_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P4_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P4"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P4_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P4_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P4"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P4_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P4_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P4"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P4_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P4_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P4"))(3))
                                    End If


                                    If open_child_text.Text.Contains("slxDomB_P5_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P5_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P5"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P5_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P5_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P5"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P5_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P5_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P5"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P5_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P5_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P5"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P5_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P5_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P5"))(3))
                                    End If

                                    If open_child_text.Text.Contains("slxDomB_P6_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P6_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P6"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P6_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P6_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P6"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P6_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P6_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P6"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P6_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P6_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P6"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomB_P6_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomB_P6_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P6"))(3))
                                    End If

                                    ' #####DOMINIO C#######################################################################

                                    If open_child_text.Text.Contains("slxDomC_P7_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P7_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P7"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P7_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P7_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P7"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P7_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P7_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P7"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P7_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P7_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P7"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P7_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P7_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P7"))(3))
                                    End If

                                    If open_child_text.Text.Contains("slxDomC_P8_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P8_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P8"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P8_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P8_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P8"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P8_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P8_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P8"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P8_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P8_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P8"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P8_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P8_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P8"))(3))
                                    End If

                                    If open_child_text.Text.Contains("slxDomC_P9_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P9_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P9"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P9_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P9_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P9"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P9_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P9_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P9"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P9_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P9_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P9"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomC_P9_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomC_P9_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P9"))(3))
                                    End If

                                    ' #####DOMINIO D#######################################################################
                                    If open_child_text.Text.Contains("slxDomD_P10_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P10_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P10"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P10_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P10_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P10"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P10_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P10_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P10"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P10_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P10_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P10"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P10_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P10_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P10"))(3))
                                    End If


                                    If open_child_text.Text.Contains("slxDomD_P11_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P11_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P11"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P11_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P11_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P11"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P11_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P11_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P11"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P11_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P11_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P11"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P11_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P11_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P11"))(3))
                                    End If

                                    If open_child_text.Text.Contains("slxDomD_P12_1") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P12_1", obtenerNombreRespuestas(dr_AvanceAE("AE_P12"))(4))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P12_2") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P12_2", obtenerNombreRespuestas(dr_AvanceAE("AE_P12"))(0))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P12_3") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P12_3", obtenerNombreRespuestas(dr_AvanceAE("AE_P12"))(1))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P12_4") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P12_4", obtenerNombreRespuestas(dr_AvanceAE("AE_P12"))(2))
                                    End If
                                    If open_child_text.Text.Contains("slxDomD_P12_5") Then
                                        open_child_text.Text = open_child_text.Text.Replace("slxDomD_P12_5", obtenerNombreRespuestas(dr_AvanceAE("AE_P12"))(3))
                                    End If

                            End Select
                        Next

                End Select
            Next
            Return True
        Catch e As Exception
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Handles the content control tagged tblReflexion: the free-text considerations answer and the
    ''' optional question governed by AE_OPCION_DP. It treats the third table inside that control,
    ''' index 2 among all tables nested there, as the table whose rows may be removed. Moving tables
    ''' in the template therefore changes which rows are affected. The result is True, or the
    ''' exception is rethrown.
    ''' </summary>
    Function PreguntasAE(ByRef NuevoBody As Body, dr_AvanceAE As SqlDataReader) As Boolean

        Try

            ' The control must exist and, like every block control in the body, must carry a tag.
            ' Otherwise the lookup or the next line throws, and the generator reports its error
            ' text.
            Dim tblReflexion As SdtBlock = NuevoBody.Descendants(Of SdtBlock)().Where(Function(r) r.SdtProperties.GetFirstChild(Of Tag).Val = "tblReflexion").SingleOrDefault()
            Dim paragraphs = tblReflexion.Descendants(Of Paragraph)()
            ' ElementAtOrDefault returns Nothing when the control holds fewer than three tables,
            ' and EliminarFilaTabla would then fail on the "No" path.
            Dim trDocs As Table = tblReflexion.Descendants(Of Table).ElementAtOrDefault(2)

            For Each tagParagraph As Object In paragraphs
                Dim OpenEl As Object
                Dim open_type_name As String
                Dim open_run As Run
                Dim open_child_el As Object
                Dim open_child_type_name As String
                Dim open_child_text As Text
                For Each OpenEl In tagParagraph.ChildElements()
                    open_type_name = OpenEl.GetType().Name.ToUpper()
                    Select Case open_type_name
                        Case "RUN"
                            open_run = CType(OpenEl, Run)
                            For Each open_child_el In open_run.ChildElements
                                open_child_type_name = open_child_el.GetType().Name.ToUpper()
                                Select Case open_child_type_name
                                    Case "TEXT"
                                        open_child_text = CType(open_child_el, Text)

                                        ' A non-empty answer replaces the whole content control
                                        ' tagged slxConsideraciones with converted HTML, which
                                        ' also removes the paragraph holding the placeholder. An
                                        ' empty answer only erases the placeholder and keeps the
                                        ' rest of the control's text.
                                        If open_child_text.Text.Contains("slxConsideraciones") Then
                                            If dr_AvanceAE("AE_FUND_CONS_CONTEXT") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxConsideraciones", TextToHtml(dr_AvanceAE("AE_FUND_CONS_CONTEXT")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxConsideraciones", "")
                                            End If

                                        End If

                                        If open_child_text.Text.Contains("slxOpRadio") Then
                                            ' Any value other than "S", including the 'N' default
                                            ' from the query, prints "No" and removes the rows
                                            ' holding slxOpPregunta and slxOpRespuesta from the
                                            ' third table, so the follow-up question disappears
                                            ' from the report.
                                            If dr_AvanceAE("AE_OPCION_DP") <> "S" Then
                                                open_child_text.Text = open_child_text.Text.Replace("slxOpRadio", "No")
                                                'Elimina fila con pregunta adicional DSE
                                                EliminarFilaTabla(trDocs, "slxOpPregunta")
                                                EliminarFilaTabla(trDocs, "slxOpRespuesta")
                                            Else
                                                ' With "S" the radio text becomes "Sí", and the
                                                ' answer control tagged slxOpRespuesta is filled
                                                ' while this same placeholder is being handled. The
                                                ' template therefore needs slxOpRadio for the answer
                                                ' to be placed at all.
                                                open_child_text.Text = open_child_text.Text.Replace("slxOpRadio", "Sí")


                                                If dr_AvanceAE("AE_FUND_APORTE") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "slxOpRespuesta", TextToHtml(dr_AvanceAE("AE_FUND_APORTE")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("slxOpRespuesta", "")
                                                End If
                                            End If
                                        End If
                                End Select
                            Next
                    End Select
                Next
            Next

            Return True
        Catch e As Exception
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Fills the portfolio template used for level EMTP. It looks up the content control tagged
    ''' tblPFTP and walks every paragraph in it, so one call processes the whole control. Short
    ''' values replace placeholders in place, and long texts go through TextToHtml and
    ''' ProcesamientoHTML into controls named like the placeholder. Attachment names come from
    ''' dtAdjuntos, and rows are dropped from tables chosen by position according to the evaluation
    ''' type.
    ''' </summary>
    Private Function Tags_BodyPFTP(Parrafo As Object, dr_AvancePF As SqlDataReader, ByRef NuevoBody As Body) As Boolean
        Dim OpenEl As Object
        Dim open_type_name As String
        Dim open_run As Run
        Dim open_child_el As Object
        Dim open_child_type_name As String
        Dim open_child_text As Text

        Dim drFile As DataRow
        Dim drFiles() As DataRow
        Dim stFiles As String
        Try
            ' "A" selects the type A branch below. Any other value, including "" from a missing
            ' PD_T2 row, takes the type B branch.
            Const sTpEval = "A"

            'PFTP
            Dim tblPFTP As SdtBlock = NuevoBody.Descendants(Of SdtBlock)().Where(Function(r) r.SdtProperties.GetFirstChild(Of Tag).Val = "tblPFTP").SingleOrDefault()
            Dim paragraphs = tblPFTP.Descendants(Of Paragraph)()

            stFiles = ""
            ' Tables are picked by their zero-based position among all tables nested in tblPFTP.
            ' Position 10 must hold the Slx_t2_texto_tipoeval and slxT2_tipoeval rows, 12 the part
            ' c rows and 13 the part d rows. Adding or removing an earlier table in the template
            ' shifts these positions, and a position past the last table yields Nothing.
            Dim trTipoEval As Table = tblPFTP.Descendants(Of Table).ElementAtOrDefault(10)
            Dim trT2c As Table = tblPFTP.Descendants(Of Table).ElementAtOrDefault(12)
            Dim trT2d As Table = tblPFTP.Descendants(Of Table).ElementAtOrDefault(13)

            For Each tagParagraph As Object In paragraphs
                For Each OpenEl In tagParagraph.ChildElements()
                    open_type_name = OpenEl.GetType().Name.ToUpper()
                    Select Case open_type_name
                        Case "RUN"
                            open_run = CType(OpenEl, Run)
                            For Each open_child_el In open_run.ChildElements
                                open_child_type_name = open_child_el.GetType().Name.ToUpper()
                                Select Case open_child_type_name
                                    Case "TEXT"
                                        open_child_text = CType(open_child_el, Text)

                                        ' Teacher data and generation time are filled here as in
                                        ' the self-evaluation report, from the fields DatosDocente
                                        ' set for this row.
                                        If open_child_text.Text.Contains("slxNombre") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxNombre", Nombre_Docente)
                                        End If
                                        If open_child_text.Text.Contains("slxAsignatura") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxAsignatura", Asignatura)
                                        End If
                                        If open_child_text.Text.Contains("slxRut") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxRut", Rut)
                                        End If
                                        If open_child_text.Text.Contains("slxFechaGeneracion") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxFechaGeneracion", Date.Now.ToString)
                                        End If
                                        'FICHA TERMINOS
                                        If open_child_text.Text.Contains("slxCurso") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxCurso", dr_AvancePF("T1_CURSO"))
                                        End If


                                        ' In this template slxModulo takes T1_MODULO, while
                                        ' Tags_BodyPF fills the same placeholder from
                                        ' T1_OBJ_CURR_TXT. The placeholders slxCObjetivo,
                                        ' slxDAprendizajeEsperado and slxeCriterios exist only
                                        ' here.
                                        If open_child_text.Text.Contains("slxModulo") Then
                                            ' A non-empty value replaces the whole content control
                                            ' tagged slxModulo with its HTML form. An empty value
                                            ' only erases the placeholder, so any label text in
                                            ' the same control stays. Every long-text field below
                                            ' follows the same pattern.
                                            If dr_AvancePF("T1_MODULO") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxModulo", TextToHtml(dr_AvancePF("T1_MODULO")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxModulo", "")
                                            End If
                                        End If

                                        If open_child_text.Text.Contains("slxCObjetivo") Then
                                            If dr_AvancePF("T1_OBJ_CURR_TXT") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxCObjetivo", TextToHtml(dr_AvancePF("T1_OBJ_CURR_TXT")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxCObjetivo", "")
                                            End If
                                        End If

                                        If open_child_text.Text.Contains("slxDAprendizajeEsperado") Then
                                            If dr_AvancePF("T1_APREN_ESP_TXT") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxDAprendizajeEsperado", TextToHtml(dr_AvancePF("T1_APREN_ESP_TXT")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxDAprendizajeEsperado", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxeCriterios") Then
                                            If dr_AvancePF("T1_CRITE_ACTIV_TXT") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxeCriterios", TextToHtml(dr_AvancePF("T1_CRITE_ACTIV_TXT")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxeCriterios", "")
                                            End If
                                        End If

                                        If open_child_text.Text.Contains("slxFecha1") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxFecha1", dr_AvancePF("T1_1_FECHA"))
                                        End If
                                        If open_child_text.Text.Contains("slxDuracion1") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxDuracion1", dr_AvancePF("T1_1_DURACION"))
                                        End If
                                        If open_child_text.Text.Contains("slxfObjetivos1") Then
                                            If dr_AvancePF("T1_1_OBJETIVOS") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxfObjetivos1", TextToHtml(dr_AvancePF("T1_1_OBJETIVOS")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxfObjetivos1", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxfDescripcion1") Then
                                            If dr_AvancePF("T1_1_DESCRIPCION") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxfDescripcion1", TextToHtml(dr_AvancePF("T1_1_DESCRIPCION")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxfDescripcion1", "")
                                            End If

                                        End If

                                        If open_child_text.Text.Contains("slxFecha2") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxFecha2", dr_AvancePF("T1_2_FECHA"))
                                        End If
                                        If open_child_text.Text.Contains("slxDuracion2") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxDuracion2", dr_AvancePF("T1_2_DURACION"))
                                        End If
                                        If open_child_text.Text.Contains("slxfObjetivos2") Then
                                            If dr_AvancePF("T1_2_OBJETIVOS") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxfObjetivos2", TextToHtml(dr_AvancePF("T1_2_OBJETIVOS")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxfObjetivos2", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxfDescripcion2") Then
                                            If dr_AvancePF("T1_2_DESCRIPCION") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxfDescripcion2", TextToHtml(dr_AvancePF("T1_2_DESCRIPCION")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxfDescripcion2", "")
                                            End If

                                        End If

                                        If open_child_text.Text.Contains("slxFecha3") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxFecha3", dr_AvancePF("T1_3_FECHA"))
                                        End If
                                        If open_child_text.Text.Contains("slxDuracion3") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxDuracion3", dr_AvancePF("T1_3_DURACION"))
                                        End If
                                        If open_child_text.Text.Contains("slxfObjetivos3") Then
                                            If dr_AvancePF("T1_3_OBJETIVOS") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxfObjetivos3", TextToHtml(dr_AvancePF("T1_3_OBJETIVOS")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxfObjetivos3", "")
                                            End If


                                        End If
                                        ' This placeholder has no "f" after "slx", unlike the
                                        ' first two description placeholders, and it is also the
                                        ' tag that its content control must carry.
                                        If open_child_text.Text.Contains("slxDescripcion3") Then
                                            If dr_AvancePF("T1_3_DESCRIPCION") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxDescripcion3", TextToHtml(dr_AvancePF("T1_3_DESCRIPCION")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxDescripcion3", "")
                                            End If

                                        End If

                                        'FICHA MODULO 2
                                        If open_child_text.Text.Contains("Slx_T2a") Then
                                            ' T2_OBJ_EVALUACION is filled the same way for both
                                            ' evaluation types, before the type-specific branch.
                                            If dr_AvancePF("T2_OBJ_EVALUACION") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_T2a", TextToHtml(dr_AvancePF("T2_OBJ_EVALUACION")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_T2a", "")
                                            End If

                                        End If

                                        ' Example: type "A" keeps the activity description and the
                                        ' PAUA attachment list and removes the part c and d rows.
                                        ' Type "B" or "" removes the activity rows, lists GPE
                                        ' files under b, lists PAUB files under c and prints the
                                        ' instruction text under d. The labels for b, c and d are
                                        ' written by the code, not taken from the template.
                                        If dr_AvancePF("T2_TIPO_EVALUACION") = sTpEval Then
                                            ' Ficha T. de Evaluación A
                                            If open_child_text.Text.Contains("Slx_t2_texto_c") Then

                                                ' Removal works on row text: every direct row of
                                                ' trT2c whose text contains this placeholder goes. A
                                                ' later call for the same placeholder finds nothing
                                                ' to remove.
                                                EliminarFilaTabla(trT2c, "Slx_t2_texto_c")

                                            End If
                                            If open_child_text.Text.Contains("Slxt2_evalb_c") Then

                                                EliminarFilaTabla(trT2c, "Slxt2_evalb_c")

                                            End If
                                            If open_child_text.Text.Contains("Slx_t2_texto_d") Then
                                                EliminarFilaTabla(trT2d, "Slx_t2_texto_d")

                                            End If

                                            If open_child_text.Text.Contains("Slxt2_evalb_d") Then

                                                EliminarFilaTabla(trT2d, "Slxt2_evalb_d")

                                            End If

                                            If open_child_text.Text.Contains("Slx_t2_texto_tipoeval") Then

                                                ' The type A label for part b replaces the
                                                ' placeholder text in place, inside the run that
                                                ' held it.
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t2_texto_tipoeval", "b. Describa detalladamente la actividad de evaluación y transcriba todas las instrucciones que entregó a sus estudiantes, paso a paso.")

                                            End If


                                            If open_child_text.Text.Contains("slxT2_tipoeval") Then
                                                If dr_AvancePF("T2_ACTIVIDAD_EVALUACION") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "slxT2_tipoeval", TextToHtml(dr_AvancePF("T2_ACTIVIDAD_EVALUACION")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("slxT2_tipoeval", "")
                                                End If

                                            End If

                                            If open_child_text.Text.Contains("Slx_t2_texto_adjunto") Then

                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t2_texto_adjunto", "Archivos Adjuntos: Adjunte la lista, escala o rúbrica")

                                            End If
                                            If open_child_text.Text.Contains("slxT2_archivos") Then
                                                stFiles = ""
                                                ' DataTable.Select filters the cached PD_DOCUMENTO
                                                ' rows. Each matching NOMBRE_DOCUMENTO_REAL is
                                                ' followed by "<br>", so "guia.pdf" and "pauta.docx"
                                                ' give "guia.pdf<br>pauta.docx<br>". That string
                                                ' goes to ProcesamientoHTML directly, without
                                                ' TextToHtml. With no match the placeholder is
                                                ' erased.
                                                drFiles = dtAdjuntos.Select("TIPO_MATERIAL='PAUA'")
                                                If drFiles.Length > 0 Then

                                                    For Each drFile In drFiles
                                                        stFiles &= drFile("NOMBRE_DOCUMENTO_REAL") & "<br>"
                                                    Next

                                                    ProcesamientoHTML(NuevoBody, "slxT2_archivos", stFiles)

                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("slxT2_archivos", "")
                                                End If
                                            End If

                                        Else
                                            ' Ficha T. de Evaluación B
                                            If open_child_text.Text.Contains("Slx_t2_texto_tipoeval") Then

                                                ' For type B, the rows holding the activity label
                                                ' and the activity text are removed from table 10,
                                                ' so those two placeholders are not filled.
                                                EliminarFilaTabla(trTipoEval, "Slx_t2_texto_tipoeval")

                                            End If
                                            If open_child_text.Text.Contains("slxT2_tipoeval") Then
                                                EliminarFilaTabla(trTipoEval, "slxT2_tipoeval")

                                            End If
                                            If open_child_text.Text.Contains("Slx_t2_texto_adjunto") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t2_texto_adjunto", "b. Archivos Adjuntos: Prueba o Guía")
                                            End If
                                            If open_child_text.Text.Contains("slxT2_archivos") Then
                                                stFiles = ""
                                                ' Type B lists GPE attachments under part b, where
                                                ' type A lists PAUA ones.
                                                drFiles = dtAdjuntos.Select("TIPO_MATERIAL='GPE'")
                                                If drFiles.Length > 0 Then

                                                    For Each drFile In drFiles
                                                        stFiles &= drFile("NOMBRE_DOCUMENTO_REAL") & "<br>"
                                                    Next

                                                    ProcesamientoHTML(NuevoBody, "slxT2_archivos", stFiles)

                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("slxT2_archivos", "")
                                                End If
                                            End If
                                            If open_child_text.Text.Contains("Slx_t2_texto_c") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t2_texto_c", "c. Archivos Adjuntos: Pauta de Corrección")
                                            End If
                                            If open_child_text.Text.Contains("Slxt2_evalb_c") Then
                                                stFiles = ""
                                                ' PAUB attachments appear only for type B, in the
                                                ' part c control.
                                                drFiles = dtAdjuntos.Select("TIPO_MATERIAL='PAUB'")
                                                If drFiles.Length > 0 Then

                                                    For Each drFile In drFiles
                                                        stFiles &= drFile("NOMBRE_DOCUMENTO_REAL") & "<br>"
                                                    Next

                                                    ProcesamientoHTML(NuevoBody, "Slxt2_evalb_c", stFiles)

                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slxt2_evalb_c", "")
                                                End If
                                            End If
                                            If open_child_text.Text.Contains("Slx_t2_texto_d") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t2_texto_d", "d. Si considera necesario dar cuenta de alguna aclaración o instrucción que entregó durante esta evaluación, escríbala.")
                                            End If
                                            If open_child_text.Text.Contains("Slxt2_evalb_d") Then
                                                If dr_AvancePF("T2_INSTRUCCION") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "Slxt2_evalb_d", TextToHtml(dr_AvancePF("T2_INSTRUCCION")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slxt2_evalb_d", "")
                                                End If
                                            End If
                                        End If

                                        ' Slxt2_b1 and slxT2_b differ in letter case, and Contains
                                        ' is case-sensitive. "Slxt2_b1" therefore never matches
                                        ' "slxT2_b", and each placeholder maps to its own field.
                                        If open_child_text.Text.Contains("Slxt2_b1") Then
                                            If dr_AvancePF("T2_ANALISIS_RESULT") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slxt2_b1", TextToHtml(dr_AvancePF("T2_ANALISIS_RESULT")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slxt2_b1", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxT2_b") Then
                                            If dr_AvancePF("T2_DESAF_ESTRATEG") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxT2_b", TextToHtml(dr_AvancePF("T2_DESAF_ESTRATEG")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxT2_b", "")
                                            End If

                                        End If
                                        ' Module 3 texts follow the usual pattern: HTML for a
                                        ' non-empty value, erased placeholder for an empty one.
                                        If open_child_text.Text.Contains("slxT3_a") Then
                                            If dr_AvancePF("T3_CARACT_ALUMNOS") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxT3_a", TextToHtml(dr_AvancePF("T3_CARACT_ALUMNOS")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxT3_a", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxT3_b1") Then
                                            If dr_AvancePF("T3_CONTEX_ERROR") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxT3_b1", TextToHtml(dr_AvancePF("T3_CONTEX_ERROR")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxT3_b1", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxT3_b2") Then
                                            If dr_AvancePF("T3_DESCRIP_ERROR") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxT3_b2", TextToHtml(dr_AvancePF("T3_DESCRIP_ERROR")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxT3_b2", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxT3_b3") Then
                                            If dr_AvancePF("T3_RETRO_ERROR") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxT3_b3", TextToHtml(dr_AvancePF("T3_RETRO_ERROR")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxT3_b3", "")
                                            End If
                                        End If
                                        ' The course for module 4 is replaced inline like the
                                        ' module 1 course.
                                        If open_child_text.Text.Contains("slx_t4_a") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slx_t4_a", dr_AvancePF("T4_CURSO"))
                                        End If

                                        If open_child_text.Text.Contains("Slx_t4_b") Then
                                            ' -1 is the ISNULL default from the query and stands
                                            ' for no T4 row or no value. A count of 25 is inserted
                                            ' as "25" through the HTML path, and a count of 0 is
                                            ' still printed.
                                            If dr_AvancePF("T4_CANTIDAD").ToString <> "-1" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_b", TextToHtml(dr_AvancePF("T4_CANTIDAD").ToString))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_b", "")
                                            End If

                                        End If
                                        ' Module 4 mapping in this template: c T4_MODULO, d
                                        ' T4_OB_CURRICULAR, e T4_APREN_ESP_TXT, f T4_CRITE_CLASE,
                                        ' g T4_OB_CLASE, h T4_CONTEX_CLASE, i T4_SITUACION.
                                        ' Tags_BodyPF maps c, d and e to other columns, so the
                                        ' same placeholder name carries different data in the two
                                        ' templates.
                                        If open_child_text.Text.Contains("Slx_t4_c") Then
                                            If dr_AvancePF("T4_MODULO") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_c", TextToHtml(dr_AvancePF("T4_MODULO")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_c", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("Slx_t4_d") Then
                                            If dr_AvancePF("T4_OB_CURRICULAR") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_d", TextToHtml(dr_AvancePF("T4_OB_CURRICULAR")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_d", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("Slx_t4_e") Then
                                            If dr_AvancePF("T4_APREN_ESP_TXT") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_e", TextToHtml(dr_AvancePF("T4_APREN_ESP_TXT")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_e", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("Slx_t4_f") Then
                                            If dr_AvancePF("T4_CRITE_CLASE") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_f", TextToHtml(dr_AvancePF("T4_CRITE_CLASE")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_f", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("Slx_t4_g") Then
                                            If dr_AvancePF("T4_OB_CLASE") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_g", TextToHtml(dr_AvancePF("T4_OB_CLASE")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_g", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("Slx_t4_h") Then
                                            If dr_AvancePF("T4_CONTEX_CLASE") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_h", TextToHtml(dr_AvancePF("T4_CONTEX_CLASE")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_h", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("Slx_t4_i") Then
                                            If dr_AvancePF("T4_SITUACION") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_i", TextToHtml(dr_AvancePF("T4_SITUACION")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_i", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("Slx_t4_archivos") Then
                                            stFiles = ""
                                            ' Module 4 attachments are selected by NOMBRE_TABLA
                                            ' rather than TIPO_MATERIAL, so any file stored
                                            ' against table T4 is listed.
                                            drFiles = dtAdjuntos.Select("NOMBRE_TABLA='T4'")
                                            If drFiles.Length > 0 Then

                                                For Each drFile In drFiles
                                                    stFiles &= drFile("NOMBRE_DOCUMENTO_REAL") & "<br>"
                                                Next

                                                ProcesamientoHTML(NuevoBody, "Slx_t4_archivos", stFiles)

                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_archivos", "")
                                            End If
                                        End If

                                        ' "N" writes "No Presentaré Módulo 3" in all five module-3
                                        ' placeholders, including the file list. Any other value,
                                        ' including "" when PD_T5 has no row, fills them from the
                                        ' T5 columns, which are then empty too, so the
                                        ' placeholders are simply erased.
                                        If dr_AvancePF("T5_OPCION_M3") = "N" Then
                                            ' No presentará Módulo 3

                                            If open_child_text.Text.Contains("Slx_t5_infogeneral") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t5_infogeneral", "No Presentaré Módulo 3")
                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_a1") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t5_a1", "No Presentaré Módulo 3")

                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_a2") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t5_a2", "No Presentaré Módulo 3")
                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_files") Then
                                                stFiles = ""
                                                drFiles = dtAdjuntos.Select("NOMBRE_TABLA='T5'")

                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t5_files", "No Presentaré Módulo 3")

                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_b") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t5_b", "No Presentaré Módulo 3")
                                            End If

                                        Else
                                            If open_child_text.Text.Contains("Slx_t5_infogeneral") Then
                                                If dr_AvancePF("T5_TC_GENERAL") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "Slx_t5_infogeneral", TextToHtml(dr_AvancePF("T5_TC_GENERAL")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slx_t5_infogeneral", "")
                                                End If
                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_a1") Then
                                                If dr_AvancePF("T5_TC_MOTIVACION") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "Slx_t5_a1", TextToHtml(dr_AvancePF("T5_TC_MOTIVACION")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slx_t5_a1", "")
                                                End If

                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_a2") Then
                                                If dr_AvancePF("T5_TC_EXPERIENCIA") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "Slx_t5_a2", TextToHtml(dr_AvancePF("T5_TC_EXPERIENCIA")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slx_t5_a2", "")
                                                End If

                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_files") Then
                                                stFiles = ""
                                                ' Module 5 attachments are selected by NOMBRE_TABLA
                                                ' 'T5' and listed only in this branch.
                                                drFiles = dtAdjuntos.Select("NOMBRE_TABLA='T5'")
                                                If drFiles.Length > 0 Then

                                                    For Each drFile In drFiles
                                                        stFiles &= drFile("NOMBRE_DOCUMENTO_REAL") & "<br>"
                                                    Next

                                                    ProcesamientoHTML(NuevoBody, "Slx_t5_files", stFiles)

                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slx_t5_files", "")
                                                End If
                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_b") Then
                                                If dr_AvancePF("T5_TC_BALANCE") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "Slx_t5_b", TextToHtml(dr_AvancePF("T5_TC_BALANCE")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slx_t5_b", "")
                                                End If

                                            End If

                                        End If


                                End Select


                            Next

                    End Select
                Next
            Next


            Return True
        Catch e As Exception
            Throw e
        End Try
    End Function
    ''' <summary>
    ''' Fills the portfolio template for every level except EMTP. It has the same structure as
    ''' Tags_BodyPFTP: it searches the tblPFTP control and processes all of its paragraphs in one
    ''' call. It adds specialty rows for modules 1 and 4, shown only for subject code EAEMCN with a
    ''' non-empty specialty, and it uses different table positions and module-4 fields.
    ''' </summary>
    Private Function Tags_BodyPF(Parrafo As Object, dr_AvancePF As SqlDataReader, ByRef NuevoBody As Body) As Boolean
        Dim OpenEl As Object
        Dim open_type_name As String
        Dim open_run As Run
        Dim open_child_el As Object
        Dim open_child_type_name As String
        Dim open_child_text As Text

        Dim drFile As DataRow
        Dim drFiles() As DataRow
        Dim stFiles As String
        Try
            Dim tblPFTP As SdtBlock = NuevoBody.Descendants(Of SdtBlock)().Where(Function(r) r.SdtProperties.GetFirstChild(Of Tag).Val = "tblPFTP").SingleOrDefault()
            Dim paragraphs = tblPFTP.Descendants(Of Paragraph)()

            stFiles = ""
            ' Positions in this template, counted from zero among all tables nested in tblPFTP: 1
            ' holds the module-1 specialty rows, 8 the activity rows, 10 the part c rows, 11 the
            ' part d rows and 16 the module-4 specialty rows. They must be updated if tables are
            ' added, removed or reordered in the template.
            Dim trT1refEsp As Table = tblPFTP.Descendants(Of Table).ElementAtOrDefault(1)
            Dim trTipoEval As Table = tblPFTP.Descendants(Of Table).ElementAtOrDefault(8)
            Dim trT2c As Table = tblPFTP.Descendants(Of Table).ElementAtOrDefault(10)
            Dim trT2d As Table = tblPFTP.Descendants(Of Table).ElementAtOrDefault(11)
            Dim tblt4Especialidad As Table = tblPFTP.Descendants(Of Table).ElementAtOrDefault(16)

            For Each tagParagraph As Object In paragraphs
                For Each OpenEl In tagParagraph.ChildElements()
                    open_type_name = OpenEl.GetType().Name.ToUpper()
                    Select Case open_type_name
                        Case "RUN"
                            open_run = CType(OpenEl, Run)
                            For Each open_child_el In open_run.ChildElements
                                open_child_type_name = open_child_el.GetType().Name.ToUpper()
                                Select Case open_child_type_name
                                    Case "TEXT"
                                        open_child_text = CType(open_child_el, Text)

                                        If open_child_text.Text.Contains("slxNombre") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxNombre", Nombre_Docente)
                                        End If
                                        If open_child_text.Text.Contains("slxAsignatura") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxAsignatura", Asignatura)
                                        End If
                                        If open_child_text.Text.Contains("slxRut") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxRut", Rut)
                                        End If

                                        If open_child_text.Text.Contains("slxFechaGeneracion") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxFechaGeneracion", Date.Now.ToString)
                                        End If
                                        'Sólo para la especialidad EAEMCN, mostrar "Especialidad: (sigla)(espacio)(nombre ID asignatura principal a impartir)

                                        If dr_AvancePF("COD_SUBSECTOR") = "EAEMCN" Then
                                            If dr_AvancePF("T1_ASIGNATURA_EAEMCN") <> "" Then
                                                If open_child_text.Text.Contains("slxTextoEspecialidad") Then
                                                    open_child_text.Text = open_child_text.Text.Replace("slxTextoEspecialidad", "Especialidad")
                                                End If

                                                If open_child_text.Text.Contains("slxEspecialidad") Then
                                                    open_child_text.Text = open_child_text.Text.Replace("slxEspecialidad", dr_AvancePF("T1_ASIGNATURA_EAEMCN"))
                                                End If
                                            Else
                                                If open_child_text.Text.Contains("slxTextoEspecialidad") Then
                                                    EliminarFilaTabla(trT1refEsp, "slxTextoEspecialidad")
                                                End If

                                                If open_child_text.Text.Contains("slxEspecialidad") Then
                                                    EliminarFilaTabla(trT1refEsp, "slxEspecialidad")
                                                End If
                                            End If
                                        Else
                                            If open_child_text.Text.Contains("slxTextoEspecialidad") Then
                                                EliminarFilaTabla(trT1refEsp, "slxTextoEspecialidad")
                                            End If

                                            If open_child_text.Text.Contains("slxEspecialidad") Then
                                                EliminarFilaTabla(trT1refEsp, "slxEspecialidad")
                                            End If

                                        End If

                                        If open_child_text.Text.Contains("slxCurso") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxCurso", dr_AvancePF("T1_CURSO"))
                                        End If


                                        ' Here slxModulo takes T1_OBJ_CURR_TXT, not T1_MODULO as
                                        ' in the EMTP template.
                                        If open_child_text.Text.Contains("slxModulo") Then
                                            If dr_AvancePF("T1_OBJ_CURR_TXT") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxModulo", TextToHtml(dr_AvancePF("T1_OBJ_CURR_TXT")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxModulo", "")
                                            End If
                                        End If
                                        If open_child_text.Text.Contains("slxFecha1") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxFecha1", dr_AvancePF("T1_1_FECHA"))
                                        End If
                                        If open_child_text.Text.Contains("slxDuracion1") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxDuracion1", dr_AvancePF("T1_1_DURACION"))
                                        End If
                                        If open_child_text.Text.Contains("slxfObjetivos1") Then
                                            If dr_AvancePF("T1_1_OBJETIVOS") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxfObjetivos1", TextToHtml(dr_AvancePF("T1_1_OBJETIVOS")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxfObjetivos1", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxfDescripcion1") Then
                                            If dr_AvancePF("T1_1_DESCRIPCION") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxfDescripcion1", TextToHtml(dr_AvancePF("T1_1_DESCRIPCION")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxfDescripcion1", "")
                                            End If

                                        End If

                                        If open_child_text.Text.Contains("slxFecha2") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxFecha2", dr_AvancePF("T1_2_FECHA"))
                                        End If
                                        If open_child_text.Text.Contains("slxDuracion2") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxDuracion2", dr_AvancePF("T1_2_DURACION"))
                                        End If
                                        If open_child_text.Text.Contains("slxfObjetivos2") Then
                                            If dr_AvancePF("T1_2_OBJETIVOS") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxfObjetivos2", TextToHtml(dr_AvancePF("T1_2_OBJETIVOS")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxfObjetivos2", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxfDescripcion2") Then
                                            If dr_AvancePF("T1_2_DESCRIPCION") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxfDescripcion2", TextToHtml(dr_AvancePF("T1_2_DESCRIPCION")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxfDescripcion2", "")
                                            End If

                                        End If

                                        If open_child_text.Text.Contains("slxFecha3") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxFecha3", dr_AvancePF("T1_3_FECHA"))
                                        End If
                                        If open_child_text.Text.Contains("slxDuracion3") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slxDuracion3", dr_AvancePF("T1_3_DURACION"))
                                        End If
                                        If open_child_text.Text.Contains("slxfObjetivos3") Then
                                            If dr_AvancePF("T1_3_OBJETIVOS") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxfObjetivos3", TextToHtml(dr_AvancePF("T1_3_OBJETIVOS")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxfObjetivos3", "")
                                            End If


                                        End If
                                        If open_child_text.Text.Contains("slxDescripcion3") Then
                                            If dr_AvancePF("T1_3_DESCRIPCION") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxDescripcion3", TextToHtml(dr_AvancePF("T1_3_DESCRIPCION")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxDescripcion3", "")
                                            End If

                                        End If

                                        'FICHA MODULO 2
                                        If open_child_text.Text.Contains("Slx_T2a") Then
                                            If dr_AvancePF("T2_OBJ_EVALUACION") <> "" Then

                                                ProcesamientoHTML(NuevoBody, "Slx_T2a", TextToHtml(dr_AvancePF("T2_OBJ_EVALUACION")))
                                            Else

                                                open_child_text.Text = open_child_text.Text.Replace("Slx_T2a", "")
                                            End If

                                        End If
                                        ' The literal "A" plays the part that sTpEval plays in
                                        ' Tags_BodyPFTP, with the same branch rules. Only the type
                                        ' A attachment label text differs from the EMTP version.
                                        If dr_AvancePF("T2_TIPO_EVALUACION") = "A" Then
                                            ' Ficha T. de Evaluación A
                                            If open_child_text.Text.Contains("Slx_t2_texto_c") Then

                                                EliminarFilaTabla(trT2c, "Slx_t2_texto_c")

                                            End If
                                            If open_child_text.Text.Contains("Slxt2_evalb_c") Then

                                                EliminarFilaTabla(trT2c, "Slxt2_evalb_c")

                                            End If
                                            If open_child_text.Text.Contains("Slx_t2_texto_d") Then
                                                EliminarFilaTabla(trT2d, "Slx_t2_texto_d")

                                            End If
                                            If open_child_text.Text.Contains("Slxt2_evalb_d") Then

                                                EliminarFilaTabla(trT2d, "Slxt2_evalb_d")

                                            End If
                                            If open_child_text.Text.Contains("Slx_t2_texto_tipoeval") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t2_texto_tipoeval", "b. Describa detalladamente la actividad de evaluación y transcriba todas las instrucciones que entregó a sus estudiantes, paso a paso.")
                                            End If
                                            If open_child_text.Text.Contains("slxT2_tipoeval") Then
                                                If dr_AvancePF("T2_ACTIVIDAD_EVALUACION") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "slxT2_tipoeval", TextToHtml(dr_AvancePF("T2_ACTIVIDAD_EVALUACION")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("slxT2_tipoeval", "")
                                                End If

                                            End If
                                            If open_child_text.Text.Contains("Slx_t2_texto_adjunto") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t2_texto_adjunto", "Archivos Adjuntos: Adjunte la Pauta de Corrección")
                                            End If
                                            If open_child_text.Text.Contains("slxT2_archivos") Then
                                                stFiles = ""
                                                ' Type A lists PAUA attachments under part b, as in
                                                ' the EMTP template.
                                                drFiles = dtAdjuntos.Select("TIPO_MATERIAL='PAUA'")
                                                If drFiles.Length > 0 Then

                                                    For Each drFile In drFiles
                                                        stFiles &= drFile("NOMBRE_DOCUMENTO_REAL") & "<br>"
                                                    Next

                                                    ProcesamientoHTML(NuevoBody, "slxT2_archivos", stFiles)

                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("slxT2_archivos", "")
                                                End If
                                            End If

                                        Else
                                            ' Ficha T. de Evaluación B
                                            If open_child_text.Text.Contains("Slx_t2_texto_tipoeval") Then

                                                ' For type B, table 8 loses its activity rows, where
                                                ' the EMTP template uses table 10.
                                                EliminarFilaTabla(trTipoEval, "Slx_t2_texto_tipoeval")

                                            End If
                                            If open_child_text.Text.Contains("slxT2_tipoeval") Then
                                                EliminarFilaTabla(trTipoEval, "slxT2_tipoeval")

                                            End If
                                            If open_child_text.Text.Contains("Slx_t2_texto_adjunto") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t2_texto_adjunto", "b. Archivos Adjuntos: Prueba o Guía")
                                            End If
                                            If open_child_text.Text.Contains("slxT2_archivos") Then
                                                stFiles = ""
                                                drFiles = dtAdjuntos.Select("TIPO_MATERIAL='GPE'")
                                                If drFiles.Length > 0 Then

                                                    For Each drFile In drFiles
                                                        stFiles &= drFile("NOMBRE_DOCUMENTO_REAL") & "<br>"
                                                    Next

                                                    ProcesamientoHTML(NuevoBody, "slxT2_archivos", stFiles)

                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("slxT2_archivos", "")
                                                End If
                                            End If
                                            If open_child_text.Text.Contains("Slx_t2_texto_c") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t2_texto_c", "c. Archivos Adjuntos: Pauta de Corrección")
                                            End If
                                            If open_child_text.Text.Contains("Slxt2_evalb_c") Then
                                                stFiles = ""
                                                drFiles = dtAdjuntos.Select("TIPO_MATERIAL='PAUB'")
                                                If drFiles.Length > 0 Then

                                                    For Each drFile In drFiles
                                                        stFiles &= drFile("NOMBRE_DOCUMENTO_REAL") & "<br>"
                                                    Next

                                                    ProcesamientoHTML(NuevoBody, "Slxt2_evalb_c", stFiles)

                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slxt2_evalb_c", "")
                                                End If
                                            End If
                                            If open_child_text.Text.Contains("Slx_t2_texto_d") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t2_texto_d", "d. Si considera necesario dar cuenta de alguna aclaración o instrucción que entregó durante esta evaluación, escríbala.")
                                            End If
                                            If open_child_text.Text.Contains("Slxt2_evalb_d") Then
                                                If dr_AvancePF("T2_INSTRUCCION") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "Slxt2_evalb_d", TextToHtml(dr_AvancePF("T2_INSTRUCCION")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slxt2_evalb_d", "")
                                                End If
                                            End If

                                        End If

                                        ' As in the EMTP template, the case-sensitive Contains
                                        ' keeps Slxt2_b1 and slxT2_b apart.
                                        If open_child_text.Text.Contains("Slxt2_b1") Then
                                            If dr_AvancePF("T2_ANALISIS_RESULT") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slxt2_b1", TextToHtml(dr_AvancePF("T2_ANALISIS_RESULT")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slxt2_b1", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxT2_b") Then
                                            If dr_AvancePF("T2_DESAF_ESTRATEG") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxT2_b", TextToHtml(dr_AvancePF("T2_DESAF_ESTRATEG")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxT2_b", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxT3_a") Then
                                            If dr_AvancePF("T3_CARACT_ALUMNOS") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxT3_a", TextToHtml(dr_AvancePF("T3_CARACT_ALUMNOS")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxT3_a", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxT3_b1") Then
                                            If dr_AvancePF("T3_CONTEX_ERROR") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxT3_b1", TextToHtml(dr_AvancePF("T3_CONTEX_ERROR")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxT3_b1", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxT3_b2") Then
                                            If dr_AvancePF("T3_DESCRIP_ERROR") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxT3_b2", TextToHtml(dr_AvancePF("T3_DESCRIP_ERROR")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxT3_b2", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("slxT3_b3") Then
                                            If dr_AvancePF("T3_RETRO_ERROR") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "slxT3_b3", TextToHtml(dr_AvancePF("T3_RETRO_ERROR")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("slxT3_b3", "")
                                            End If

                                        End If

                                        'FICHA MODULO 4

                                        If dr_AvancePF("COD_SUBSECTOR") = "EAEMCN" Then
                                            If dr_AvancePF("T4_ASIGNATURA_EAEMCN") <> "" Then

                                                If open_child_text.Text.Contains("Slxt4TextoEspecialidad") Then
                                                    open_child_text.Text = open_child_text.Text.Replace("Slxt4TextoEspecialidad", "Especialidad")
                                                End If
                                                If open_child_text.Text.Contains("slxt4Especialidad") Then
                                                    open_child_text.Text = open_child_text.Text.Replace("slxt4Especialidad", dr_AvancePF("T4_ASIGNATURA_EAEMCN"))
                                                End If
                                            Else
                                                If open_child_text.Text.Contains("Slxt4TextoEspecialidad") Then
                                                    EliminarFilaTabla(tblt4Especialidad, "Slxt4TextoEspecialidad")
                                                End If
                                                If open_child_text.Text.Contains("slxt4Especialidad") Then
                                                    EliminarFilaTabla(tblt4Especialidad, "slxt4Especialidad")
                                                End If
                                            End If
                                        Else
                                            If open_child_text.Text.Contains("Slxt4TextoEspecialidad") Then
                                                EliminarFilaTabla(tblt4Especialidad, "Slxt4TextoEspecialidad")
                                            End If
                                            If open_child_text.Text.Contains("slxt4Especialidad") Then
                                                EliminarFilaTabla(tblt4Especialidad, "slxt4Especialidad")
                                            End If
                                        End If


                                        If open_child_text.Text.Contains("slx_t4_a") Then
                                            open_child_text.Text = open_child_text.Text.Replace("slx_t4_a", dr_AvancePF("T4_CURSO"))
                                        End If

                                        If open_child_text.Text.Contains("Slx_t4_b") Then
                                            ' The string is compared with the number -1, so VB
                                            ' converts it to a number before comparing. The ISNULL
                                            ' default still reads as no value, as it does in the
                                            ' EMTP template's string comparison.
                                            If dr_AvancePF("T4_CANTIDAD").ToString <> -1 Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_b", TextToHtml(dr_AvancePF("T4_CANTIDAD").ToString))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_b", "")
                                            End If

                                        End If
                                        ' Module 4 mapping in this template: c T4_OB_CURRICULAR, d
                                        ' T4_OB_CLASE, e T4_SITUACION. No f to i placeholders are
                                        ' handled here.
                                        If open_child_text.Text.Contains("Slx_t4_c") Then
                                            If dr_AvancePF("T4_OB_CURRICULAR") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_c", TextToHtml(dr_AvancePF("T4_OB_CURRICULAR")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_c", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("Slx_t4_d") Then
                                            If dr_AvancePF("T4_OB_CLASE") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_d", TextToHtml(dr_AvancePF("T4_OB_CLASE")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_d", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("Slx_t4_e") Then
                                            If dr_AvancePF("T4_SITUACION") <> "" Then
                                                ProcesamientoHTML(NuevoBody, "Slx_t4_e", TextToHtml(dr_AvancePF("T4_SITUACION")))
                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_e", "")
                                            End If

                                        End If
                                        If open_child_text.Text.Contains("Slx_t4_archivos") Then
                                            stFiles = ""
                                            ' T4 attachments are selected by NOMBRE_TABLA, the
                                            ' same as in the EMTP template.
                                            drFiles = dtAdjuntos.Select("NOMBRE_TABLA='T4'")
                                            If drFiles.Length > 0 Then

                                                For Each drFile In drFiles
                                                    stFiles &= drFile("NOMBRE_DOCUMENTO_REAL") & "<br>"
                                                Next

                                                ProcesamientoHTML(NuevoBody, "Slx_t4_archivos", stFiles)

                                            Else
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t4_archivos", "")
                                            End If
                                        End If

                                        'FICHA MODULO 5
                                        If dr_AvancePF("T5_OPCION_M3") = "N" Then
                                            ' No presentará Módulo 3

                                            If open_child_text.Text.Contains("Slx_t5_infogeneral") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t5_infogeneral", "No Presentaré Módulo 3")
                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_a1") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t5_a1", "No Presentaré Módulo 3")

                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_a2") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t5_a2", "No Presentaré Módulo 3")
                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_files") Then
                                                stFiles = ""
                                                drFiles = dtAdjuntos.Select("NOMBRE_TABLA='T5'")
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t5_files", "No Presentaré Módulo 3")

                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_b") Then
                                                open_child_text.Text = open_child_text.Text.Replace("Slx_t5_b", "No Presentaré Módulo 3")
                                            End If

                                        Else
                                            If open_child_text.Text.Contains("Slx_t5_infogeneral") Then
                                                If dr_AvancePF("T5_TC_GENERAL") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "Slx_t5_infogeneral", TextToHtml(dr_AvancePF("T5_TC_GENERAL")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slx_t5_infogeneral", "")
                                                End If
                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_a1") Then
                                                If dr_AvancePF("T5_TC_MOTIVACION") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "Slx_t5_a1", TextToHtml(dr_AvancePF("T5_TC_MOTIVACION")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slx_t5_a1", "")
                                                End If

                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_a2") Then
                                                If dr_AvancePF("T5_TC_EXPERIENCIA") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "Slx_t5_a2", TextToHtml(dr_AvancePF("T5_TC_EXPERIENCIA")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slx_t5_a2", "")
                                                End If

                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_files") Then
                                                stFiles = ""
                                                drFiles = dtAdjuntos.Select("NOMBRE_TABLA='T5'")
                                                If drFiles.Length > 0 Then

                                                    For Each drFile In drFiles
                                                        stFiles &= drFile("NOMBRE_DOCUMENTO_REAL") & "<br>"
                                                    Next

                                                    ProcesamientoHTML(NuevoBody, "Slx_t5_files", stFiles)

                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slx_t5_files", "")
                                                End If
                                            End If
                                            If open_child_text.Text.Contains("Slx_t5_b") Then
                                                If dr_AvancePF("T5_TC_BALANCE") <> "" Then
                                                    ProcesamientoHTML(NuevoBody, "Slx_t5_b", TextToHtml(dr_AvancePF("T5_TC_BALANCE")))
                                                Else
                                                    open_child_text.Text = open_child_text.Text.Replace("Slx_t5_b", "")
                                                End If

                                            End If

                                        End If


                                End Select


                            Next

                    End Select
                Next
            Next


            Return True
        Catch e As Exception
            Throw e
        End Try
    End Function

    ''' <summary>
    ''' Removes from Tabla every direct child row whose combined cell text contains tagRef. Rows of
    ''' tables nested inside cells are not examined. A row is dropped even when the placeholder sits
    ''' in only one of its cells, and a call that matches nothing changes nothing. The result is
    ''' always True, and Tabla must not be Nothing.
    ''' </summary>
    Private Function EliminarFilaTabla(ByRef Tabla As Table, tagRef As String) As Boolean
        Dim rows = Tabla.Elements(Of TableRow)()
        For Each row As TableRow In rows
            ' InnerText joins the text of every run in the row without separators. A placeholder
            ' split across runs is therefore still found here, unlike in the tag methods, which
            ' test single Text elements.
            Dim StTxt As String = row.InnerText
            If StTxt.IndexOf(tagRef) >= 0 Then
                row.Remove()
            End If
        Next

        Return True
    End Function

#End Region

End Class
