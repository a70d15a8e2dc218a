Imports System.Web.Services
Imports Solex.Base.DataAccess
Imports Newtonsoft.Json
Imports Solex.Base.Comun
Imports System.Data.SqlClient

Imports System.Web
Imports System.Web.Services.Protocols
Imports System.IO
Imports System.Web.UI

''' <summary>
''' Code-behind for a page that reports how far a teacher has filled in the portfolio for the
''' evaluation in Session("IdEvaluacion"). Page_Load draws a status table of filled and empty boxes
''' into TablaAvancePF. The shared page methods build, cache and export a fuller HTML report.
''' Informe_AvancePF joins DatosDocente and Tarea1 to Tarea5 into Session("AvancePF"), and
''' GuardarHTML later writes that cached string to disk, so it relies on Informe_AvancePF having run
''' earlier in the same session.
''' </summary>
Public Class AvancePortafolio
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Filled from session state during Page_Load. ASP.NET builds a new page instance for each
    ''' request, so these fields only hold values for the request in progress.
    ''' </summary>
    Dim myBoSession As Solex.Base.DataAccess.BOSession
    ''' <summary>
    ''' BOSET cached in session under the key Aplicacion_ID &amp; "_Boset". It is pointed at
    ''' TablaMaestra and filtered by evaluation before its counters are read with GetInteger and
    ''' GetString.
    ''' </summary>
    Dim myBoSet As BOSET
    Dim myBosetT1 As BOSET
    ''' <summary>
    ''' Used as the session-key prefix for the cached BOSET (giving "298_Boset") and as the argument
    ''' to GetBoset. descargaPDFPF repeats the same value locally so it can reach that cached BOSET
    ''' from a shared method.
    ''' </summary>
    Dim Aplicacion_ID As Integer = 298
    ''' <summary>
    ''' Table that the cached BOSET is switched to before filling. Its columns hold the per-box
    ''' counters summed below, and descargaPDFPF updates the same table by name.
    ''' </summary>
    Dim TablaMaestra As String = "PD_ESTADO_AVANCE"

    ''' <summary>
    ''' Builds the progress table as one HTML string and assigns it to TablaAvancePF. The counters
    ''' come from the status row of the current evaluation, the class dates come from a direct read
    ''' of PD_T1, and the layout switches on the level code held in Session("CodNivel").
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' All of the work below runs only on a first request. A postback goes straight to the
        ' Rut_Docente assignment at the end of the method.
        If Not Page.IsPostBack Then

            ' The BOSET is created once per session and reused on later visits. A fresh one has
            ' ApplyFilter switched on so that the SearchFilter set below takes effect.
            If CType(Session(Aplicacion_ID & "_Boset"), BOSET) Is Nothing Then
                Session(Aplicacion_ID & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Aplicacion_ID, True)
                CType(Session(Aplicacion_ID & "_Boset"), BOSET).ApplyFilter = True
            Else
                ' A reused BOSET keeps its selections from earlier use in the session. Clearing
                ' them makes every visit start with nothing selected.
                CType(Session(Aplicacion_ID & "_Boset"), BOSET).SelectedIDs.Clear()
            End If
            ' Both objects are read back from session into the instance fields. This works because
            ' the block above has just ensured that the BOSET key exists.
            myBoSession = CType(System.Web.HttpContext.Current.Session("MySession"), Solex.Base.DataAccess.BOSession)
            myBoSet = CType(System.Web.HttpContext.Current.Session(Aplicacion_ID & "_Boset"), Solex.Base.DataAccess.BOSET)
            ' The table must be chosen before SearchFilter and FillBoset. Otherwise the filter
            ' would apply to whichever table the cached BOSET last pointed at.
            myBoSet.CurrentTable = TablaMaestra
            ' The filter is built from the raw session value. With IdEvaluacion = 57 the filter
            ' reads "ID_EVALUACION = 57", so RowCount later tells whether a status row exists for
            ' that evaluation.
            myBoSet.SearchFilter = "ID_EVALUACION = " & Session("IdEvaluacion")
            myBoSet.FillBoset(4)

            Dim Habilitar_Descarga As String = String.Empty
            Dim nivel_codigo As String = String.Empty
            Dim sql As String
            Dim IdEvaluacion As Integer
            Dim html2 As New System.Text.StringBuilder

            Dim MyDataReader As SqlClient.SqlDataReader
            Dim fecha1, fecha2, fecha3 As String

            Dim objT1 As Solex.Base.Comun.Utilities
            objT1 = New Solex.Base.Comun.Utilities

            ' Session("IdEvaluacion") is converted to an Integer here. The PD_T1 query below is
            ' then built from that number, while the filter above used the session value as it
            ' stood.
            IdEvaluacion = CType(Session("IdEvaluacion"), Integer)
            'T1
            sql = "SELECT T1_1_FECHA, T1_2_FECHA, T1_3_FECHA FROM PD_T1 WHERE ID_EVALUACION = " & IdEvaluacion
            ' The three class dates are read straight from PD_T1 rather than from the status
            ' BOSET. This is because the status row's T1_n_FECHA columns are used as counters (see
            ' T1cantRecuadros), not as date text.
            MyDataReader = myBoSet.ExecuteReader(sql)
            ' If several PD_T1 rows match, the last row read wins. If none match, the three
            ' variables stay Nothing, and VB's string = then treats Nothing as equal to "", so
            ' each class shows "SIN FECHA".
            While MyDataReader.Read
                fecha1 = MyDataReader.Item(0).ToString
                fecha2 = MyDataReader.Item(1).ToString
                fecha3 = MyDataReader.Item(2).ToString
            End While
            ' The reader is closed before the ExecuteScalar call below runs on the same BOSET.
            MyDataReader.Close()
            MyDataReader = Nothing

            ' A single configuration value is read from bo_parametros. It decides whether the PDF
            ' download control is made visible.
            Habilitar_Descarga = myBoSet.ExecuteScalar("select valor from bo_parametros where parametro='HABILITAR DESCARGA PDF PORTAFOLIO'")

            ' The string result is compared with the number 1, relying on VB's implicit
            ' conversion. Only a value equal to 1 adds the style; any other value leaves the
            ' control's markup styling as it is.
            If Habilitar_Descarga = 1 Then
                Mostrar_Avance_PDF_PF.Style.Add("display", "normal")
            End If

            ' The level code chooses between two layouts. "EMTP" adds a general-information row
            ' for planning, labels task 4 as a recorded segment, and uses the eight-field task 4
            ' count; every other code uses the standard layout.
            nivel_codigo = CType(Session("CodNivel"), String)

            ' Each data row below has three cells: task label, question, and status. Task labels
            ' span their question rows through rowspan, so the number of rows appended for a task
            ' must match its rowspan.
            html2.Append("<table style='margin-left: auto;margin-right: auto; width:55%'>")

            html2.Append("<tr>")
            html2.Append("<td style='text-align:center'>Tarea</td>")
            html2.Append("<td>Pregunta</td>")
            html2.Append("<td>Estado de Avance</td>")
            html2.Append("</tr>")

            ' With no status row for the evaluation, none of the counters exist. The table then
            ' holds only the header and a single "not yet entered" message row.
            If myBoSet.RowCount > 0 Then
                ' Each T1_n sum adds four per-box counters for one class table, and the result is
                ' read as a count of filled boxes. For example, counters 1, 1, 0 and 1 give 3,
                ' which is below 4, so that class gets the red "Hay recuadros SIN texto" cell.
                Dim T1cantRecuadros As Integer = CType(myBoSet.GetInteger("T1_1_FECHA") + myBoSet.GetInteger("T1_1_DURACION") + myBoSet.GetInteger("T1_1_OBJETIVOS") + myBoSet.GetInteger("T1_1_DESCRIPCION"), Integer)
                Dim T2cantRecuadros As Integer = CType(myBoSet.GetInteger("T1_2_FECHA") + myBoSet.GetInteger("T1_2_DURACION") + myBoSet.GetInteger("T1_2_OBJETIVOS") + myBoSet.GetInteger("T1_2_DESCRIPCION"), Integer)
                Dim T3cantRecuadros As Integer = CType(myBoSet.GetInteger("T1_3_FECHA") + myBoSet.GetInteger("T1_3_DURACION") + myBoSet.GetInteger("T1_3_OBJETIVOS") + myBoSet.GetInteger("T1_3_DESCRIPCION"), Integer)
                ' The five general-information counters are only shown for EMTP, where all five
                ' must add up to at least 5 for the white "all filled" cell.
                Dim T1general As Integer = CType(myBoSet.GetInteger("T1_CURSO") + myBoSet.GetInteger("T1_MODULO") + myBoSet.GetInteger("T1_OBJ_CURR_TXT") + myBoSet.GetInteger("T1_CRITE_ACTIV_TXT") + myBoSet.GetInteger("T1_APREN_ESP_TXT"), Integer)

                ' The EMTP planning label spans 4 rows: the general row plus the three class rows.
                ' The other levels span 3 rows, so the cell opening the row differs between the
                ' branches.
                If nivel_codigo = "EMTP" Then
                    html2.Append("<tr> <td rowspan='4' style='background-color:#7FA3CF; text-align:center'> <b> Planificación </b> </td>")
                    html2.Append("<td> Información general Planificación (curso, módulo, etc.) </td>")
                    ' Status cells use two colours. #953735 with white font marks something
                    ' missing, and #FFFFFF marks complete; the same pair is used for every status
                    ' cell in this table.
                    If T1general < 5 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> Hay recuadros SIN texto. </td>")
                    Else
                        html2.Append("<td style='background-color:#FFFFFF'> Todos los recuadros tienen texto. </td> ")
                    End If
                    html2.Append("</tr>")

                    ' An empty date (or the Nothing left when PD_T1 had no row) prints "SIN
                    ' FECHA". Any other value is passed through TextToHtml before being placed
                    ' inside the bold tag.
                    If fecha1 = "" Then
                        html2.Append("<tr> <td> Tabla descripción de clases </br> <b>SIN FECHA</b> </td>")
                    Else
                        html2.Append("<tr> <td> Tabla descripción de clases </br> <b>" & objT1.TextToHtml(fecha1) & "</b> </td>")
                    End If

                    If T1cantRecuadros < 4 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> Hay recuadros SIN texto. </td>")
                    Else
                        html2.Append("<td style='background-color:#FFFFFF'> Todos los recuadros tienen texto. </td> ")
                    End If
                    html2.Append("</tr>")

                Else
                    ' In this layout the class-1 cells go on the same row as the rowspan label, so
                    ' no separate "<tr>" is opened before them.
                    html2.Append("<tr> <td rowspan='3' style='background-color:#7FA3CF; text-align:center'> <b> Planificación </b> </td>")
                    If fecha1 = "" Then
                        html2.Append("<td> Tabla descripción de clases </br> <b>SIN FECHA</b> </td>")
                    Else
                        html2.Append("<td> Tabla descripción de clases </br> <b>" & objT1.TextToHtml(fecha1) & "</b> </td>")
                    End If
                    If T1cantRecuadros < 4 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> Hay recuadros SIN texto. </td>")
                    Else
                        html2.Append("<td style='background-color:#FFFFFF'> Todos los recuadros tienen texto. </td> ")
                    End If
                    html2.Append("</tr>")
                End If

                ' Classes 2 and 3 are shared by both layouts. Each opens its own row, which fills
                ' the remaining slots of the planning label's rowspan.
                If fecha2 = "" Then
                    html2.Append("<tr> <td> Tabla descripción de clases </br> <b>SIN FECHA</b> </td>")
                Else
                    html2.Append("<tr> <td> Tabla descripción de clases </br> <b>" & objT1.TextToHtml(fecha2) & "</b> </td>")
                End If
                If T2cantRecuadros < 4 Then
                    html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> Hay recuadros SIN texto. </td>")
                Else
                    html2.Append("<td style='background-color:#FFFFFF'> Todos los recuadros tienen texto. </td> ")
                End If
                html2.Append("</tr>")

                If fecha3 = "" Then
                    html2.Append("<tr> <td> Tabla descripción de clases </br> <b>SIN FECHA</b> </td>")
                Else
                    html2.Append("<tr> <td> Tabla descripción de clases </br> <b>" & objT1.TextToHtml(fecha3) & " </b></td>")
                End If

                If T3cantRecuadros < 4 Then
                    html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> Hay recuadros SIN texto. </td>")
                Else
                    html2.Append("<td style='background-color:#FFFFFF'> Todos los recuadros tienen texto. </td> ")
                End If
                html2.Append("</tr>")

                ' A blank full-width row separates the tasks visually. It is appended outside any
                ' rowspan, so it does not affect the row counts above.
                html2.Append("<tr><td style='background-color:#FFFFFF' colspan='3'></td></tr>")

                ' Task 2 counters: one attachment counter per attachment kind and four per-box
                ' text counters. They are combined below into a box total and an attachment total.
                Dim objadj1recuadros As Integer = myBoSet.GetInteger("T2_ADJ_PAU")
                Dim objadj2recuadros As Integer = myBoSet.GetInteger("T2_ADJ_GPE")
                Dim T1_obj1recuadros As Integer = myBoSet.GetInteger("T2_OBJ_EVALUACION")
                Dim T1_act1recuadros As Integer = myBoSet.GetInteger("T2_ACTIVIDAD_EVALUACION")
                Dim T2_analisis_result As Integer = myBoSet.GetInteger("T2_ANALISIS_RESULT")
                Dim T2_desaf_estratec As Integer = myBoSet.GetInteger("T2_DESAF_ESTRATEG")

                ' Only the two text boxes of an evaluation of type "A" are summed here. With one
                ' box filled and one empty, objRecuadros is 1, which counts as incomplete against
                ' the expected 2.
                Dim objRecuadros As Integer = CType(T1_obj1recuadros + T1_act1recuadros, Integer)
                Dim objAdjTotal As Integer = CType(objadj1recuadros + objadj2recuadros, Integer)

                'Tarea 2
                html2.Append("<tr> <td rowspan='2' style='background-color:#7FA3CF; text-align:center'> <b> Evaluación </b> </td>")
                html2.Append("<td> A. Evaluación aplicada</br>")
                ' A blank, a single space or the literal text "NULL" in T2_TIPO_EVAL all count as
                ' no evaluation type chosen. The row then always shows both the missing-text and
                ' the missing-file messages.
                If myBoSet.GetString("T2_TIPO_EVAL") = " " Or myBoSet.GetString("T2_TIPO_EVAL") = "NULL" Or myBoSet.GetString("T2_TIPO_EVAL") = "" Then
                    html2.Append("<b>SIN SELECCIONAR</b></td>")
                    html2.Append("<td style='background-color:#953735'><font color=#FFFFFF>Hay recuadros SIN textos.</br>Archivo obligatorio SIN adjuntar.</td>")

                ElseIf myBoSet.GetString("T2_TIPO_EVAL") = "A" Then
                    html2.Append("<b>Desempeños</b>")
                    ' Type "A" branches are checked in order on the box total (0 to 2) and the PAU
                    ' attachment counter. For example, boxes 1 with an attachment 1 skips the
                    ' first two tests and takes the "< 2 And > 0" branch, so the cell is red but
                    ' reports the file as attached.
                    If objRecuadros = 0 And objadj1recuadros = 0 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF>Hay recuadros SIN textos. </br> Archivo obligatorio SIN ADJUNTAR.")
                        html2.Append(" </td>")

                    ElseIf objRecuadros = 2 And objadj1recuadros > 0 Then
                        html2.Append("<td style='background-color:#FFFFFF'>Todos los recuadros tienen texto. </br> Archivo obligatorio CON ADJUNTO.   ")
                        html2.Append(" </td>")

                    ElseIf objRecuadros < 2 And objadj1recuadros > 0 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF>Hay recuadros SIN texto. </br> Archivo obligatorio CON ADJUNTO.")
                        html2.Append(" </td>")

                    ElseIf objRecuadros = 2 And objadj1recuadros = 0 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF>Todos los recuadros tienen texto. </br> Archivo obligatorio SIN ADJUNTAR.")
                        html2.Append(" </td>")

                    ElseIf objRecuadros < 2 And objadj1recuadros = 0 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF>Hay recuadros SIN texto. </br> Archivo obligatorio SIN ADJUNTAR.")
                    End If

                ElseIf myBoSet.GetString("T2_TIPO_EVAL") = "B" Then
                    html2.Append("<b>Prueba o Guía</b> </td>")
                    ' Type "B" needs the objective box plus both attachment kinds, so objAdjTotal
                    ' = 2 means one PAU and one GPE counter. With the box filled and only one file
                    ' (total 1), the third branch shows red with "Hay archivos obligatorios SIN
                    ' ADJUNTAR".
                    If T1_obj1recuadros = 0 And objAdjTotal < 2 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> El recuadro está SIN texto. </br>Hay archivos obligatorios SIN ADJUNTAR.")

                    ElseIf T1_obj1recuadros > 0 And objAdjTotal = 2 Then
                        html2.Append("<td style='background-color:#FFFFFF'> El recuadro tiene texto. </br> Archivo obligatorio CON ADJUNTO.")

                    ElseIf T1_obj1recuadros > 0 And objAdjTotal < 2 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> El recuadro tiene texto. </br> Hay archivos obligatorios SIN ADJUNTAR.")

                    ElseIf T1_obj1recuadros = 0 And objAdjTotal = 2 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> El recuadro está SIN texto. </br> Archivo obligatorio CON ADJUNTO.")
                    End If

                End If

                'B. Análisis y uso de los resultados de la evaluación
                html2.Append("<tr>")
                html2.Append("<td> B. Análisis y uso de los resultados de la evaluación </td>")
                ' Part B is complete only when both the analysis and the challenges counters are
                ' non-zero. A single zero turns the cell red.
                If T2_analisis_result = 0 Or T2_desaf_estratec = 0 Then
                    html2.Append("<td style='background-color:#953735'><font color=#FFFFFF>  Hay recuadros SIN texto. </td>")
                Else
                    html2.Append("<td style='background-color:#FFFFFF'> Todos los recuadros tienen texto. </td> ")
                End If
                html2.Append("</tr>")

                'Tarea 3
                html2.Append("<tr> <td style='background-color:#FFFFFF' colspan='3'> </td> </tr>")

                ' Task 3 counters: one box for part A and three boxes for part B. Part B is
                ' complete only when all three are non-zero.
                Dim A1 As Integer = myBoSet.GetInteger("T3_CARACT_ALUMNOS")
                Dim B1 As Integer = myBoSet.GetInteger("T3_CONTEX_ERROR")
                Dim B2 As Integer = myBoSet.GetInteger("T3_DESCRIP_ERROR")
                Dim B3 As Integer = myBoSet.GetInteger("T3_RETRO_ERROR")

                html2.Append("<tr> <td rowspan='2' style='background-color:#7FA3CF; text-align:center'> <b> Reflexión </b> </td>")
                html2.Append("<td> A. Análisis a partir de las características de los y las estudiantes </td>")
                ' Any non-zero counter counts as filled, so the test is zero against greater than
                ' zero rather than a fixed total.
                If A1 = 0 Then
                    html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> El recuadro está SIN texto. </td>")

                ElseIf A1 > 0 Then
                    html2.Append("<td style='background-color:#FFFFFF'> El recuadro tiene texto. </td> ")
                End If
                html2.Append("</tr>")

                html2.Append("<td> B. Uso del error para el aprendizaje </td>")
                ' If any of the three part-B counters is zero, the cell is red. Only when all
                ' three are non-zero does the ElseIf run, and because it tests B1 > 0, it then
                ' always takes the white branch.
                If B1 = 0 Or B2 = 0 Or B3 = 0 Then
                    html2.Append("<td style='background-color:#953735'><font color=#FFFFFF>  Hay recuadros SIN texto. </td>")

                ElseIf B1 > 0 Then
                    html2.Append("<td style='background-color:#FFFFFF'> Todos los recuadros tienen texto. </td> ")
                End If

                html2.Append("</tr>")

                'Tarea 4
                html2.Append("<tr> <td style='background-color:#FFFFFF' colspan='3'> </td> </tr>")
                ' Only the label text depends on the level here; the row structure is the same for
                ' both.
                If nivel_codigo = "EMTP" Then
                    html2.Append("<tr> <td style='background-color:#7FA3CF; text-align:center'> <b> Segmento grabado </b> </td>")
                Else
                    html2.Append("<tr> <td style='background-color:#7FA3CF; text-align:center'> <b> Clase grabada </b> </td>")
                End If
                ' Two sums are computed from overlapping columns. cantrecuadros1 covers the four
                ' standard fields, and cantrecuadros2 adds the four EMTP-only fields (module,
                ' expected learning, context and criteria) for a total of eight.
                Dim cantrecuadros1 As Integer = CType(myBoSet.GetInteger("T4_CURSO") + myBoSet.GetInteger("T4_CANTIDAD") + myBoSet.GetInteger("T4_OB_CURRICULAR") + myBoSet.GetInteger("T4_OB_CLASE"), Integer)
                Dim cantrecuadros2 As Integer = CType(myBoSet.GetInteger("T4_CURSO") + myBoSet.GetInteger("T4_CANTIDAD") + myBoSet.GetInteger("T4_MODULO") + myBoSet.GetInteger("T4_OB_CURRICULAR") + myBoSet.GetInteger("T4_APREN_ESP_TXT") + myBoSet.GetInteger("T4_OB_CLASE") + myBoSet.GetInteger("T4_CONTEX_CLASE") + myBoSet.GetInteger("T4_CRITE_CLASE"), Integer)

                If nivel_codigo = "EMTP" Then
                    html2.Append("<td> Ficha del segmento grabado </td>")
                    ' EMTP needs all eight counters for the white cell. For example, seven filled
                    ' fields give cantrecuadros2 = 7, which is below 8, so the cell is red.
                    If cantrecuadros2 < 8 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> Hay recuadros SIN texto. </td>")

                    ElseIf cantrecuadros2 = 8 Then
                        html2.Append("<td style='background-color:#FFFFFF'> Todos los recuadros tienen texto. </td> ")
                    End If
                    html2.Append("</tr>")
                Else
                    html2.Append("<td> Ficha de la clase grabada </td>")
                    ' The standard layout checks only the four shared fields, so the EMTP-only
                    ' counters never affect this branch.
                    If cantrecuadros1 < 4 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> Hay recuadros SIN texto. </td>")

                    ElseIf cantrecuadros1 = 4 Then
                        html2.Append("<td style='background-color:#FFFFFF'> Todos los recuadros tienen texto. </td> ")
                    End If
                    html2.Append("</tr>")
                End If

                html2.Append("<tr> <td style='background-color:#FFFFFF' colspan='3'> </td> </tr>")

                Dim t5_opspregunta As String = ""
                ' OpMod adds the task 5 option and its four text counters. It is only used to
                ' decide whether a PD_T5 row is worth querying for the chosen option.
                Dim OpMod As Integer = CType(myBoSet.GetInteger("T5_OPCION_M3") + _
                                             myBoSet.GetInteger("T5_TC_GENERAL") + myBoSet.GetInteger("T5_TC_MOTIVACION") + _
                                             myBoSet.GetInteger("T5_TC_EXPERIENCIA") + myBoSet.GetInteger("T5_TC_BALANCE"), Integer)

                ' The task 5 label spans three rows: general information, part A and part B. Both
                ' branches below append exactly three rows.
                html2.Append("<tr> <td rowspan='3' style='background-color:#7FA3CF; text-align:center'> <b> Módulo 3 </b></td>")
                Dim General As Integer = myBoSet.GetInteger("T5_TC_GENERAL")
                ' Part A has two boxes (motivation and experience), so it needs a sum of 2. For
                ' example, motivation 1 and experience 0 give 1, and the cell turns red.
                Dim Reflexion As Integer = CType(myBoSet.GetInteger("T5_TC_MOTIVACION") + myBoSet.GetInteger("T5_TC_EXPERIENCIA"), Integer)
                Dim Balance As Integer = myBoSet.GetInteger("T5_TC_BALANCE")

                ' When every counter is zero, no query is made and t5_opspregunta stays "", so the
                ' per-box branch below runs and reports all boxes as empty.
                If OpMod > 0 Then
                    ' isnull turns a NULL option into "", and ToString gives a plain String for
                    ' the comparison below.
                    t5_opspregunta = myBoSet.ExecuteScalar("SELECT isnull(T5_OPCION_M3,'') FROM PD_T5 WHERE ID_EVALUACION = " & IdEvaluacion).ToString
                End If

                ' Only the option "N" replaces the three status cells with "No Presentaré Módulo
                ' 3". Any other value, including "", goes through the normal per-box checks.
                If t5_opspregunta = "N" Then
                    If nivel_codigo = "EMTP" Then
                        html2.Append("<td>Información general Trabajo colaborativo</td>")
                    Else
                        html2.Append("<td>Información general</td>")
                    End If

                    html2.Append("<td>  No Presentaré Módulo 3. </td>")
                    html2.Append("</tr>")

                    html2.Append("<tr><td> A. Describiendo  una experiencia de trabajo colaborativo  </td>")
                    html2.Append("<td>  No Presentaré Módulo 3. </td>")
                    html2.Append("</tr>")

                    html2.Append("<tr><td> B. Reflexionando a partir de la experiencia de trabajo colaborativo  </td>")
                    html2.Append("<td>  No Presentaré Módulo 3. </td>")
                    html2.Append("</tr>")
                Else
                    If nivel_codigo = "EMTP" Then
                        html2.Append("<td>Información general Trabajo colaborativo</td>")
                    Else
                        html2.Append("<td>Información general</td>")
                    End If

                    ' The general box is a single counter, so any value of 1 or more counts as
                    ' filled.
                    If General < 1 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> El recuadro está SIN texto. </td>")

                    Else
                        html2.Append("<td style='background-color:#FFFFFF'> El recuadro tiene texto. </td> ")
                    End If
                    html2.Append("</tr>")

                    html2.Append("<tr><td> A. Describiendo una experiencia de trabajo colaborativo </td>")
                    If Reflexion < 2 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> Hay recuadros SIN texto. </td>")

                    Else
                        html2.Append("<td style='background-color:#FFFFFF'> Todos los recuadros tienen texto. </td> ")
                    End If
                    html2.Append("</tr>")

                    html2.Append("<tr><td> B. Reflexionando a partir de la experiencia </br> de trabajo colaborativo </td>")
                    If Balance < 1 Then
                        html2.Append("<td style='background-color:#953735'><font color=#FFFFFF> El recuadro está SIN texto. </td>")

                    Else
                        html2.Append("<td style='background-color:#FFFFFF'> El recuadro tiene texto. </td> ")
                    End If
                    html2.Append("</tr>")
                End If
            Else

                ' This message row spans all three columns so that the table keeps its
                ' three-column layout.
                html2.Append("<tr>")
                html2.Append("<td style='background-color:#FFFFFF' colspan='3'>Aún no se ha ingresado información al Portafolio.</td>")
                html2.Append("</tr>")
            End If

            html2.Append("</table><br/><br/>")
            ' The whole table is assigned in one step. The markup is set as raw inner HTML, so
            ' everything appended above reaches the browser as written.
            TablaAvancePF.InnerHtml = html2.ToString()
        End If

        ' This runs on every request, postbacks included, so the field always carries the teacher
        ' identifier from Session("RUT_DOCENTE").
        Rut_Docente.Value = CType(Session("RUT_DOCENTE"), String)
    End Sub

    ''' <summary>
    ''' Appends, and never replaces, a teacher details table to html, using session values for name,
    ''' identifier and level/subject. The only thing it takes from the BOSET is the date from
    ''' GetDBDate. Informe_AvancePF calls it first, so this block heads the report.
    ''' </summary>
    Public Shared Sub DatosDocente(ByRef html As String, ByRef myBoSetT1 As BOSET)
        Dim nombre As String
        Dim asignatura As String
        Dim rut As String
        Dim fecha_act As String 'Fecha de descarga
        ' The identifier is built as Rut_Docente, "-", then Rut_DV. For example, session values
        ' 12345678 and "9" give "12345678-9"; a missing session value contributes nothing beside
        ' the hyphen.
        rut = CType(HttpContext.Current.Session("Rut_Docente") & "-" & HttpContext.Current.Session("Rut_DV"), String)
        nombre = CType(HttpContext.Current.Session("Nombre_Docente"), String)
        asignatura = CType(HttpContext.Current.Session("Nivel") & "-" & HttpContext.Current.Session("Subsector"), String)
        ' The download date shown comes from the BOSET's GetDBDate, converted to String, rather
        ' than from the web server's clock.
        fecha_act = CType(myBoSetT1.GetDBDate, String)

        ' Session values are concatenated into the markup as they stand, while the task builders
        ' pass user answers through TextToHtml.
        html = html & "<table class='ResultadosTabla'>"
        html = html & "<tr style='height:40px'> <td> <b>DATOS DOCENTE</b> </td> </tr>"
        html = html & "<tr>"
        html = html & "<td class='ResultadoDetalle'> <b> Nombre:</b> " & nombre & "</td>"
        html = html & "<td class='ResultadoDetalle'> <b> Rut:</b> " & rut & "</td>"
        html = html & "</tr>"
        html = html & "<td class='ResultadoDetalle'> <b> Asignatura: </b>" & asignatura & "</td>"
        html = html & "<td class='ResultadoDetalle'> <b> Fecha Descarga: </b>" & fecha_act & "</td>"
        html = html & "</tr>"
        html = html & "</table>"

    End Sub

    ''' <summary>
    ''' Appends the task 1 (planning) section to html and sets Ingreso to True when the T1 BOSET has
    ''' a row. It never sets Ingreso back to False, so the flag accumulates across the builder calls
    ''' made by Informe_AvancePF.
    ''' </summary>
    Public Shared Sub Tarea1(ByRef html As String, ByRef myBosetT1 As BOSET, ByRef Ingreso As Boolean)
        Dim rut As String
        Dim nombre As String
        Dim fecha_act As String 'Fecha de descarga
        Dim obj As New Solex.Base.Comun.Utilities

        rut = CType(HttpContext.Current.Session("Rut_Docente") & "-" & HttpContext.Current.Session("Rut_DV"), String)
        nombre = CType(HttpContext.Current.Session("Nombre_Docente"), String)
        fecha_act = CType(myBosetT1.GetDBDate, String)

        html = html & "<table class='ResultadosTabla' style='width:100%'>"
        html = html & "<tr style='height:40px'> <td> <b>TAREA 1 - PLANIFICACIÓN</b> </td> </tr>"
        ' With no row, only the section heading is appended and Ingreso is left unchanged.
        If myBosetT1.RowCount > 0 Then
            Ingreso = True

            ' EXP_COD_NIVEL on the T1 row selects the layout. EMTP shows curso, módulo, objective,
            ' expected learning and criteria before the three activity tables, while other levels
            ' show curso and curricular objective before three class tables.
            If myBosetT1.GetString("EXP_COD_NIVEL") = "EMTP" Then
                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle' style='width:50%'> <b> a. Curso y letra:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_CURSO")) & "</td>"

                html = html & "</tr>"
                html = html & "</table>"
                html = html & "</br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle'> <b> b. Módulo de la especialidad al que pertenecen las actividades:</b></td>"
                html = html & "</tr>"
                html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT1.GetString("T1_MODULO")) & "</br> </td> "
                html = html & "</tr> </table>"
                html = html & "</br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle'> <b>c. Objetivo de aprendizaje con el que se relacionan las actividades:</b></td>"
                html = html & "</tr>"
                html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT1.GetString("T1_OBJ_CURR_TXT")) & "</br> </td> "
                html = html & "</tr> </table>"
                html = html & "</br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle'> <b> d. Aprendizaje esperado:</b></td>"
                html = html & "</tr>"
                html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT1.GetString("T1_APREN_ESP_TXT")) & "</br> </td> "
                html = html & "</tr> </table>"
                html = html & "</br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle'> <b> e. Criterio(s) de evaluación:</b></td>"
                html = html & "</tr>"
                html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT1.GetString("T1_CRITE_ACTIV_TXT")) & "</br> </td> "
                html = html & "</tr> </table>"
                html = html & "</br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle' colspan='2'> <b> f. Tablas de descripción de actividades:</b> </td> </tr>"
                html = html & "<tr>"
                ' Each activity table lists date and duration on one row, followed by the
                ' objectives and description labels. Date and duration are always printed, even
                ' when empty.
                html = html & "<td class='ResultadoDetalle' style='width:50%'> <b> Fecha:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_1_FECHA")) & "</td>"
                html = html & "<td class='ResultadoDetalle'> <b> Duración de la actividad:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_1_DURACION")) & "</td>"
                html = html & "</tr>"
                html = html & " <tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Objetivo(s) que se propuso lograr con la actividad:</b> </td> </tr>"

                ' The objectives and description labels are always printed, but their answer rows
                ' are appended only when the column is non-empty, so a blank answer leaves the
                ' label with no row beneath it.
                If myBosetT1.GetString("T1_1_OBJETIVOS") <> "" Then
                    html = html & " <tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_1_OBJETIVOS")) & "</td> </tr>"
                End If

                html = html & " <tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Descripción de la actividad:</b> </td> </tr>"
                If myBosetT1.GetString("T1_1_DESCRIPCION") <> "" Then
                    html = html & " <tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_1_DESCRIPCION")) & "</td> </tr>"
                End If

                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle'> <b> Fecha:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_2_FECHA")) & "</td>"
                html = html & "<td class='ResultadoDetalle'> <b> Duración de la actividad:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_2_DURACION")) & "</td>"
                html = html & "</tr>"

                html = html & "<tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Objetivo(s) que se propuso lograr con la actividad:</b> </td> </tr>"
                If myBosetT1.GetString("T1_2_OBJETIVOS") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_2_OBJETIVOS")) & "</td> </tr>"
                End If

                html = html & "<tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Descripción de la actividad:</b> </td> </tr>"
                If myBosetT1.GetString("T1_2_DESCRIPCION") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_2_DESCRIPCION")) & "</td> </tr>"
                End If

                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle'> <b> Fecha:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_3_FECHA")) & "</td>"
                html = html & "<td class='ResultadoDetalle'> <b> Duración de la actividad:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_3_DURACION")) & "</td>"
                html = html & "</tr>"

                html = html & "<tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Objetivo(s) que se propuso lograr con la actividad:</b> </td> </tr>"
                If myBosetT1.GetString("T1_3_OBJETIVOS") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_3_OBJETIVOS")) & "</td> </tr>"
                End If

                html = html & "<tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Descripción de la actividad:</b> </td> </tr>"
                If myBosetT1.GetString("T1_3_DESCRIPCION") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_3_DESCRIPCION")) & "</td> </tr>"
                End If
                html = html & "</table>"
            Else
                html = html & "<tr>"
                ' Only for the EAEMCN subject, and only when an answer exists, a specialty cell is
                ' placed before the curso cell on the same row.
                If myBosetT1.GetString("EXP_COD_SUBSECTOR") = "EAEMCN" Then
                    If myBosetT1.GetString("T1_ASIGNATURA_EAEMCN") <> "" Then
                        html = html & "<td class='ResultadoDetalle'> <b> Especialidad:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_ASIGNATURA_EAEMCN")) & " </td> "
                    End If
                End If
                html = html & "<td class='ResultadoDetalle' style='width:50%'> <b> a. Curso y letra:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_CURSO")) & "</td>"

                html = html & "</tr>"
                html = html & "</table>"
                html = html & "</br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle'> <b> b. Objetivo Curricular en el que se basa la unidad:</b></td>"
                html = html & "</tr>"
                html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT1.GetString("T1_OBJ_CURR_TXT")) & "</br> </td> "
                html = html & "</tr> </table>"
                html = html & "</br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle' colspan='2'> <b> c. Tablas de descripción de tres clases de la unidad:</b> </td> </tr>"
                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle' style='width:50%'> <b> Fecha:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_1_FECHA")) & "</td>"
                html = html & "<td class='ResultadoDetalle'> <b> Duración de la clase:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_1_DURACION")) & "</td>"
                html = html & "</tr>"
                html = html & " <tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Objetivo(s) trabajado(s) en la clase:</b> </td> </tr>"

                If myBosetT1.GetString("T1_1_OBJETIVOS") <> "" Then
                    html = html & " <tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_1_OBJETIVOS")) & "</td> </tr>"
                End If

                html = html & " <tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Descripción de la clase:</b> </td> </tr>"
                If myBosetT1.GetString("T1_1_DESCRIPCION") <> "" Then
                    html = html & " <tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_1_DESCRIPCION")) & "</td> </tr>"
                End If

                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle'> <b> Fecha:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_2_FECHA")) & "</td>"
                html = html & "<td class='ResultadoDetalle'> <b> Duración de la clase:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_2_DURACION")) & "</td>"
                html = html & "</tr>"

                html = html & "<tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Objetivo(s) trabajado(s) en la clase:</b> </td> </tr>"
                If myBosetT1.GetString("T1_2_OBJETIVOS") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_2_OBJETIVOS")) & "</td> </tr>"
                End If

                html = html & "<tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Descripción de la clase:</b> </td> </tr>"
                If myBosetT1.GetString("T1_2_DESCRIPCION") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_2_DESCRIPCION")) & "</td> </tr>"
                End If

                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle'> <b> Fecha:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_3_FECHA")) & "</td>"
                html = html & "<td class='ResultadoDetalle'> <b> Duración de la clase:</b> " & obj.TextToHtml(myBosetT1.GetString("T1_3_DURACION")) & "</td>"
                html = html & "</tr>"

                html = html & "<tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Objetivo(s) trabajado(s) en la clase:</b> </td> </tr>"
                If myBosetT1.GetString("T1_3_OBJETIVOS") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_3_OBJETIVOS")) & "</td> </tr>"
                End If

                html = html & "<tr>"
                html = html & " <td class='ResultadoDetalle' colspan='2'> <b> Descripción de la clase:</b> </td> </tr>"
                If myBosetT1.GetString("T1_3_DESCRIPCION") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle' colspan='2'>" & obj.TextToHtml(myBosetT1.GetString("T1_3_DESCRIPCION")) & "</td> </tr>"
                End If
                html = html & "</table>"
            End If
        End If
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Appends the task 2 (evaluation) section. Answers come from the T2 BOSET, and attachment
    ''' names come from the PD_DOCUMENTO table of the shared attachments BOSET, which Tarea4 and
    ''' Tarea5 read afterwards in the same call chain.
    ''' </summary>
    Public Shared Sub Tarea2(ByRef html As String, ByRef myBosetT2 As BOSET, ByRef myBosetADJ As BOSET, ByRef Ingreso As Boolean)
        Dim DataRowTmp As System.Data.DataRow
        Dim lstDR() As System.Data.DataRow
        Dim obj As New Solex.Base.Comun.Utilities
        html = html & "<br/><table class='ResultadosTabla' style='width:100%'>"
        html = html & "<tr style='height:40px'> <td> <b> TAREA 2 - EVALUACIÓN </b> </td> </tr>"
        html = html & "</table> "

        ' The heading table is closed before this test, so with no T2 row the output is just the
        ' closed heading and Ingreso stays unchanged.
        If myBosetT2.RowCount > 0 Then
            Ingreso = True

            If myBosetT2.GetString("EXP_COD_NIVEL") = "EMTP" Then
                html = html & "<b> A. Una evaluación aplicada a sus estudiantes.</b></br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b>a. Escriba el(los) aprendizaje(s) que evaluó por medio de esta evaluación.</b></td></tr>"
                If myBosetT2.GetString("T2_OBJ_EVALUACION") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'> " & obj.TextToHtml(myBosetT2.GetString("T2_OBJ_EVALUACION")) & " </td> </tr>"
                End If
                html = html & "</table>"
                html = html & "</br>"

                ' T2_TIPO_EVALUACION "A" shows the activity description and the PAUA attachments.
                ' Any other value, including empty, shows the GPE and PAUB attachments plus the
                ' instructions box.
                If myBosetT2.GetString("T2_TIPO_EVALUACION") = "A" Then

                    html = html & "<table class='ResultadosTabla' style='width:100%'>"
                    html = html & "<tr> <td class='ResultadoDetalle'> <b>b. Describa detalladamente la actividad de evaluación y transcriba todas las instrucciones que entregó a sus estudiantes, paso a paso.</b></td></tr>"
                    If myBosetT2.GetString("T2_ACTIVIDAD_EVALUACION") <> "" Then
                        html = html & "<tr> <td class='ResultadoDetalle'> " & obj.TextToHtml(myBosetT2.GetString("T2_ACTIVIDAD_EVALUACION")) & " </td> </tr>"
                    End If
                    html = html & "</table>"
                    html = html & "</br>"

                    ' The attachments BOSET is treated as a DataSet, and DataTable.Select filters
                    ' PD_DOCUMENTO by TIPO_MATERIAL. The result is an array of matching rows, and
                    ' an empty array still prints the table with only its label.
                    lstDR = CType(myBosetADJ, System.Data.DataSet).Tables("PD_DOCUMENTO").Select("TIPO_MATERIAL='PAUA'")
                    html = html & "<table class='ResultadosTabla' style='width:400px'>"
                    html = html & "<tr> <td class='ResultadoDetalle'> <b> Archivos Adjuntos: Adjunte la lista, escala o rúbrica </b> </td> </tr>"
                    ' The printed name is read from each selected DataRow and HTML-encoded with
                    ' HttpUtility.HtmlEncode. The BOSET call inside the loop moves the BOSET's own
                    ' cursor and does not change which rows are printed.
                    For Each DataRowTmp In lstDR
                        html = html & "<tr> <td class='ResultadoDetalle'>" & HttpUtility.HtmlEncode(Convert.ToString(DataRowTmp("NOMBRE_DOCUMENTO_REAL"))) & "</td> </tr>"
                        myBosetADJ.NextRow()
                    Next
                    html = html & "</table> </br>"
                Else
                    ' Two separate attachment tables are written, one for GPE (test or guide) and
                    ' one for PAUB (correction key). Each has its own Select, so a file appears
                    ' under only the kind it was stored with.
                    lstDR = CType(myBosetADJ, System.Data.DataSet).Tables("PD_DOCUMENTO").Select("TIPO_MATERIAL='GPE'")
                    html = html & "<table class='ResultadosTabla' style='width:400px'>"
                    html = html & "<tr> <td class='ResultadoDetalle'> <b>b. Archivos Adjuntos: Prueba o Guía </b> </td> </tr>"
                    For Each DataRowTmp In lstDR
                        html = html & "<tr> <td class='ResultadoDetalle'>" & HttpUtility.HtmlEncode(Convert.ToString(DataRowTmp("NOMBRE_DOCUMENTO_REAL"))) & "</td> </tr>"
                        myBosetADJ.NewRow()
                    Next
                    html = html & "</table> </br>"
                    html = html & "<table class='ResultadosTabla' style='width:400px'>"
                    lstDR = CType(myBosetADJ, System.Data.DataSet).Tables("PD_DOCUMENTO").Select("TIPO_MATERIAL='PAUB'")
                    html = html & "<tr> <td class='ResultadoDetalle'> <b>c. Archivos Adjuntos: Pauta de Corrección </b> </td> </tr>"
                    For Each DataRowTmp In lstDR
                        html = html & "<tr> <td class='ResultadoDetalle'>" & HttpUtility.HtmlEncode(Convert.ToString(DataRowTmp("NOMBRE_DOCUMENTO_REAL"))) & "</td> </tr>"
                        myBosetADJ.NewRow()
                    Next
                    html = html & "</table></br>"

                    html = html & "<table class='ResultadosTabla' style='width:100%'>"
                    html = html & "<tr> <td class='ResultadoDetalle'> <b>d. Si considera necesario dar cuenta de alguna aclaración o instrucción que entregó durante la evaluación, escríbala.</b></td></tr>"
                    If myBosetT2.GetString("T2_INSTRUCCION") <> "" Then
                        html = html & "<tr> <td class='ResultadoDetalle'> " & obj.TextToHtml(myBosetT2.GetString("T2_INSTRUCCION")) & " </td> </tr>"
                    End If
                    html = html & "</table>"
                    html = html & "</br>"
                End If

                ' Part B is common to both evaluation types and always shows both questions. As
                ' elsewhere, an answer row is added only when its column is non-empty.
                html = html & "<b> B. Análisis y uso de los resultados de la evaluación</b> </br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b>B.1 Considerando... </b> </td> </tr>"
                If myBosetT2.GetString("T2_ANALISIS_RESULT") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT2.GetString("T2_ANALISIS_RESULT")) & "</td> </tr>"
                End If
                html = html & "</table> </br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> B.2 ¿Qué desafíos...?</b> </td> </tr>"
                If myBosetT2.GetString("T2_DESAF_ESTRATEG") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT2.GetString("T2_DESAF_ESTRATEG")) & "</td> </tr>"
                End If
                html = html & "</table>"
            Else
                ' The non-EMTP branch follows the same structure and attachment rules as the EMTP
                ' branch. Only the question wording and the attachment caption for type "A"
                ' differ.
                html = html & "<b> A. Una evaluación aplicada a sus estudiantes.</b></br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b>a. Escriba el(los) objetivo(s) que evaluó.</b></td></tr>"
                If myBosetT2.GetString("T2_OBJ_EVALUACION") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'> " & obj.TextToHtml(myBosetT2.GetString("T2_OBJ_EVALUACION")) & " </td> </tr>"
                End If
                html = html & "</table>"
                html = html & "</br>"

                If myBosetT2.GetString("T2_TIPO_EVALUACION") = "A" Then

                    html = html & "<table class='ResultadosTabla' style='width:100%'>"
                    html = html & "<tr> <td class='ResultadoDetalle'> <b> b. Describa detalladamente la actividad de evaluación y transcriba todas las instrucciones que entregó a sus estudiantes, paso a paso.</b></td></tr>"
                    If myBosetT2.GetString("T2_ACTIVIDAD_EVALUACION") <> "" Then
                        html = html & "<tr> <td class='ResultadoDetalle'> " & obj.TextToHtml(myBosetT2.GetString("T2_ACTIVIDAD_EVALUACION")) & " </td> </tr>"
                    End If
                    html = html & "</table>"
                    html = html & "</br>"

                    lstDR = CType(myBosetADJ, System.Data.DataSet).Tables("PD_DOCUMENTO").Select("TIPO_MATERIAL='PAUA'")
                    html = html & "<table class='ResultadosTabla' style='width:400px'>"
                    html = html & "<tr> <td class='ResultadoDetalle'> <b> Archivos Adjuntos: Adjunte la Pauta de Corrección </b> </td> </tr>"
                    For Each DataRowTmp In lstDR
                        html = html & "<tr> <td class='ResultadoDetalle'>" & HttpUtility.HtmlEncode(Convert.ToString(DataRowTmp("NOMBRE_DOCUMENTO_REAL"))) & "</td> </tr>"
                        myBosetADJ.NextRow()
                    Next
                    html = html & "</table> </br>"
                Else
                    lstDR = CType(myBosetADJ, System.Data.DataSet).Tables("PD_DOCUMENTO").Select("TIPO_MATERIAL='GPE'")
                    html = html & "<table class='ResultadosTabla' style='width:400px'>"
                    html = html & "<tr> <td class='ResultadoDetalle'> <b>b. Archivos Adjuntos: Prueba o Guía </b> </td> </tr>"
                    For Each DataRowTmp In lstDR
                        html = html & "<tr> <td class='ResultadoDetalle'>" & HttpUtility.HtmlEncode(Convert.ToString(DataRowTmp("NOMBRE_DOCUMENTO_REAL"))) & "</td> </tr>"
                        myBosetADJ.NewRow()
                    Next
                    html = html & "</table> </br>"
                    html = html & "<table class='ResultadosTabla' style='width:400px'>"
                    lstDR = CType(myBosetADJ, System.Data.DataSet).Tables("PD_DOCUMENTO").Select("TIPO_MATERIAL='PAUB'")
                    html = html & "<tr> <td class='ResultadoDetalle'> <b>c. Archivos Adjuntos: Pauta de Corrección </b> </td> </tr>"
                    For Each DataRowTmp In lstDR
                        html = html & "<tr> <td class='ResultadoDetalle'>" & HttpUtility.HtmlEncode(Convert.ToString(DataRowTmp("NOMBRE_DOCUMENTO_REAL"))) & "</td> </tr>"
                        myBosetADJ.NewRow()
                    Next
                    html = html & "</table></br>"

                    html = html & "<table class='ResultadosTabla' style='width:100%'>"
                    html = html & "<tr> <td class='ResultadoDetalle'> <b>d. Si considera necesario dar cuenta de alguna aclaración o instrucción que entregó durante la evaluación, escríbala.</b></td></tr>"
                    If myBosetT2.GetString("T2_INSTRUCCION") <> "" Then
                        html = html & "<tr> <td class='ResultadoDetalle'> " & obj.TextToHtml(myBosetT2.GetString("T2_INSTRUCCION")) & " </td> </tr>"
                    End If
                    html = html & "</table>"
                    html = html & "</br>"
                End If

                html = html & "<b>B. Análisis y uso de los resultados de la evaluación </b> </br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b>B.1 Considerando...</b> </td> </tr>"
                If myBosetT2.GetString("T2_ANALISIS_RESULT") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT2.GetString("T2_ANALISIS_RESULT")) & "</td> </tr>"
                End If
                html = html & "</table> </br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> B.2 ¿Qué desafíos...?</b> </td> </tr>"
                If myBosetT2.GetString("T2_DESAF_ESTRATEG") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT2.GetString("T2_DESAF_ESTRATEG")) & "</td> </tr>"
                End If
                html = html & "</table>"
            End If
        End If
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Appends the task 3 (reflection) section from the T3 BOSET: one answer for part A and three
    ''' for part B. Ingreso is set only when a row exists.
    ''' </summary>
    Public Shared Sub Tarea3(ByRef html As String, ByRef myBosetT3 As BOSET, ByRef Ingreso As Boolean)
        Dim obj As New Solex.Base.Comun.Utilities
        html = html & "<br/><table class='ResultadosTabla' style='width:100%'>"
        html = html & "<tr style='height:40px'> <td> <b> TAREA 3 - REFLEXIÓN </b> </td> </tr>"
        html = html & "</table>"

        If myBosetT3.RowCount > 0 Then
            Ingreso = True
            ' Both level branches read the same four columns in the same order, so a change to the
            ' fields has to be made in both.
            If myBosetT3.GetString("EXP_COD_NIVEL") = "EMTP" Then
                html = html & "<b> A. Análisis a partir de las características de los y las estudiantes</b></br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> A.1 ¿Cómo...?</br> A.2 Escoja dos de las...</b> </td> <tr>"

                If myBosetT3.GetString("T3_CARACT_ALUMNOS") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT3.GetString("T3_CARACT_ALUMNOS")) & "</td> </tr>"
                End If
                html = html & "</table></br>"
                html = html & "<b> B. Uso del error para el aprendizaje</b> </br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> B.1 ¿En qué...?</b> </td> <tr>"

                If myBosetT3.GetString("T3_CONTEX_ERROR") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT3.GetString("T3_CONTEX_ERROR")) & "</td> </tr>"
                End If

                html = html & "<tr> <td class='ResultadoDetalle'> <b> B.2 Describa...</br>- ¿Cuál fue...?</br>- ¿Qué cree que...? </b> </td> <tr>"
                If myBosetT3.GetString("T3_DESCRIP_ERROR") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT3.GetString("T3_DESCRIP_ERROR")) & "</td> </tr>"
                End If

                html = html & "<tr> <td class='ResultadoDetalle'> <b> B.3 Describa y analice...</br>- ¿A través de...?</br>- ¿Por qué...? </b> </td> <tr>"
                If myBosetT3.GetString("T3_RETRO_ERROR") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT3.GetString("T3_RETRO_ERROR")) & "</td> </tr>"
                End If

                html = html & "</table>"
            Else
                html = html & "<b> A. Análisis a partir de las características de los y las estudiantes</b></br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> A.1 ¿Cómo ...?</br> A.2 Escoja dos de las...</b> </td> <tr>"

                If myBosetT3.GetString("T3_CARACT_ALUMNOS") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT3.GetString("T3_CARACT_ALUMNOS")) & "</td> </tr>"
                End If
                html = html & "</table></br>"
                html = html & "<b> B. Uso del error para el aprendizaje</b> </br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> B.1 ¿En qué...?</b> </td> <tr>"

                If myBosetT3.GetString("T3_CONTEX_ERROR") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT3.GetString("T3_CONTEX_ERROR")) & "</td> </tr>"
                End If

                html = html & "<tr> <td class='ResultadoDetalle'> <b> B.2 Describa...</br>- ¿Cuál fue...?</br>- ¿Qué cree que...? </b> </td> <tr>"
                If myBosetT3.GetString("T3_DESCRIP_ERROR") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT3.GetString("T3_DESCRIP_ERROR")) & "</td> </tr>"
                End If

                html = html & "<tr> <td class='ResultadoDetalle'> <b> B.3 Describa y analice...</br>- ¿A través de...?</br>- ¿Por qué...? </b> </td> <tr>"
                If myBosetT3.GetString("T3_RETRO_ERROR") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT3.GetString("T3_RETRO_ERROR")) & "</td> </tr>"
                End If
                html = html & "</table>"
            End If
        End If
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Appends the task 4 (recorded class) section. The heading is written inside the first table
    ''' and only once a row exists, and the optional learning-resource attachments are taken from
    ''' PD_DOCUMENTO rows whose NOMBRE_TABLA is 'T4'.
    ''' </summary>
    Public Shared Sub Tarea4(ByRef html As String, ByVal myBosetT4 As BOSET, ByVal myBosetADJ As BOSET, ByRef Ingreso As Boolean)
        Dim DataRowTmp As System.Data.DataRow
        Dim lstDR() As System.Data.DataRow
        Dim obj As New Solex.Base.Comun.Utilities
        html = html & "<br/><table class='ResultadosTabla' style='width:100%'>"
        If myBosetT4.RowCount > 0 Then
            Ingreso = True

            ' EMTP shows nine fields (a to i), including module, expected learning, criteria and
            ' context. Other levels show five fields, plus an optional specialty cell for the
            ' EAEMCN subject.
            If myBosetT4.GetString("EXP_COD_NIVEL") = "EMTP" Then
                html = html & "<tr style='height:40px'> <td> <b> TAREA 4 - GRABACIÓN DE UN SEGMENTO DE CLASE </b> </td> </tr>"
                html = html & "<tr>"
                html = html & "<td class='ResultadoDetalle' style='height:50%'> <b> a. Curso y letra: </b>" & obj.TextToHtml(myBosetT4.GetString("T4_CURSO")) & "</td> </tr>"
                html = html & "</table> </br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> b. Cantidad de estudiantes presentes en la grabación:</b> </td></tr>"
                ' The student count is the one field that always gets a row: an empty answer still
                ' produces an empty cell so the table keeps its shape.
                If myBosetT4.GetString("T4_CANTIDAD") <> "" Then
                    html = html & "<tr><td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_CANTIDAD")) & "</td> </tr>"
                Else
                    html = html & "<tr><td class='ResultadoDetalle'></td></tr>"
                End If
                html = html & "</table> </br> "

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> c. Módulo de la especialidad al que pertenece el segmento: </b> </td> </tr>"
                If myBosetT4.GetString("T4_MODULO") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_MODULO")) & "</td> </tr>"
                End If
                html = html & "</table> </br> "

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> d. Objetivo de aprendizaje con el que se relaciona el segmento: </b> </td> </tr>"
                If myBosetT4.GetString("T4_OB_CURRICULAR") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_OB_CURRICULAR")) & "</td> </tr>"
                End If
                html = html & "</table> </br> "

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> e. Aprendizaje esperado: </b> </td> </tr>"
                If myBosetT4.GetString("T4_APREN_ESP_TXT") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_APREN_ESP_TXT")) & "</td> </tr>"
                End If
                html = html & "</table> </br> "

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> f. Criterio(s) de evaluación relacionados con el segmento: </b> </td> </tr>"
                If myBosetT4.GetString("T4_CRITE_CLASE") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_CRITE_CLASE")) & "</td> </tr>"
                End If
                html = html & "</table> </br> "

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> g. Objetivo(s) que se propuso lograr en el segmento grabado: </b> </td> </tr>"
                If myBosetT4.GetString("T4_OB_CLASE") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_OB_CLASE")) & "</td> </tr>"
                End If
                html = html & "</table> </br> "

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> h. ¿Qué trabajó antes y después de su grabación? </b> </td> </tr>"
                If myBosetT4.GetString("T4_CONTEX_CLASE") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_CONTEX_CLASE")) & "</td> </tr>"
                End If
                html = html & "</table> </br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> i. Si durante el segmento ocurrió alguna situación que interfirió en el desarrollo de este, por favor, menciónela. </b> </td> </tr>"
                If myBosetT4.GetString("T4_SITUACION") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_SITUACION")) & "</td> </tr>"
                End If
                html = html & "</table> </br>"
                ' Attachments are selected by NOMBRE_TABLA rather than TIPO_MATERIAL, so every T4
                ' document is listed whatever its material type.
                lstDR = CType(myBosetADJ, System.Data.DataSet).Tables("PD_DOCUMENTO").Select("NOMBRE_TABLA='T4'")
                html = html & "<table class='ResultadosTabla' style='width:400px'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b>Archivos Adjuntos: Recursos de Aprendizaje (Opcional) </b> </td> </tr>"
                For Each DataRowTmp In lstDR
                    html = html & "<tr> <td class='ResultadoDetalle'> " & HttpUtility.HtmlEncode(Convert.ToString(DataRowTmp("NOMBRE_DOCUMENTO_REAL"))) & " </td> </tr>"
                    myBosetADJ.NextRow()
                Next
                html = html & "</table>"

            Else
                html = html & "<tr style='height:40px'> <td> <b> TAREA 4 - CLASE GRABADA </b> </td> </tr>"
                html = html & "<tr>"
                ' The specialty cell shares the row with curso and is written only for the EAEMCN
                ' subject with a non-empty answer, as in Tarea1.
                If myBosetT4.GetString("EXP_COD_SUBSECTOR") = "EAEMCN" Then
                    If myBosetT4.GetString("T4_ASIGNATURA_EAEMCN") <> "" Then
                        html = html & "<td class='ResultadoDetalle'> <b> Especialidad en la Asignatura: </b> " & obj.TextToHtml(myBosetT4.GetString("T4_ASIGNATURA_EAEMCN")) & "</td> "
                    End If
                End If
                html = html & "<td class='ResultadoDetalle' style='height:50%'> <b> a. Curso y letra: </b>" & obj.TextToHtml(myBosetT4.GetString("T4_CURSO")) & "</td> </tr>"
                html = html & "</table> </br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b>b. Cantidad de estudiantes presentes en la clase:</b> </td> </tr>"
                If myBosetT4.GetString("T4_CANTIDAD") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_CANTIDAD")) & "</td> </tr>"
                Else
                    html = html & "<tr> <td class='ResultadoDetalle'></td> </tr>"
                End If
                html = html & "</table> </br> "

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> c. Objetivo Curricular: </b> </td> </tr>"
                If myBosetT4.GetString("T4_OB_CURRICULAR") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_OB_CURRICULAR")) & "</td> </tr>"
                End If
                html = html & "</table> </br> "

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> d. Objetivo(s) trabajado(s) en la clase: </b> </td> </tr>"
                If myBosetT4.GetString("T4_OB_CLASE") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_OB_CLASE")) & "</td> </tr>"
                End If
                html = html & "</table> </br>"

                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> e. Si durante su clase ocurrió alguna situación que interfirió en el desarrollo de esta, por favor, menciónela: </b> </td> </tr>"
                If myBosetT4.GetString("T4_SITUACION") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT4.GetString("T4_SITUACION")) & "</td> </tr>"
                End If
                html = html & "</table> </br>"

                lstDR = CType(myBosetADJ, System.Data.DataSet).Tables("PD_DOCUMENTO").Select("NOMBRE_TABLA='T4'")
                html = html & "<table class='ResultadosTabla' style='width:400px'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b>Archivos Adjuntos: Recursos de Aprendizaje (Opcional) </b> </td> </tr>"
                For Each DataRowTmp In lstDR
                    html = html & "<tr> <td class='ResultadoDetalle'> " & HttpUtility.HtmlEncode(Convert.ToString(DataRowTmp("NOMBRE_DOCUMENTO_REAL"))) & " </td> </tr>"
                    myBosetADJ.NextRow()
                Next
                html = html & "</table>"

            End If
        End If
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Appends the task 5 (collaborative work) section. The chosen option decides whether the
    ''' stored answers and T5 attachments are shown or each slot is filled with the "No Presentaré
    ''' Módulo 3" placeholder.
    ''' </summary>
    Public Shared Sub Tarea5(ByRef html As String, ByVal myBosetT5 As BOSET, ByVal myBosetADJ As BOSET, ByRef Ingreso As Boolean)
        Dim DataRowTmp As System.Data.DataRow
        Dim lstDR() As System.Data.DataRow
        Dim obj As New Solex.Base.Comun.Utilities
        html = html & "<br/><table class='ResultadosTabla' style='width:100%'>"
        html = html & "<tr style='height:40px'> <td> <b> TAREA 5 - TRABAJO COLABORATIVO PARA EL APRENDIZAJE DOCENTE </b> </td> </tr>"
        html = html & "</table>"

        If myBosetT5.RowCount > 0 Then
            Ingreso = True

            ' Answers are shown only when T5_OPCION_M3 is exactly "S". Any other value, including
            ' empty, renders the placeholders, whereas Page_Load shows placeholders only for "N".
            If myBosetT5.GetString("T5_OPCION_M3") = "S" Then
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr><td class='ResultadoDetalle'> <b> INFORMACIÓN GENERAL:</b> </td> </tr>"
                If myBosetT5.GetString("T5_TC_GENERAL") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT5.GetString("T5_TC_GENERAL")) & "</td> </tr>"
                End If
                html = html & "</table> </br>"

                html = html & "<b> A. Describiendo la experiencia de trabajo colaborativo </b></br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr><td class='ResultadoDetalle'> <b> A.1 Describa la... </b> </td> </tr>"
                If myBosetT5.GetString("T5_TC_MOTIVACION") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT5.GetString("T5_TC_MOTIVACION")) & "</td> </tr>"
                End If

                html = html & "<tr><td class='ResultadoDetalle'> <b> A.2 Describa el... </b> </td> </tr>"
                If myBosetT5.GetString("T5_TC_EXPERIENCIA") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT5.GetString("T5_TC_EXPERIENCIA")) & "</td> </tr>"
                End If
                html = html & "</table> </br>"

                ' Optional attachments are selected by NOMBRE_TABLA = 'T5' from the same shared
                ' PD_DOCUMENTO table that Tarea2 and Tarea4 read.
                lstDR = CType(myBosetADJ, System.Data.DataSet).Tables("PD_DOCUMENTO").Select("NOMBRE_TABLA='T5'")
                html = html & "<table class='ResultadosTabla' style='width:400px'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b>Archivos Adjuntos: Adjuntos (Opcional) </b> </td> </tr>"
                For Each DataRowTmp In lstDR
                    html = html & "<tr> <td class='ResultadoDetalle'> " & HttpUtility.HtmlEncode(Convert.ToString(DataRowTmp("NOMBRE_DOCUMENTO_REAL"))) & " </td> </tr>"
                    myBosetADJ.NextRow()
                Next
                html = html & "</table> </br>"

                html = html & "<b> B. Reflexionando a partir de la experiencia de trabajo colaborativo  </b></br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> ¿Qué balance hace de...? </b> </td> </tr>"
                If myBosetT5.GetString("T5_TC_BALANCE") <> "" Then
                    html = html & "<tr> <td class='ResultadoDetalle'>" & obj.TextToHtml(myBosetT5.GetString("T5_TC_BALANCE")) & "</td> </tr>"
                End If
                html = html & "</table> </br>"
            Else
                ' The placeholder branch keeps the same headings and table order as the answer
                ' branch, with each answer slot and the attachment list replaced by the italic
                ' placeholder.
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr><td class='ResultadoDetalle'> <b> INFORMACIÓN GENERAL:</b> </td> </tr>"
                html = html & "<tr> <td class='ResultadoDetalle'><i> No Presentaré Módulo 3</i></td></tr>"
                html = html & "</table> </br>"

                html = html & "<b> A. Describiendo la experiencia de trabajo colaborativo </b></br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr><td class='ResultadoDetalle'> <b> A.1 Describa la... </b> </td> </tr>"
                html = html & "<tr> <td class='ResultadoDetalle'><i> No Presentaré Módulo 3</i></td></tr>"
                html = html & "<tr><td class='ResultadoDetalle'> <b> A.2 Describa el... </b> </td> </tr>"
                html = html & "<tr> <td class='ResultadoDetalle'><i> No Presentaré Módulo 3</i></td></tr>"
                html = html & "</table> </br>"

                html = html & "<table class='ResultadosTabla' style='width:400px'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b>Archivos Adjuntos: Adjuntos (Opcional) </b> </td> </tr>"
                html = html & "<tr> <td class='ResultadoDetalle'><i> No Presentaré Módulo 3</i></td></tr>"
                html = html & "</table> </br>"

                html = html & "<b> B. Reflexionando a partir de la experiencia de trabajo colaborativo </b></br></br>"
                html = html & "<table class='ResultadosTabla' style='width:100%'>"
                html = html & "<tr> <td class='ResultadoDetalle'> <b> ¿Qué balance hace de...? </b> </td> </tr>"
                html = html & "<tr> <td class='ResultadoDetalle'><i> No Presentaré Módulo 3</i></td></tr>"
                html = html & "</table> </br>"

            End If
        End If
        obj = Nothing
    End Sub

    ''' <summary>
    ''' Page method that writes the report cached in Session("AvancePF") to an HTML file on the
    ''' server and returns the file name as JSON. Any exception, such as a missing folder or an
    ''' unwritable path, is returned in __error instead of being thrown.
    ''' </summary>
    <WebMethod()>
    Public Shared Function GuardarHTML() As String
        Dim resultado As String = String.Empty
        Dim contenido As String
        Dim rutaServidor As String
        Dim STW As StreamWriter
        Dim NombreServidor As String
        Try
            'TAREAS
            contenido = CType(HttpContext.Current.Session("AvancePF"), String)
            ' The folder setting is joined to the file name by plain concatenation, so the
            ' configured value must end with a path separator; otherwise the name is glued onto
            ' the last folder name.
            rutaServidor = System.Configuration.ConfigurationManager.AppSettings("pathDescargar")
            ' The name includes the session ID, so every call in one session targets the same
            ' file. Different sessions get different files; for example, ID abc123 gives
            ' AvancePF_abc123.html.
            NombreServidor = "AvancePF_" & HttpContext.Current.Session.SessionID & ".html"
            ' StreamWriter opened on a path creates the file or overwrites an existing one, so the
            ' latest report replaces the previous one for that session.
            STW = New StreamWriter(rutaServidor + NombreServidor)
            With STW
                ' The cached fragment is wrapped in a full document that defines the
                ' ResultadosTabla and ResultadoDetalle classes used by DatosDocente and the Tarea
                ' builders, and declares UTF-8 so accented labels display correctly.
                .WriteLine("<html> <head> <style> " & _
                                " <!--" & _
                                ".ResultadosTabla {border-collapse: collapse;font-family:}" & _
                                ".ResultadoDetalle {border-right: gray 1px solid;" & _
                                                "border-top: gray 1px solid;" & _
                                                "border-left: gray 1px solid;" & _
                                                "border-bottom: gray 1px solid;" & _
                                                "padding: 3px;}" & _
                                "-->" & _
                           " </style> " & _
              "<meta http-equiv=""Content-Type"" content=""text/html; charset=utf-8"" /> " & _
              "<title>" & NombreServidor & "</title> </head> " & _
              "<body style='font-family: segoe ui,Arial,sans-serif;'> " & contenido & " </body> </html>")
                .Close()
            End With

            ' The JSON is assembled by hand around values serialized with
            ' StringEscapeHandling.EscapeHtml. An empty __error means success, and the client
            ' reads __NombreServidor to locate the written file.
            resultado = "{""d"":{""__error"":" & Utilities.Serialize("", StringEscapeHandling.EscapeHtml) & ","
            resultado = resultado & """__NombreServidor"":" & Utilities.Serialize(NombreServidor, StringEscapeHandling.EscapeHtml) & "}}"
        Catch ex As Exception
            ' On failure the object carries only __error with the exception message and no file
            ' name, so the client has to check __error before using __NombreServidor.
            resultado = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try
        Return resultado
    End Function

    ''' <summary>
    ''' Page method that asks ClassAvancePFAE to generate the progress document for the current
    ''' evaluation and, if generation reports no error, sets ID_ESTADO_INFORME_PF in
    ''' PD_ESTADO_AVANCE. It returns the generated file name in the same JSON shape as GuardarHTML.
    ''' </summary>
    <WebMethod()>
    Public Shared Function descargaPDFPF() As String
        Dim Aplicacion_ID As Integer
        Dim myBosetT1 As BOSET
        Dim resultado As String = String.Empty
        Aplicacion_ID = 298
        Dim TablaMaestra As String = "PD_ESTADO_AVANCE"
        Dim salida As String
        Dim NombreServidor As String
        Dim oAvaPF As ClassAvancePFAE

        Try
            oAvaPF = New ClassAvancePFAE()
            ' The cached BOSET is reused only to run the status update below. It exists only after
            ' Page_Load has run in this session; if it is missing, the update throws and the Catch
            ' returns that message.
            myBosetT1 = CType(System.Web.HttpContext.Current.Session(Aplicacion_ID & "_Boset"), Solex.Base.DataAccess.BOSET)
            ' The generator's return value is split on "|". The part before the bar carries an
            ' error message (empty on success) and the part after it carries the file name; for
            ' example, "|archivo" gives no error and the name "archivo".
            salida = oAvaPF.GenerarAvancePF(CType(System.Web.HttpContext.Current.Session("IdEvaluacion"), Integer))
            ' The name is taken before the error check, so the output must contain a "|" even on
            ' failure. Text without one makes index 1 out of range, which the Catch reports as the
            ' error.
            NombreServidor = salida.Split("|"c)(1)


            ' A non-empty error part stops the method before the status update, so a failed
            ' generation leaves ID_ESTADO_INFORME_PF unchanged.
            If salida.Split("|"c)(0) <> "" Then
                resultado = "{""d"":{""__error"":" & Utilities.Serialize(salida.Split("|"c)(0), StringEscapeHandling.EscapeHtml) & "}}"
                Return resultado
            End If

            ' The status is written only after generation succeeded, filtered by the evaluation in
            ' session. The same session value identifies both the generated document and the
            ' updated row.
            myBosetT1.ExecuteNonQuery("UPDATE PD_ESTADO_AVANCE SET ID_ESTADO_INFORME_PF = 3 WHERE ID_EVALUACION = " & HttpContext.Current.Session("IdEvaluacion"))

            resultado = "{""d"":{""__error"":" & Utilities.Serialize("", StringEscapeHandling.EscapeHtml) & ","
            resultado = resultado & """__NombreServidor"":" & Utilities.Serialize(NombreServidor, StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            resultado = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return resultado
    End Function


    ''' <summary>
    ''' Page method that loads the five task BOSETs and the attachments BOSET for the current
    ''' evaluation, builds the report through DatosDocente and Tarea1 to Tarea5 in that order,
    ''' caches it for GuardarHTML, and returns it as JSON. The body is blank when no task had data.
    ''' </summary>
    <WebMethod()>
    Public Shared Function Informe_AvancePF() As String
        ' These locals start as Nothing, which lets the Finally block dispose exactly those BOSETs
        ' that were created before any exception.
        Dim myBosetADJ, myBosetT1, myBosetT2, myBosetT3, myBosetT4, myBosetT5 As BOSET
        Dim resultado As String = String.Empty
        'BOSET Renderizado
        Dim html As String = String.Empty
        Dim objT1 As String = String.Empty
        ' Passed ByRef to every Tarea builder. Each sets it to True only when its BOSET has a row,
        ' so after the calls it is True if at least one of the five tasks has data.
        Dim EnviarPDF As Boolean = False
        Dim idEvaluacion As Integer = CType(HttpContext.Current.Session("IdEvaluacion"), Integer)
        Dim idDocente As Integer = CType(HttpContext.Current.Session("ID_Docente"), Integer)


        Try
            Dim myBoSession As BOSession = CType(HttpContext.Current.Session("MySession"), BOSession)

            ' Each task BOSET is obtained from the session's BOSession by its own application
            ' number. Each then gets ApplyTop turned off and the same evaluation filter before
            ' FillBoset, so all six sets describe one evaluation.
            myBosetT1 = myBoSession.GetBoset(291, True)
            myBosetT1.ApplyTop = False
            myBosetT1.SearchFilter = "ID_EVALUACION =" & idEvaluacion
            myBosetT1.FillBoset(4)

            myBosetT2 = myBoSession.GetBoset(292, True)
            myBosetT2.ApplyTop = False
            myBosetT2.SearchFilter = "ID_EVALUACION =" & idEvaluacion
            myBosetT2.FillBoset(4)

            'BOSET Renderizado
            myBosetADJ = myBoSession.GetBoset(296, True)
            ' The attachments BOSET is loaded once and shared by Tarea2, Tarea4 and Tarea5. Each
            ' of them picks its own documents from PD_DOCUMENTO with a Select filter.
            myBosetADJ.ApplyTop = False
            myBosetADJ.SearchFilter = "ID_EVALUACION =" & idEvaluacion
            myBosetADJ.FillBoset(4)

            myBosetT3 = myBoSession.GetBoset(293, True)
            myBosetT3.ApplyTop = False
            myBosetT3.SearchFilter = "ID_EVALUACION =" & idEvaluacion
            myBosetT3.FillBoset(4)

            myBosetT4 = myBoSession.GetBoset(294, True)
            myBosetT4.ApplyTop = False
            myBosetT4.SearchFilter = "ID_EVALUACION =" & idEvaluacion
            myBosetT4.FillBoset(4)

            myBosetT5 = myBoSession.GetBoset(295, True)
            myBosetT5.ApplyTop = False
            myBosetT5.SearchFilter = "ID_EVALUACION =" & idEvaluacion
            myBosetT5.FillBoset(4)

            ' The order of calls fixes the order of sections in the report. DatosDocente also
            ' takes its download date from the T1 BOSET, so that set must already be filled here.
            DatosDocente(html, myBosetT1)
            Tarea1(html, myBosetT1, EnviarPDF)
            Tarea2(html, myBosetT2, myBosetADJ, EnviarPDF)
            Tarea3(html, myBosetT3, EnviarPDF)
            Tarea4(html, myBosetT4, myBosetADJ, EnviarPDF)
            Tarea5(html, myBosetT5, myBosetADJ, EnviarPDF)
            ' The report is cached before the emptiness check, so even when no task has data the
            ' session holds the heading-only HTML that GuardarHTML would write.
            HttpContext.Current.Session("AvancePF") = html

            ' With no task data, an empty body is returned. For example, if all five BOSETs have
            ' RowCount 0, EnviarPDF stays False and __body is "".
            If EnviarPDF = False Then
                html = String.Empty
            End If

            ' The body is serialized with StringEscapeHandling.EscapeHtml into the same hand-built
            ' {"d":{...}} shape used by the other page methods, with __error empty on success.
            resultado = "{""d"":{""__error"":" & Utilities.Serialize("", StringEscapeHandling.EscapeHtml) & ","
            resultado = resultado & """__body"":" & Utilities.Serialize(html, StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            ' Any failure while loading or building, including a missing BOSession in session, is
            ' returned as __error with no __body, and the session cache is left as it was before
            ' the call.
            resultado = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        Finally
            ' Each BOSET is disposed only if it was created. When GetBoset fails partway through,
            ' the sets that were already created are still disposed, and the later ones, still
            ' Nothing, are skipped.
            If myBosetT1 IsNot Nothing Then
                myBosetT1.Dispose()
                myBosetT1 = Nothing
            End If
            If myBosetT2 IsNot Nothing Then
                myBosetT2.Dispose()
                myBosetT2 = Nothing
            End If
            If myBosetT3 IsNot Nothing Then
                myBosetT3.Dispose()
                myBosetT3 = Nothing
            End If
            If myBosetT4 IsNot Nothing Then
                myBosetT4.Dispose()
                myBosetT4 = Nothing
            End If
            If myBosetT5 IsNot Nothing Then
                myBosetT5.Dispose()
                myBosetT5 = Nothing
            End If
            If myBosetADJ IsNot Nothing Then
                myBosetADJ.Dispose()
                myBosetADJ = Nothing
            End If
        End Try
        Return resultado
    End Function

End Class
