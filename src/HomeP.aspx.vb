' Code-behind for a teacher's home page: on first load it copies session values into labels and
' hidden fields and fills banners from the database, and it exposes Shared page methods that
' client script calls by AJAX. Each page method returns a JSON string built by hand. Its d.__error
' is empty on success and holds a serialized message otherwise, and exceptions raised inside a
' method's Try block come back through that field. The copy-report flow needs a set call order:
' showInformeCopia builds the comparison grid and caches it in Session("grilla"), and both
' InformeCopia and descargaPDFCOPIA read that cached table, so they fail or reject input until it
' has run in the same session. Several methods keep BOSET objects in session under keys of the
' form "<n>_Boset" and reuse them across calls.
Imports System.Web
Imports System.Web.Services
Imports Solex.Base.DataAccess
Imports Solex.Base.Comun
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.IO
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports System.Configuration

''' <summary>
''' Instance work happens only in Page_Load and its two private helpers. Every other member is
''' Shared and reaches state only through HttpContext.Current.Session, the application settings and
''' the database.
''' </summary>
Public Class HomeP
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Does all its work only on the initial request, so on a postback the labels and hidden fields
    ''' keep what they already hold. One-shot session flags are copied into hidden fields first and
    ''' cleared afterwards, so client script sees them on a single load.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim html = String.Empty


        If Not Page.IsPostBack Then

            ' The & operator treats a missing session value as an empty string, so with no
            ' Nombre_Docente the label reads just the greeting.
            label_bienvenido.InnerText = "Bienvenido/a " & Session("Nombre_Docente")
            label_evidencia.InnerText = Session("Subsector") & " - " & Session("Nivel")

            ' The hidden field takes the flag before it is cleared below, so client script sees 1
            ' on this load and 0 on later first-time loads in the session, unless something sets
            ' the session value again.
            primeraVez.Value = Session("Primer_Ingreso")
            ' This must be filled before cargar_aviso runs, because that helper reads this hidden
            ' field, not the session, to decide whether to write to the database.
            primeraVezMod.Value = Session("Primer_Ingreso_Mod")
            'Se coloca una bandera para saber si es el primer ingreso de docente.
            If Session("Primer_Ingreso") = 1 Then
                Session("Primer_Ingreso") = 0
            End If

            ' Must be set before the three cargar_banner calls, which read this field to choose
            ' between the PSAD and MUN banner sets.
            dependencia.Value = Session("Dependencia")
            ' Each call runs one query and fills the banner element with the same number; 2, 3 and
            ' 6 are the only values cargar_banner maps to an element.
            cargar_banner(2)
            cargar_banner(3)
            cargar_banner(6)

            'TOMAR MANUAL POR NIVEL
            manual_PF_Serv.Value = "Man_" & Session("CodNivel") & "_" & Session("AnoPeriodo")
            ' Client-side name: Nivel with spaces turned into underscores, then passed through
            ' Utilities.ReplaceCharFreak. The server-side name above uses CodNivel and AnoPeriodo
            ' instead, giving Man_<CodNivel>_<AnoPeriodo>.
            manual_PF_Cli.Value = "Manual_" + Utilities.ReplaceCharFreak(Replace(Session("Nivel"), " ", "_"))


            'TOMAR MANUAL AE DESDE SERVIDOR
            manual_AE_Serv.Value = "Man_AE_" & Session("AnoPeriodo")
            'TOMAR MANUAL AE DESDE CLIENTE
            manual_AE_Cli.Value = "Manual_Autoevaluacion"

            'TOMAR OBJETIVO CURRICULARES POR NIVEL
            Obj_curr_Serv.Value = "Obj_" & Session("CodNivel") & "_" & Session("AnoPeriodo")
            ' Built the same way as manual_PF_Cli, so a given level yields a Manual_ name and an
            ' Obj_Curriculares_ name that differ only in prefix.
            Obj_curr_Cli.Value = "Obj_Curriculares_" & Utilities.ReplaceCharFreak(Replace(Session("Nivel"), " ", "_"))

            nivel.Value = Session("CodNivel")
            Art_70.Value = Session("Art_70")
            idEvaluacion.Value = Session("IdEvaluacion")

            ' Session IdEvaluacion must hold a numeric value: this call converts the field text to
            ' Integer before cargar_aviso's own error handling applies.
            cargar_aviso(idEvaluacion.Value)

            ' Cleared only after cargar_aviso, so the helper still sees 1 through primeraVezMod.
            ' The database column is reset there and the session flag here.
            If Session("Primer_Ingreso_Mod") = 1 Then
                Session("Primer_Ingreso_Mod") = 0
            End If

            ' Copied once and then zeroed in session two lines below, so the closing alert appears
            ' on one load for each time the session value is set to 1.
            MostrarAlertaCierrePortafolio.Value = Session("MostrarAlertaCierrePortafolio")
            MostrarFormAutorizacion.Value = Session("MostrarFormAutorizacion")

            MostarBotonFormulario.Value = Session("MostarBotonFormulario")
            'mostrar mensaje una vez
            Session("MostrarAlertaCierrePortafolio") = 0

            ' Copy buttons are decided only when idEstado is 2009. If both session flags are 1,
            ' the first branch wins and the PSAD button is hidden. For any other state neither
            ' field is written here and each keeps its markup value.
            If Session("idEstado") = 2009 And Session("MostrarBotonCopia") = 1 Then
                MostrarBotonCopia.Value = 1
                MostrarBotonCopiaPSAD.Value = 0
            ElseIf Session("idEstado") = 2009 And Session("MostrarBotonCopiaPSAD") = 1 Then
                MostrarBotonCopiaPSAD.Value = 1
                MostrarBotonCopia.Value = 0
            End If

            ' Multiplying by a Long literal makes this Long arithmetic: a 20-minute timeout gives
            ' 19,999,999,999,999,980, which is stored as text in the hidden field.
            iTimeOut.Value = Session.Timeout * 999999999999999

            ' The modo setting relabels the five task headers. PilotoEE fills four of them and
            ' blanks T4, PilotoCG fills only T4, and any other value, including a missing key,
            ' leaves the markup text as it is.
            modo.Value = ConfigurationManager.AppSettings("modo")
            If modo.Value = "PilotoEE" Then
                T1.InnerText = "Planificación"
                T2.InnerText = "Evaluación"
                T3.InnerText = "Reflexión"
                T4.InnerText = ""
                T5.InnerText = "Trabajo Colaborativo"
            ElseIf modo.Value = "PilotoCG" Then
                T1.InnerText = ""
                T2.InnerText = ""
                T3.InnerText = ""
                T4.InnerText = "Clase Grabada"
                T5.InnerText = ""
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes PRIMER_INGRESO_MOD = 0 for the given evaluation when primeraVezMod holds 1, matching
    ''' the session reset in Page_Load. Any exception, including an empty or non-numeric field that
    ''' CDbl cannot convert, is swallowed, so the page still loads and the flag simply stays set in
    ''' the table.
    ''' </summary>
    Private Sub cargar_aviso(idEval As Integer)
        Dim cmd As SqlCommand
        Dim cn As New SqlConnection(ConfigurationManager.AppSettings("Hostname"))
        Dim query As String
        Dim item As String
        item = String.Empty
        query = String.Empty

        Try

            If CDbl(primeraVezMod.Value) = 1 Then

                query = "update BO_EVALUACION_DOCENTE SET PRIMER_INGRESO_MOD = 0  WHERE ID_EVALUACION = " & idEval

                cmd = New SqlCommand(query, cn)
                cmd.CommandType = CommandType.Text

                cn.Open()
                item = cmd.ExecuteScalar
                cn.Close()

            End If

        Catch ex As System.Exception

        Finally
            cmd = Nothing
            ' Close on a connection that is already closed does nothing, so this covers the
            ' exception path without affecting the normal one.
            If cn IsNot Nothing Then cn.Close()
            cn = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Loads one active banner's HTML from FO_BANNER by sequence number and writes it unchanged
    ''' into banner2, banner3 or banner6. Rows with an empty DEPENDENCIA apply to everyone; other
    ''' rows must match the group derived from the page's dependencia field.
    ''' </summary>
    Private Sub cargar_banner(banner As Integer)
        Dim html = String.Empty
        Dim cmd As SqlCommand
        Dim cn As New SqlConnection(ConfigurationManager.AppSettings("Hostname"))
        Dim query As String
        Dim item As String
        Dim sdependencia As String

        item = String.Empty
        query = String.Empty
        sdependencia = String.Empty

        Try

            ' PS and AD share the PSAD banners; every other value, including an empty one, falls
            ' into MUN.
            If dependencia.Value = "PS" Or dependencia.Value = "AD" Then
                sdependencia = "PSAD"
            Else
                sdependencia = "MUN"
            End If

            ' The SEQ and DEPENDENCIA filters are added only for 2, 3 or 6. Any other number would
            ' query every active banner matching the base filter and then write nowhere.
            query = "SELECT CONTENIDO FROM FO_BANNER WHERE ID_PERFIL = 8 AND ACTIVO = 1"

            If banner = 2 Then
                ' Example: dependencia "AD" makes this append AND SEQ = 2 AND DEPENDENCIA IN
                ' ('','PSAD').
                query = query & " AND SEQ = 2 AND DEPENDENCIA IN  ('','" & sdependencia & "')"
            End If
            If banner = 3 Then
                query = query & " AND SEQ = 3 AND DEPENDENCIA IN ('','" & sdependencia & "')"
            End If
            If banner = 6 Then
                query = query & " AND SEQ = 6 AND DEPENDENCIA IN ('','" & sdependencia & "')"
            End If

            cmd = New SqlCommand(query, cn)
            cmd.CommandType = CommandType.Text

            cn.Open()
            ' ExecuteScalar returns the first column of the first row. When several banners match,
            ' only one is used, and with no ORDER BY which one is up to SQL Server. With no match,
            ' item is left as Nothing and that is what gets assigned.
            item = cmd.ExecuteScalar
            cn.Close()


            If banner = 2 Then
                banner2.InnerHtml = item
            End If

            If banner = 3 Then
                banner3.InnerHtml = item
            End If

            If banner = 6 Then
                banner6.InnerHtml = item
            End If


        Catch ex As System.Exception

        Finally
            ' A failed query keeps whatever the markup had in the banner, because the exception is
            ' dropped and only cleanup runs.
            cmd = Nothing
            If cn IsNot Nothing Then cn.Close()
            cn = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Only checks that the requested file exists under the folder named by the keypath app
    ''' setting; it returns no file content. The reply carries an empty __error when the file is
    ''' present and a message otherwise. The setting is joined to nombre_servidor by plain
    ''' concatenation, so it must end with a path separator: a folder ending in a backslash plus
    ''' "x.pdf" gives a full path.
    ''' </summary>
    <WebMethod()>
    Public Shared Function DescargarArchivo(keypath As String, nombre_servidor As String) As String

        Const KEY_OBJ As Integer = 263
        Dim strSPName As String = "BO_OC_REC"
        Dim strReturn As String = String.Empty
        Dim strNombreArchivo As String = String.Empty
        Dim strError As String = String.Empty

        Dim DirFiles As String = String.Empty

        Try
            'obtener el directorio donde estan los archivos 
            DirFiles = ConfigurationManager.AppSettings(keypath)
            'generacion del nombre completo de archivo
            DirFiles = DirFiles + nombre_servidor

            If File.Exists(DirFiles) Then
                strReturn = "{""d"":{""__error"":""""}}"
            Else
                strReturn = "{""d"":{""__error"":" & Utilities.Serialize("No existe archivo para descargar.",
                                                                         Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
            End If
        Catch ex As Exception
            strReturn = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message,
                                                                     Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

        End Try

        Return strReturn

    End Function

    ''' <summary>
    ''' Gates manual downloads by date. The enabling date comes from the FECHA_HABILITACION_MANUALES
    ''' parameter, which SQL Server parses with style 103 (dd/mm/yyyy). Until that date the call is
    ''' refused with a message naming its day and month; on the date itself it passes, because the
    ''' comparison is strictly less-than.
    ''' </summary>
    <WebMethod()>
    Public Shared Function DescargarManuales() As String

        Dim strReturn As String = String.Empty

        Dim cmd As SqlCommand
        Dim cn As SqlConnection
        Dim FechaHoy As Date
        Dim FechaHabilita As Date
        Dim ArrFechaHabilita As String()

        Dim queryFecha As String = String.Empty

        Try

            ' Formatting to yyyy/MM/dd and converting back drops the time of day, so only calendar
            ' dates are compared below.
            FechaHoy = CDate(System.DateTime.Now.ToString("yyyy/MM/dd"))

            cn = New SqlConnection(ConfigurationManager.AppSettings("hostname"))
            cn.Open()


            queryFecha = "select convert(datetime, valor, 103) from bo_parametros where parametro = 'FECHA_HABILITACION_MANUALES'"

            cmd = New SqlCommand(queryFecha, cn)
            cmd.CommandType = CommandType.Text

            ' With no parameter row, ExecuteScalar returns Nothing and CDate turns that into the
            ' minimum Date, so the gate is open. A NULL valor comes back as DBNull, which CDate
            ' rejects, and that exception's message is returned.
            FechaHabilita = CDate(cmd.ExecuteScalar)
            cn.Close()


            If FechaHoy < FechaHabilita Then
                ' MMMMM is read as the full month name in the thread's culture, and splitting on
                ' the space gives day and month. Example: 5 March under an English culture gives
                ' "05" and "March".
                ArrFechaHabilita = Split(FechaHabilita.ToString("dd MMMMM"), " ")
                strReturn = "{""d"":{""__error"":" & Utilities.Serialize("Archivo disponible a partir del " & ArrFechaHabilita(0) & " de " & ArrFechaHabilita(1) & ".", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
            Else
                strReturn = "{""d"":{""__error"":""""}}"
            End If

        Catch ex As Exception
            strReturn = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message,
                                                                     Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

        Finally
            cmd = Nothing
            If cn IsNot Nothing Then cn.Close()
            cn = Nothing
        End Try

        Return strReturn

    End Function

    ''' <summary>
    ''' Stores the teacher's data-use authorization on the evaluation row through a BOSET cached in
    ''' session, and writes only when the value differs from the one loaded. A write also sets both
    ''' date fields and the updating user's id. On success it clears
    ''' Session("MostrarFormAutorizacion"), so Page_Load hides the form on later loads; an unchanged
    ''' value returns success without clearing the flag.
    ''' </summary>
    <WebMethod()>
    Public Shared Function SaveDataFormAutorizacion(autoriza As Integer) As String

        Const KEY_OBJ As Integer = 48
        Dim oBoset As BOSET
        Dim strMessage As String = String.Empty
        Dim strBoName As String = "MANT Evaluaciones"
        Dim dInicio As Date
        Dim dCierre As Date

        Try

            ' The boset is created once per session and then reused. Each call resets it and
            ' applies a fresh filter before filling.
            If HttpContext.Current.Session(KEY_OBJ & "_Boset") Is Nothing Then
                HttpContext.Current.Session(KEY_OBJ & "_Boset") = CType(HttpContext.Current.Session("MySession"), BOSession).GetBoset(KEY_OBJ, True)
            End If

            oBoset = CType(HttpContext.Current.Session(KEY_OBJ & "_Boset"), BOSET)

            oBoset.Reset()
            ' The row is chosen by the session's IdEvaluacion; the caller supplies only the new
            ' authorization value.
            oBoset.SearchFilter = "ID_EVALUACION = " & HttpContext.Current.Session("IdEvaluacion")
            oBoset.FillBoset(4)

            If oBoset.RowCount > 0 Then

                dInicio = CDate(System.DateTime.Now.ToString("yyyy/MM/dd"))
                ' This query runs before the comparison, so any exception from it or from its
                ' conversion to Date aborts the save and returns that message.
                dCierre = oBoset.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro = 'CIERRE_PORTAFOLIO'")

                ' GetOldInteger gives the value as loaded, so sending the value already stored
                ' skips the save entirely.
                If (autoriza <> oBoset.GetOldInteger("AUTORIZA_USO_DATOS")) Then
                    oBoset.SetInteger("AUTORIZA_USO_DATOS", autoriza)
                    oBoset.SetDateTime("FECHA_AUTORIZA_USO_DATOS", oBoset.GetDBDate)
                    oBoset.SetDateTime("FECHA_ACTUALIZACION", oBoset.GetDBDate)
                    oBoset.SetString("ID_USR_ACTUALIZACION", oBoset.BOSession.UserID)

                    If Not oBoset.Save(1, True) Then
                        Return "{""d"":{""__error"":" & Utilities.Serialize(oBoset.ErrorMessage, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
                    End If

                    HttpContext.Current.Session("MostrarFormAutorizacion") = 0

                    Return "{""d"":{""__error"":" & """""" & "}}"
                Else
                    Return "{""d"":{""__error"":" & """""" & "}}"
                End If

            End If

            ' Reached only when the filter matched no row; a matched row always returns from
            ' inside the If above.
            Return "{""d"":{""__error"":" & Utilities.Serialize("No se encontraron registros.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As System.Exception
            Return "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

        Finally

            If oBoset IsNot Nothing Then
                oBoset = Nothing
            End If

        End Try

    End Function

    ''' <summary>
    ''' With no matching row, AutorizaUsoDatos stays 0 and FechaAutoriza keeps its default. A null
    ''' authorization date comes back through isnull as 0, which SQL Server reads as its base date.
    ''' Both only matter when AutorizaUsoDatos is not 0.
    ''' </summary>
    <WebMethod()>
    Public Shared Function showFormAutorizacion() As String

        Dim cmd As SqlCommand
        Dim cn As SqlConnection
        Dim strReturn As String
        Dim drd As SqlDataReader
        Dim FechaHoy As Date
        Dim FechaAutoriza As Date
        Dim ArrFechaAutoriza As String()
        Dim ArrFechaHoy As String()
        Dim AutorizaUsoDatos As Integer
        Dim RutDocente As Integer
        Dim RutDocenteDV As String

        Try

            cn = New SqlConnection(ConfigurationManager.AppSettings("hostname"))
            cn.Open()
            Dim SQL As String

            ' Both filters come from session, so the row is the caller's own evaluation in the
            ' session's period. If several rows matched, only the first would be read.
            SQL = "select AUTORIZA_USO_DATOS, isnull(FECHA_AUTORIZA_USO_DATOS,0) AS FECHA from BO_EVALUACION_DOCENTE where ID_PERIODO = " & HttpContext.Current.Session("idPeriodo") & " and ID_EVALUACION = " & HttpContext.Current.Session("IdEvaluacion")

            cmd = New SqlCommand(SQL, cn)
            cmd.CommandType = CommandType.Text

            drd = cmd.ExecuteReader

            If drd.Read Then
                AutorizaUsoDatos = drd("AUTORIZA_USO_DATOS")
                FechaAutoriza = drd("FECHA")
            End If

            drd.Close()
            cn.Close()

            FechaHoy = CDate(System.DateTime.Now.ToString("yyyy/MM/dd"))
            ' Today's date and the stored date are both split into day and month here; the branch
            ' below picks one pair based on the authorization mark.
            ArrFechaHoy = Split(FechaHoy.ToString("dd MMMMM"), " ")
            ArrFechaAutoriza = Split(FechaAutoriza.ToString("dd MMMMM"), " ")

            RutDocente = HttpContext.Current.Session("RUT_DOCENTE")
            ' N0 groups the number with the culture's thousands separator and shows no decimals.
            ' Example: 12345678 with Rut_DV "5" becomes "12,345,678-5" under an English culture,
            ' or "12.345.678-5" where dots group digits.
            RutDocenteDV = String.Format("{0:N0}", RutDocente) & "-" & HttpContext.Current.Session("Rut_DV")

            ' The reply is built piece by piece: empty __error, name, formatted RUT, the
            ' authorization mark, then __Fecha and __Mes. The last pair has no trailing comma, so
            ' the closing braces complete valid JSON.
            strReturn = "{""d"":{""__error"":" & """""" & ","

            strReturn = strReturn + """__Nombre"":" & Utilities.Serialize(HttpContext.Current.Session("Nombre_Docente"), Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
            strReturn = strReturn + """__Rut"":" & Utilities.Serialize(RutDocenteDV, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
            strReturn = strReturn + """__Marca"":" & Utilities.Serialize(AutorizaUsoDatos, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","

            ' An unauthorized evaluation shows today's date on the form; an authorized one shows
            ' the date when the authorization was saved.
            If AutorizaUsoDatos = 0 Then
                strReturn = strReturn + """__Fecha"":" & Utilities.Serialize(ArrFechaHoy(0), Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
                strReturn = strReturn & """__Mes""" & ":" & Utilities.Serialize(ArrFechaHoy(1), Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ""
            Else
                strReturn = strReturn + """__Fecha"":" & Utilities.Serialize(ArrFechaAutoriza(0), Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
                strReturn = strReturn & """__Mes""" & ":" & Utilities.Serialize(ArrFechaAutoriza(1), Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ""
            End If

            strReturn = strReturn & "}}"

            Return strReturn

        Catch ex As System.Exception
            Return "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

        Finally

            cmd = Nothing
            If cn IsNot Nothing Then cn.Close()
            cn = Nothing
            drd = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Serves the copy-comparison grid as a DataTables-style reply. It first sets the evaluation's
    ''' ID_ESTADO_INFORME_COPIA to 2 and loads the comparison rows once per session into
    ''' Session("grilla"). It then renders every row using the client-supplied field list, formats,
    ''' length limits and alignments.
    ''' </summary>
    <WebMethod()>
    Public Shared Function showInformeCopia(gridParams As Solex.Base.Comun.NameValue()) As String

        ' Same session key as descargaPDFCOPIA, so both methods share one cached boset.
        Const KEY_OBJ As Integer = 298
        'variables para la paginacion
        Dim iDisplayLength As Integer = gridParams.Form("iDisplayLength")
        Dim iDisplayStart As Integer = gridParams.Form("iDisplayStart")
        Dim sSortDir As String = gridParams.Form("sSortDir_0").ToString
        Dim lstrCampos As String = gridParams.Form("LISTA_CAMPOS_SELECT").ToString
        Dim lstrFormatos As String = gridParams.Form("LISTA_CAMPOS_FORMATOS").ToString
        Dim lstrLargos As String = gridParams.Form("LISTA_CAMPOS_LARGOS").ToString
        Dim lstrAlineaciones As String = gridParams.Form("LISTA_CAMPOS_ALINEACION").ToString
        Dim strRefreshBoset As String = gridParams.Form("stRefrescarBoset").ToString
        Dim strLinkColum As String
        Dim bOnlySelectedIds As Boolean
        Dim strPreFilter As String

        strLinkColum = gridParams.Form("iLinkColum").ToString
        bOnlySelectedIds = gridParams.Form("bOnlySelectedIds")
        strPreFilter = gridParams.Form("stPreFilter")

        Const strSPName As String = "PD_ESTADO_AVANCE"
        Dim strReturn As String
        Dim strSQL As String = String.Empty
        Dim bHaveData As Boolean
        Dim strValue As Object
        Dim strHTML As String = String.Empty

        Dim cmd As SqlCommand
        Dim da As SqlDataAdapter

        Dim dt As DataTable
        Dim dr As DataRow
        Dim i As Integer
        Dim aCampos() As String
        Dim aFormatos() As String
        Dim aLargos() As String
        Dim aAlineaciones() As String
        Dim j As Integer
        Dim cn As SqlConnection

        Dim oBoset As BOSET
        Dim BOSession As BOSession

        Dim idEvaluacion As Integer

        Try

            da = New SqlDataAdapter
            dt = New DataTable
            cn = New SqlConnection(ConfigurationManager.AppSettings("hostname"))

            ' The boset is created once per session; on later calls only its selected ids are
            ' cleared. In this method it runs just the status update.
            If HttpContext.Current.Session(KEY_OBJ & "_Boset") Is Nothing Then
                HttpContext.Current.Session(KEY_OBJ & "_Boset") = CType(HttpContext.Current.Session("MySession"), BOSession).GetBoset(KEY_OBJ, True)
                CType(HttpContext.Current.Session(KEY_OBJ & "_Boset"), BOSET).ApplyFilter = True
            Else
                CType(HttpContext.Current.Session(KEY_OBJ & "_Boset"), BOSET).SelectedIDs.Clear()
            End If

            idEvaluacion = CInt(HttpContext.Current.Session("IdEvaluacion"))

            BOSession = CType(HttpContext.Current.Session("MySession"), BOSession)
            oBoset = CType(HttpContext.Current.Session(KEY_OBJ & "_Boset"), BOSET)

            'START ACTUALIZAR A VISTO INFORME COPIA
            strSQL = "UPDATE A SET A.ID_ESTADO_INFORME_COPIA = 2 "
            strSQL = strSQL & " FROM PD_ESTADO_AVANCE A "
            ' Runs on every call before the grid is served, so opening the grid sets the state to
            ' 2 even after descargaPDFCOPIA has set it to 3.
            strSQL = strSQL & " WHERE A.ID_EVALUACION = " & idEvaluacion

            oBoset.ExecuteNonQuery(strSQL)

            'END ACTUALIZAR

            If HttpContext.Current.Session("grilla") Is Nothing Then
                ' The grid query runs only when the session has no cached table. From then on this
                ' method, InformeCopia and descargaPDFCOPIA all use the same cached rows, and
                ' nothing in this file clears Session("grilla").
                cn.Open()
                dt.Clear()

                cmd = New SqlCommand(sqlCopiaInforme(), cn)
                da.SelectCommand = cmd
                da.Fill(dt)

                HttpContext.Current.Session("grilla") = dt

            Else
                dt = CType(HttpContext.Current.Session("grilla"), DataTable)
            End If

            strReturn = "{"
            ' sEcho is sent back as received, and both totals equal the full row count, so the
            ' client sees one unfiltered page holding every row.
            strReturn = strReturn & (String.Format("""sEcho"": {0},", gridParams.Form("sEcho")))
            strReturn = strReturn & (String.Format("""iTotalRecords"": {0},", dt.Rows.Count))
            strReturn = strReturn & (String.Format("""iTotalDisplayRecords"": {0},", dt.Rows.Count))
            strReturn = strReturn & """aaData"": ["

            ' The four lists are positional: entry k of formats, lengths and alignments applies to
            ' field k. Each list therefore needs at least as many comma-separated entries as
            ' LISTA_CAMPOS_SELECT, and an empty entry means no format, no limit or no alignment.
            aCampos = lstrCampos.Split(CChar(","))
            aFormatos = lstrFormatos.Split(CChar(","))
            aLargos = lstrLargos.Split(CChar(","))
            aAlineaciones = lstrAlineaciones.Split(CChar(","))

            i = 1
            bHaveData = False

            strHTML = String.Empty

            For Each dr In dt.Rows

                If bHaveData Then
                    strReturn = strReturn & ","
                End If
                strReturn = strReturn & "["
                For j = 1 To aCampos.Length
                    strValue = dr(aCampos(j - 1))
                    If aFormatos(j - 1) <> "" Then
                        ' A non-empty entry is a .NET composite format applied to the cell value,
                        ' such as "{0:dd/MM/yyyy}" for a date.
                        strHTML = String.Format(aFormatos(j - 1), strValue)

                    Else
                        strHTML = strValue.ToString
                    End If
                    If aLargos(j - 1) <> "" Then
                        ' Example: a limit of 10 turns "Ejemplo de texto" (16 characters) into
                        ' "Ejemplo de ...".
                        If strHTML.Length > CInt(aLargos(j - 1)) Then
                            strHTML = strHTML.Substring(0, CInt(aLargos(j - 1))) & " ..."
                        End If
                    End If

                    ' Task cells are rebuilt after formatting and truncation. A value of "Ver"
                    ' becomes a link calling mostrar_copia with the row's ID_EVALUACION, the task
                    ' number, the answer field names and PERIODO, which are the arguments
                    ' InformeCopia validates. Any other value is shown as plain text.
                    If aCampos(j - 1) = "T2" Then
                        If dr(aCampos(j - 1)) = "Ver" Then
                            strHTML = "<a href='javascript:mostrar_copia(""" & dr("ID_EVALUACION") & """,2,""T2_APDJE_LOGRADO"", ""T2_APDJE_NO_LOGRADO"",""" & dr("PERIODO") & """)'>" & strValue.ToString & "</a>"
                        Else
                            strHTML = strValue.ToString
                        End If

                    ElseIf aCampos(j - 1) = "T3" Then
                        If dr(aCampos(j - 1)) = "Ver" Then
                            strHTML = "<a href='javascript:mostrar_copia(""" & dr("ID_EVALUACION") & """,3,""T3_CARACT_ALUMNOS"",""T3_DIFIC_ALUMNOS"",""" & dr("PERIODO") & """)'>" & strValue.ToString & "</a>"
                        Else
                            strHTML = strValue.ToString
                        End If
                    ElseIf aCampos(j - 1) = "T5" Then
                        If dr(aCampos(j - 1)) = "Ver" Then
                            ' Task 5 passes an empty second field name, which fits InformeCopia:
                            ' it looks up a second field only for tasks 2 and 3.
                            strHTML = "<a href='javascript:mostrar_copia(""" & dr("ID_EVALUACION") & """,5, ""T5_TC_BALANCE"",""""," & """" & dr("PERIODO") & """)'>" & strValue.ToString & "</a>"
                        Else
                            strHTML = strValue.ToString
                        End If

                    End If

                    ' The alignment wraps the final cell HTML, link included, in a styled label.
                    If aAlineaciones(j - 1) <> "" Then
                        strHTML = String.Format("<label style='text-align:{0}'>{1}</label>",
                                                aAlineaciones(j - 1), strHTML)
                    End If

                    ' Each cell becomes a JSON string with HTML-sensitive characters escaped. The
                    ' markup travels as text inside aaData, and any JSON parser turns it back into
                    ' the original characters.
                    strHTML = Utilities.Serialize(strHTML,
                                                  Newtonsoft.Json.StringEscapeHandling.EscapeHtml)

                    strReturn = strReturn & strHTML
                    If j < aCampos.Length Then
                        strReturn = strReturn & ","
                    End If

                Next
                strReturn = strReturn & "]"
                bHaveData = True
                i = i + 1
            Next

            ' The grid data and the usual envelope share one object, as in {"sEcho":
            ' 1,"iTotalRecords": 2,"iTotalDisplayRecords": 2,"aaData":
            ' [[...],[...]],"d":{"__error":""}}.
            strReturn = strReturn & "],"
            strReturn = strReturn & """d"":{""__error"":" & """""" & "}"
            strReturn = strReturn & "}"

        Catch ex As Exception
            ' Unlike the other page methods, this reports ex.ToString, which includes the
            ' exception type and stack trace and not just the message.
            strReturn = String.Format("{{""d"":{{""__error"":{0}}}}}", Utilities.Serialize(ex.ToString,
                                                                                           Newtonsoft.Json.StringEscapeHandling.EscapeHtml))
        Finally
            If cn IsNot Nothing Then cn.Close()
        End Try

        Return strReturn

    End Function

    ''' <summary>
    ''' Builds the grid query for the teacher in Session("RUT_DOCENTE"). Partners come from
    ''' BO_DETECCION rows that have the teacher on either side, a different partner, PORCENTAJE of
    ''' at least 0.8 and TAREA of at most 5. UNION merges both directions and drops duplicate
    ''' partner-period pairs, so a partner detected on several tasks in one period is listed once.
    ''' </summary>
    Private Shared Function sqlCopiaInforme() As String

        Dim RUT_DOCENTE As String
        Dim SSQL As String

        RUT_DOCENTE = HttpContext.Current.Session("RUT_DOCENTE")

        SSQL = "SELECT"
        SSQL = SSQL & " DOCENTE = D.NOMBRES +' '+ D.APELLIDO_PATERNO +' '+ D.APELLIDO_MATERNO"
        SSQL = SSQL & " ,A.PERIODO"
        SSQL = SSQL & " ,T1='-'"
        ' T1 and T4 are fixed dashes. T2, T3 and T5 come from dbo.Copia_ExisteCopia with the task
        ' lists '1,2', '3,4' and '5', and the grid turns a result of "Ver" into a link.
        SSQL = SSQL & " ,T2=dbo.Copia_ExisteCopia(A.RUT, " & RUT_DOCENTE & "," & "A.PERIODO" & ",'1,2')"
        SSQL = SSQL & " ,T3=dbo.Copia_ExisteCopia(A.RUT, " & RUT_DOCENTE & "," & "A.PERIODO" & ",'3,4')"
        SSQL = SSQL & " ,T4='-'"
        SSQL = SSQL & " ,T5=dbo.Copia_ExisteCopia(A.RUT, " & RUT_DOCENTE & "," & "A.PERIODO" & ",'5')"
        SSQL = SSQL & " ,E.ID_EVALUACION"
        SSQL = SSQL & " FROM ("
        SSQL = SSQL & "      SELECT RUT_DOCENTE2 AS RUT,PERIODO2 AS PERIODO"
        SSQL = SSQL & "      FROM BO_DETECCION "
        SSQL = SSQL & "      WHERE RUT_DOCENTE1 = " & RUT_DOCENTE & " AND RUT_DOCENTE1 <> RUT_DOCENTE2 AND PORCENTAJE >= 0.8"
        SSQL = SSQL & "      AND TAREA <= 5"
        SSQL = SSQL & " UNION "
        ' This branch has no aliases; UNION takes its column names from the first branch, so
        ' RUT_DOCENTE1 and PERIODO2 end up in RUT and PERIODO.
        SSQL = SSQL & "      SELECT RUT_DOCENTE1, PERIODO2"
        SSQL = SSQL & "      FROM BO_DETECCION"
        SSQL = SSQL & "      WHERE RUT_DOCENTE2 = " & RUT_DOCENTE & " AND RUT_DOCENTE1 <> RUT_DOCENTE2 AND PORCENTAJE >= 0.8"
        SSQL = SSQL & "      AND TAREA <= 5"
        SSQL = SSQL & " ) A"
        SSQL = SSQL & " INNER JOIN BO_DOCENTE D ON D.RUT = A.RUT"
        SSQL = SSQL & " INNER JOIN BO_EVALUACION_DOCENTE E ON E.ID_DOCENTE = D.ID_DOCENTE"
        ' The evaluation row joined for each partner depends on the detected period: PERIODO 2017
        ' selects ID_PERIODO 14, and any other period selects 13.
        SSQL = SSQL & " AND ID_PERIODO = (CASE WHEN A.PERIODO = 2017 THEN 14 ELSE 13 END)"

        Return SSQL
    End Function

    ''' <summary>
    ''' Appends the session teacher's header table to the caller's string through ByRef, using name,
    ''' level and subject from session. InformeCopia calls it first so that this block opens the
    ''' report.
    ''' </summary>
    Public Shared Sub DatosDocente1(ByRef html As String)
        Dim nombre As String
        Dim asignatura As String

        nombre = HttpContext.Current.Session("Nombre_Docente")
        asignatura = HttpContext.Current.Session("Nivel") & " - " & HttpContext.Current.Session("Subsector")

        html = html & "<table class='ResultadosTabla'>"
        html = html & "<tr style='height:40px'> <td> <b>DATOS DOCENTE 1 </b> </td> </tr>"
        html = html & "<tr>"
        html = html & "<td class='ResultadoDetalle'> <b> Nombre:</b> " & nombre & "</td>"
        html = html & "</tr>"
        html = html & "<td class='ResultadoDetalle'> <b> Asignatura: </b>" & asignatura & "</td>"
        html = html & "</tr>"
        html = html & "</table>"



    End Sub

    ''' <summary>
    ''' Appends the partner's header table. Name and subject are read for the given evaluation from
    ''' task views: period "2016" uses PD_T&lt;Tarea&gt;_ANT_VIEW and its EXP_ASIGNATURA column, and
    ''' any other period uses VIEW_PD_T&lt;Tarea&gt; and joins level and subject with " - ".
    ''' Example: Tarea "3" with periodo "2018" reads VIEW_PD_T3. The boset is used only to run these
    ''' scalar queries.
    ''' </summary>
    Public Shared Sub DatosDocente2(ByRef html As String, evaluacion As String, Tarea As String, periodo As String, ByRef myboset As BOSET)
        Dim nombre As String
        Dim asignatura As String
        Dim strSQL As String

        If (periodo = "2016") Then
            strSQL = "SELECT EXP_NOMBRE_DOCENTE FROM PD_T" + Tarea + "_ANT_VIEW"
            strSQL = strSQL + " WHERE ID_EVALUACION = '" & evaluacion & "'"
            nombre = myboset.ExecuteScalar(strSQL).ToString

            strSQL = "SELECT  EXP_ASIGNATURA  FROM PD_T" + Tarea + "_ANT_VIEW"
            strSQL = strSQL + " WHERE ID_EVALUACION = '" & evaluacion & "'"
            asignatura = myboset.ExecuteScalar(strSQL).ToString

        Else
            strSQL = "SELECT  EXP_NOMBRE_DOCENTE  FROM VIEW_PD_T" + Tarea
            strSQL = strSQL + " WHERE ID_EVALUACION = '" & evaluacion & "'"
            nombre = myboset.ExecuteScalar(strSQL).ToString

            strSQL = "SELECT  EXP_NOMBRE_NIVEL + ' - ' + EXP_NOMBRE_SUBSECTOR  FROM VIEW_PD_T" + Tarea
            strSQL = strSQL + " WHERE ID_EVALUACION = '" & evaluacion & "'"
            asignatura = myboset.ExecuteScalar(strSQL).ToString

        End If

        html = html & "<table class='ResultadosTabla'>"
        html = html & "<tr style='height:40px'> <td> <b>DATOS DOCENTE 2 </b> </td> </tr>"
        html = html & "<tr>"
        html = html & "<td class='ResultadoDetalle'> <b> Nombre:</b> " & nombre & "</td>"
        html = html & "</tr>"
        html = html & "<td class='ResultadoDetalle'> <b> Asignatura: </b>" & asignatura & "</td>"
        html = html & "</tr>"
        html = html & "</table>"



    End Sub

    ''' <summary>
    ''' Builds the side-by-side comparison for one partner evaluation and one task. It validates the
    ''' arguments, confirms the partner is in the cached grid, and checks BO_DETECCION_view for each
    ''' answer field. It then reads the session teacher's answer and the partner's answer. The
    ''' returned __body holds only headings and empty divs; the answer texts travel in separate JSON
    ''' keys meant for those divs.
    ''' </summary>
    <WebMethod()>
    Public Shared Function InformeCopia(idEva As String, Tarea As String, NomTarea1 As String, NomTarea2 As String, Periodo As String) As String
        Const KEY_OBJ As Integer = 272


        Dim html As String
        Dim BOSession As BOSession
        Dim oBoset As BOSET
        Dim strSQL As String
        Dim resultado As String
        Dim resultado_copia1 As String
        Dim resultado_copia2 As String
        Dim idEvaluacion As Integer
        Dim DatoTarea1 As String
        Dim DatoTarea2 As String
        Dim resultado_Nota1 As String
        Dim resultado_Nota2 As String
        Dim output As String
        Dim strBOName As String = "BO_DETECCION_view"
        Dim strError As String
        Dim DatosDocentes2 As String
        Dim iValidacion As Integer

        html = String.Empty
        strError = String.Empty
        resultado = ""
        resultado_copia1 = ""
        resultado_copia2 = ""
        DatoTarea1 = ""
        DatoTarea2 = ""
        resultado_Nota1 = ""
        resultado_Nota2 = ""
        output = String.Empty
        DatosDocentes2 = String.Empty

        Dim dt As DataTable
        ' Read before the Try block. The grid cached by showInformeCopia defines which evaluations
        ' this call may compare against.
        dt = CType(HttpContext.Current.Session("grilla"), DataTable)

        Try

            ' idEva and Tarea must parse as Int32, and both field names may contain only letters,
            ' digits and underscores, with Nothing treated as empty. These values are later joined
            ' into SQL text and element ids, and this check limits what they can contain.
            If Not Integer.TryParse(idEva, iValidacion) OrElse Not Integer.TryParse(Tarea, iValidacion) _
                OrElse Not Regex.IsMatch(If(NomTarea1, ""), "^[A-Za-z0-9_]*$") _
                OrElse Not Regex.IsMatch(If(NomTarea2, ""), "^[A-Za-z0-9_]*$") Then
                Return "{""d"":{""__error"":" & Utilities.Serialize("Parámetros no válidos.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
            End If

            'solo se comparan evaluaciones presentes en la grilla de copias del docente
            If dt Is Nothing OrElse Not dt.Columns.Contains("ID_EVALUACION") _
                OrElse dt.Select("ID_EVALUACION = " & CInt(idEva).ToString()).Length = 0 Then
                ' dt.Select uses the integer form of idEva, so "0042" becomes ID_EVALUACION = 42.
                ' A missing grid, or one without that column, is rejected the same way.
                Return "{""d"":{""__error"":" & Utilities.Serialize("Parámetros no válidos.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
            End If

            ' Same session-cached boset pattern as showInformeCopia, but under its own key; here
            ' it runs every lookup query.
            If HttpContext.Current.Session(KEY_OBJ & "_Boset") Is Nothing Then
                HttpContext.Current.Session(KEY_OBJ & "_Boset") = CType(HttpContext.Current.Session("MySession"), BOSession).GetBoset(KEY_OBJ, True)
                CType(HttpContext.Current.Session(KEY_OBJ & "_Boset"), BOSET).ApplyFilter = True
            Else
                CType(HttpContext.Current.Session(KEY_OBJ & "_Boset"), BOSET).SelectedIDs.Clear()
            End If

            idEvaluacion = CInt(HttpContext.Current.Session("IdEvaluacion"))

            BOSession = CType(HttpContext.Current.Session("MySession"), BOSession)
            oBoset = CType(HttpContext.Current.Session(KEY_OBJ & "_Boset"), BOSET)

            ' The teacher's block goes first, so each case below appends the teacher's answers,
            ' then DatosDocente2, then the partner's answers.
            DatosDocente1(html)

            ' Matches the pair with either evaluation in either position and requires the named
            ' field with PORCENTAJE of at least 0.8. If the lookup yields Nothing or an empty
            ' string, the test below skips the field either way, because VB treats Nothing as
            ' equal to "".
            resultado_copia1 = oBoset.ExecuteScalar("SELECT NOMBRE_TAREA FROM " & _
                                      strBOName & " WHERE ((ID_EVALUACION1 = " & idEvaluacion & " AND ID_EVALUACION2 = " & _
                                      idEva & ") " & _
                                      "or (ID_EVALUACION1 = " & _
                                      idEva & " AND ID_EVALUACION2 = " & idEvaluacion & "))" & _
                                          " AND NOMBRE_TAREA = '" & NomTarea1 & "' AND PORCENTAJE >= 0.8 ")

            If (resultado_copia1 <> "") Then

                ' The teacher's own answer always comes from PD_T<Tarea> for the session
                ' evaluation; the partner's comes from the _ANT_VIEW variant when Periodo is
                ' "2016". Example: Tarea "3" with NomTarea1 "T3_CARACT_ALUMNOS" reads that column
                ' from PD_T3.
                strSQL = "SELECT " & NomTarea1 & " FROM PD_T" & Tarea
                strSQL = strSQL & " WHERE ID_EVALUACION = " & idEvaluacion
                DatoTarea1 = oBoset.ExecuteScalar(strSQL).ToString

                If (Periodo = "2016") Then
                    strSQL = "SELECT " & NomTarea1 & " FROM PD_T" & Tarea & "_ANT_VIEW"
                    strSQL = strSQL & " WHERE ID_EVALUACION = " & idEva
                Else
                    strSQL = "SELECT " & NomTarea1 & " FROM PD_T" & Tarea
                    strSQL = strSQL & " WHERE ID_EVALUACION = " & idEva
                End If
                resultado_Nota1 = oBoset.ExecuteScalar(strSQL).ToString

            End If


            ' Tarea is text; comparing it with 2 or 3 converts it to a number, which the TryParse
            ' check allows. A value such as "02" passes here but matches none of the text cases in
            ' the Select below.
            If (Tarea = 2 Or Tarea = 3) Then
                resultado_copia2 = oBoset.ExecuteScalar("SELECT NOMBRE_TAREA FROM " & _
                        strBOName & " WHERE ((ID_EVALUACION1 = " & idEvaluacion & " AND ID_EVALUACION2 = " & _
                        idEva & ")  " & _
                                "or (ID_EVALUACION1 = " & _
                        idEva & " AND ID_EVALUACION2 = " & idEvaluacion & "))" & _
                    " AND NOMBRE_TAREA ='" & NomTarea2 & "'  AND PORCENTAJE >= 0.8 ")

                If (resultado_copia2 <> "") Then

                    strSQL = "SELECT " + NomTarea2 + " FROM PD_T" + Tarea
                    strSQL = strSQL + " WHERE ID_EVALUACION = '" & idEvaluacion & "'"
                    DatoTarea2 = oBoset.ExecuteScalar(strSQL).ToString
                    If (Periodo = "2016") Then
                        strSQL = "SELECT " & NomTarea2 & " FROM PD_T" & Tarea & "_ANT_VIEW"
                        strSQL = strSQL & " WHERE ID_EVALUACION = '" & idEva & "'"
                    Else
                        strSQL = "SELECT " & NomTarea2 & " FROM PD_T" & Tarea
                        strSQL = strSQL & " WHERE ID_EVALUACION = '" & idEva & "'"
                    End If
                    resultado_Nota2 = oBoset.ExecuteScalar(strSQL).ToString

                End If
            End If


            ' Cases match Tarea as text. Any other value leaves html holding only the teacher
            ' block, with no partner section.
            Select Case Tarea

                Case "2"
                    'PREGUNTAS A MOSTRAR
                    ' B1, B2

                    'Tarea 2

                    html = html & "<br/>" & "<table class='ResultadosTabla' style='width:100%'>"
                    html = html & "<tr style='height:40px'> <td> <b> TAREA 2 - EVALUACIÓN </b> </td> </tr>"
                    html = html & "</table> "

                    'B.1
                    If (resultado_copia1 <> "") Then
                        html = html & "<table class='ResultadosTabla' style='width:100%'>"
                        html = html & "<tr> <td class='ResultadoDetalle'> <b>B.1 ¿Cuál fue el... </b> </td> </tr>"
                        ' Div ids are the field name plus 1 for the teacher's copy and plus 2 for
                        ' the partner's, such as T2_APDJE_LOGRADO1 and T2_APDJE_LOGRADO2. These
                        ' match the reply keys __T2C1_1 and __T2C2_1.
                        html = html & "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 1 & "' style='align-self: center; height: 100px; overflow-y: scroll; border-radius: 6px'>"
                        html = html & "</div></td> </tr>"
                        html = html & "</table> " & "</br>"

                    End If

                    'B.2
                    If (resultado_copia2 <> "") Then
                        html = html & "<table class='ResultadosTabla' style='width:100%'>"
                        html = html & "<tr> <td class='ResultadoDetalle'> <b> B.2 ¿Cuál fue el...</b> </td> </tr>"
                        html = html & "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea2 & 1 & "' style='align-self: center; height: 100px; overflow-y: scroll; border-radius: 6px'>"
                        html = html & "</div></td> </tr>"
                        html = html & "</table>"
                    End If

                    ' The partner block sits between two matching question sets: teacher answers,
                    ' then partner heading, then partner answers.
                    DatosDocente2(html, idEva, Tarea, Periodo, oBoset)

                    html = html & "<br/>" & "<table class='ResultadosTabla' style='width:100%'>"
                    html = html & "<tr style='height:40px'> <td> <b> TAREA 2 - EVALUACIÓN </b> </td> </tr>"
                    html = html & "</table> "

                    'B.1
                    If (resultado_copia1 <> "") Then
                        html = html & "<table class='ResultadosTabla' style='width:100%'>"
                        html = html & "<tr> <td class='ResultadoDetalle'> <b>B.1 ¿Cuál fue el... </b> </td> </tr>"
                        html = html & "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 2 & "' style='align-self: center; height: 100px; overflow-y: scroll; border-radius: 6px'>"
                        html = html & "</div></td> </tr>"
                        html = html & "</table> " & "</br>"

                    End If

                    'B.2
                    If (resultado_copia2 <> "") Then
                        html = html & "<table class='ResultadosTabla' style='width:100%'>"
                        html = html & "<tr> <td class='ResultadoDetalle'> <b> B.2 ¿Cuál fue el...</b> </td> </tr>"
                        html = html & "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea2 & 2 & "' style='align-self: center; height: 100px; overflow-y: scroll; border-radius: 6px'>"
                        html = html & "</div></td> </tr>"
                        html = html & "</table>"
                    End If

                Case "3"

                    html = html & "<br/>" & "<table class='ResultadosTabla' style='width:100%'>"
                    html = html & "<tr style='height:40px'> <td> <b> TAREA 3 - REFLEXIÓN </b> </td> </tr>"
                    html = html & "</table>"

                    'A1, A2, B1, B2

                    ' A.1
                    If (resultado_copia1 <> "") Then
                        html = html & "<table class='ResultadosTabla' style='width:100%'>"
                        html = html & "<tr> <td class='ResultadoDetalle'> <b> A.1 ¿Cómo...?</br> A.2 Escoja dos de las...</b> </td> <tr>"
                        html = html & "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 1 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"
                        html = html & "</td> </tr>"
                        html = html & "</table></br>"
                    End If

                    'B.1 y B.2
                    If (resultado_copia2 <> "") Then
                        html = html & "<table class='ResultadosTabla' style='width:100%'>"
                        html = html & "<tr> <td class='ResultadoDetalle'> <b> B.1 Describa alguna...</br> B.2 Describa las...</b> </td> <tr>"
                        html = html & "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea2 & 1 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"
                        html = html & "</td> </tr>"
                        html = html & "</table><br/>"
                    End If

                    DatosDocente2(html, idEva, Tarea, Periodo, oBoset)

                    html = html & "<br/>" & "<table class='ResultadosTabla' style='width:100%'>"
                    html = html & "<tr style='height:40px'> <td> <b> TAREA 3 - REFLEXIÓN </b> </td> </tr>"
                    html = html & "</table>"

                    ' A.1
                    If (resultado_copia1 <> "") Then
                        html = html & "<table class='ResultadosTabla' style='width:100%'>"
                        html = html & "<tr> <td class='ResultadoDetalle'> <b> A.1 ¿Cómo...?</br> A.2 Escoja dos de las...</b> </td> <tr>"
                        html = html & "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 2 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"
                        html = html & "</td> </tr>"
                        html = html & "</table></br>"
                    End If

                    'B.1 y B.2
                    If (resultado_copia2 <> "") Then
                        html = html & "<table class='ResultadosTabla' style='width:100%'>"
                        html = html & "<tr> <td class='ResultadoDetalle'> <b> B.1 Describa alguna...</br> B.2 Describa las...</b> </td> <tr>"
                        html = html & "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea2 & 2 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"
                        html = html & "</td> </tr>"
                        html = html & "</table>"
                    End If

                ' Task 5 renders only the first field, since no second lookup was made for it.
                Case "5"
                    html = html & "<br/>" & "<table class='ResultadosTabla' style='width:100%'>"
                    html = html & "<tr style='height:40px'> <td> <b> TAREA 5 - TRABAJO COLABORATIVO PARA EL APRENDIZAJE DOCENTE </b> </td> </tr>"
                    html = html & "</table>"

                    'DECLARAR PREGUNTAS.
                    If (resultado_copia1 <> "") Then
                        html = html & "<table class='ResultadosTabla' style='width:100%'>"
                        html = html & "<tr> <td class='ResultadoDetalle'> <b> ¿Qué balance hace de...? </b> </td> </tr>"
                        html = html & "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 1 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"
                        html = html & "</td> </tr>"
                        html = html & "</table> " & "</br>"

                    End If

                    DatosDocente2(html, idEva, Tarea, Periodo, oBoset)

                    html = html & "<br/>" & "<table class='ResultadosTabla' style='width:100%'>"
                    html = html & "<tr style='height:40px'> <td> <b> TAREA 5 - TRABAJO COLABORATIVO PARA EL APRENDIZAJE DOCENTE </b> </td> </tr>"
                    html = html & "</table>"

                    'DECLARAR PREGUNTAS.
                    If (resultado_copia1 <> "") Then
                        html = html & "<table class='ResultadosTabla' style='width:100%'>"
                        html = html & "<tr> <td class='ResultadoDetalle'> <b> ¿Qué balance hace de...? </b> </td> </tr>"
                        html = html & "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 2 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"
                        html = html & "</td> </tr>"
                        html = html & "</table> " & "</br>"

                    End If

            End Select

            ' The finished HTML is also kept in session under COPIAHTML, replacing any earlier
            ' comparison.
            HttpContext.Current.Session("COPIAHTML") = html

            ' strError is never assigned after initialisation, so a successful call always carries an
            ' empty __error.
            output = "{""d"":{""__error"":" & Utilities.Serialize(strError, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
            output = output & """__body"":" & Utilities.Serialize(html, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","

            ' Key names are built from Tarea: C1 holds the session teacher's text and C2 the
            ' partner's, with suffix _1 for the first field and _2 for the second. Example: Tarea
            ' 3 yields __T3C1_1, __T3C2_1, __T3C1_2 and __T3C2_2.
            output = output & """__T" & Tarea & "C1_1"":" & Utilities.Serialize(DatoTarea1, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
            output = output & """__T" & Tarea & "C2_1"":" & Utilities.Serialize(resultado_Nota1, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","

            If Tarea = 2 Or Tarea = 3 Then
                output = output & """__T" & Tarea & "C1_2"":" & Utilities.Serialize(DatoTarea2, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
                output = output & """__T" & Tarea & "C2_2"":" & Utilities.Serialize(resultado_Nota2, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
            End If

            ' Both names are returned even for task 5, where the grid link passes an empty second
            ' name.
            output = output & """__NOMBRE_TAREA1"":" & Utilities.Serialize(NomTarea1, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
            output = output & """__NOMBRE_TAREA2"":" & Utilities.Serialize(NomTarea2, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As System.Exception
            output = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

        End Try

        Return output

    End Function


    ''' <summary>
    ''' Builds the comparison report as a Word document from a template, with one table row per
    ''' cached grid row. It moves the filled file to its final .docx name and then polls for the
    ''' matching PDF. On success it returns the PDF file name in __NombreServidor and sets
    ''' ID_ESTADO_INFORME_COPIA to 3; on timeout it returns an error and leaves the state as it was.
    ''' </summary>
    <WebMethod()>
    Public Shared Function descargaPDFCOPIA() As String

        Const KEY_OBJ As Integer = 298
        Const strSPName As String = "PD_ESTADO_AVANCE"


        Dim wordDoc As WordprocessingDocument
        Dim strReturn As String
        Dim strResultado As String
        Dim BOSession As BOSession
        Dim oBoset As BOSET
        Dim strSQL As String

        Dim idEvaluacion As Integer
        Dim AnoPeriodo As Object
        Dim strError As String

        strSQL = String.Empty
        strReturn = String.Empty
        wordDoc = Nothing
        Dim grilla As DataTable = CType(HttpContext.Current.Session("grilla"), DataTable)
        strResultado = String.Empty
        AnoPeriodo = HttpContext.Current.Session("AnoPeriodo")
        strError = ""

        ' The setting must end with a path separator, since file names and temp\ are appended to
        ' it directly.
        Dim stPath_PublicTemp As String = ConfigurationManager.AppSettings("pathDescargarPDFCOPIA")
        Dim copyWorkInformeCopia As String
        Dim namePDF As String
        Dim nameDocx As String
        Dim respPlantilla As String


        Dim iEspera As Integer

        ' namePDF has no time part, so repeated requests by the same teacher in one period target
        ' the same PDF name. nameDocx adds an HHmmss prefix, such as
        ' 093015_<AnoPeriodo>_<Rut_Docente>_InformeComparativo.
        namePDF = AnoPeriodo & "_" & HttpContext.Current.Session("Rut_Docente") & "_InformeComparativo"
        nameDocx = Now.ToString("HHmmss") & "_" & AnoPeriodo & "_" & HttpContext.Current.Session("Rut_Docente") & "_InformeComparativo"
        ' The template copy is edited under temp\ inside the public folder; only the later move
        ' puts a .docx at the top level of that folder.
        copyWorkInformeCopia = stPath_PublicTemp & "temp\" & namePDF & ".docx"

        Try

            If HttpContext.Current.Session(KEY_OBJ & "_Boset") Is Nothing Then
                HttpContext.Current.Session(KEY_OBJ & "_Boset") = CType(HttpContext.Current.Session("MySession"), BOSession).GetBoset(KEY_OBJ, True)
                CType(HttpContext.Current.Session(KEY_OBJ & "_Boset"), BOSET).ApplyFilter = True
            Else
                CType(HttpContext.Current.Session(KEY_OBJ & "_Boset"), BOSET).SelectedIDs.Clear()
            End If

            idEvaluacion = CInt(HttpContext.Current.Session("IdEvaluacion"))

            BOSession = CType(HttpContext.Current.Session("MySession"), BOSession)
            oBoset = CType(HttpContext.Current.Session(KEY_OBJ & "_Boset"), BOSET)

            Dim rowCount As Integer

            ' grilla comes from the cache filled by showInformeCopia. If that never ran, this line
            ' throws and the Catch returns the message.
            rowCount = grilla.Rows.Count

            ' Template path is the stPath_Plantilla setting followed directly by
            ' stNombre_InformeCopia.
            respPlantilla = ConfigurationManager.AppSettings("stPath_Plantilla") & ConfigurationManager.AppSettings("stNombre_InformeCopia")

            'buscar si la copia del informe en el temp aun existe, por problemas de permisos no se puede borrar el archivo del temp
            Dim existInformeCopia As Boolean = System.IO.File.Exists(stPath_PublicTemp & namePDF & ".pdf")
            ' An earlier PDF must be removed first, because the wait loop below treats any
            ' existing PDF with this name as finished output.
            If (existInformeCopia) Then
                System.IO.File.Delete(stPath_PublicTemp & namePDF & ".pdf")
            End If

            ' Overwrite is on, so a working copy left by an earlier request is replaced.
            File.Copy(respPlantilla, copyWorkInformeCopia, True)

            wordDoc = WordprocessingDocument.Open(copyWorkInformeCopia, True)
            ' The body is cloned, emptied and later refilled from an edited clone, so all edits
            ' happen on elements outside the document.
            Dim bodyOrig = CType(wordDoc.MainDocumentPart.Document.Body.CloneNode(True), Body)
            wordDoc.MainDocumentPart.Document.Body.RemoveAllChildren()

            Dim bodyDestino As Body = wordDoc.MainDocumentPart.Document.Body
            ' The template must contain exactly one content control tagged listaDocentes, with
            ' exactly one table inside it. Otherwise SingleOrDefault yields Nothing or Single
            ' throws, and the Catch reports the error.
            Dim bodyDocent As Body = CType(bodyOrig.CloneNode(True), Body)

            'Get a reference to the Table Element.
            Dim CopiaInformeTable As Table = bodyDocent.Descendants(Of SdtBlock).Where( _
                Function(r) r.SdtProperties.GetFirstChild(Of Tag)().Val = "listaDocentes").SingleOrDefault().Descendants(Of Table)().Single()


            'OPTENCION DE LA ULTIMA LINEA
            Dim row_docente As TableRow = Nothing

            ' The empty loop leaves row_docente on the table's last row, which becomes the row
            ' model. A table with no rows leaves it Nothing, and the clone below throws.
            For Each row_docente In CopiaInformeTable.Elements(Of TableRow)()

            Next

            Dim rowDocenteModel As TableRow = CType(row_docente.CloneNode(True), TableRow)
            ' The model row is removed, so the output holds the template's other rows plus one
            ' filled row per grid row, in grid order.
            row_docente.Remove()

            For i As Integer = 0 To rowCount - 1

                'Clonando la fila
                Dim rowDocente As TableRow = CType(rowDocenteModel.CloneNode(True), TableRow)

                'Iterando las celdas
                For Each txt As Text In rowDocente.Descendants(Of Text)()
                    ' Placeholders are replaced one Text element at a time. Each slx_ token must
                    ' therefore sit whole inside one text run of the template; a token split
                    ' across runs stays as typed.
                    If (txt.Text.Contains("slx_nombre")) Then
                        txt.Text = txt.Text.Replace("slx_nombre", grilla.Rows(i)("DOCENTE").ToString)
                    End If
                    If (txt.Text.Contains("slx_periodo")) Then
                        txt.Text = txt.Text.Replace("slx_periodo", grilla.Rows(i)("PERIODO").ToString)
                    End If
                    If (txt.Text.Contains("slx_T1")) Then
                        txt.Text = txt.Text.Replace("slx_T1", grilla.Rows(i)("T1").ToString)
                    End If
                    If (txt.Text.Contains("slx_T2")) Then
                        txt.Text = txt.Text.Replace("slx_T2", grilla.Rows(i)("T2").ToString)
                    End If

                    If (txt.Text.Contains("slx_T3")) Then
                        txt.Text = txt.Text.Replace("slx_T3", grilla.Rows(i)("T3").ToString)
                    End If

                    If (txt.Text.Contains("slx_T4")) Then
                        txt.Text = txt.Text.Replace("slx_T4", grilla.Rows(i)("T4").ToString)
                    End If

                    If (txt.Text.Contains("slx_T5")) Then
                        txt.Text = txt.Text.Replace("slx_T5", grilla.Rows(i)("T5").ToString)
                    End If

                Next

                'Se anexa nueva fila con valores.
                CopiaInformeTable.AppendChild(rowDocente)
            Next

            ' Each child is cloned because an Open XML element that still belongs to bodyDocent
            ' cannot be appended to another parent.
            For Each itemDocente In bodyDocent.ChildElements
                Dim element As Object = itemDocente.CloneNode(True)
                bodyDestino.Append(element)
            Next

            ' The document is closed before the move, so the file already holds the filled table
            ' when it appears under its final name.
            wordDoc.Close()
            wordDoc.Dispose()
            wordDoc = Nothing

            'Cambio de nombre para que parta el proceso de conversion a pdf
            If File.Exists(copyWorkInformeCopia) Then
                File.Move(copyWorkInformeCopia, stPath_PublicTemp & nameDocx & ".docx")
            End If

            ' Polls up to ten times at two-second intervals, about 20 seconds in all. If the PDF
            ' never appears, the loop ends with iEspera at 11, which the check below uses to tell
            ' a timeout from an early exit.
            For iEspera = 1 To 10
                If File.Exists(stPath_PublicTemp & namePDF & ".pdf") Then
                    Exit For
                End If
                System.Threading.Thread.Sleep(2000)
            Next

            ' On timeout the state update is skipped, and __NombreServidor is returned empty
            ' alongside the message.
            If (iEspera > 10) Then
                cLog.WriteMessage("servicio que convierte a pdf tardo demasiado: " & HttpContext.Current.Session("Rut_Docente"))
                strError = "Servicio no disponible, intente nuevamente."
            Else
                ' Only the file name is returned, without the folder.
                strResultado = namePDF & ".pdf"
            End If

            'actualizar estado avance a de INFORME COPIA a GENERADO 3
            strSQL = " UPDATE A "
            strSQL = strSQL & " SET A.ID_ESTADO_INFORME_COPIA = 3 "
            strSQL = strSQL & " FROM PD_ESTADO_AVANCE A "
            strSQL = strSQL & " WHERE A.ID_EVALUACION = " & idEvaluacion

            ' Only a PDF that was found moves the state to 3; opening the grid again through
            ' showInformeCopia sets it back to 2.
            If strError = "" Then oBoset.ExecuteNonQuery(strSQL)

            strReturn = "{""d"":{""__error"":" & Utilities.Serialize(strError, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","

            strReturn = strReturn & """__NombreServidor"":" & Utilities.Serialize(strResultado, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            ' Releases the open package when an exception occurs between Open and the normal
            ' Close.
            If wordDoc IsNot Nothing Then wordDoc.Dispose()
            strReturn = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return strReturn

    End Function

    ''' <summary>
    ''' Returns a fixed warning block in __body saying the teacher's level, subject or school was
    ''' changed. The sentence about who made the change is chosen by dependency: PS or AD get one
    ''' wording and every other value gets the other, the same split cargar_banner uses.
    ''' </summary>
    <WebMethod()>
    Public Shared Function msjeAtencion() As String

        Dim strReturn As String = String.Empty
        Dim basediv As String = String.Empty
        Dim strDependencia As String = String.Empty

        Try

            strDependencia = HttpContext.Current.Session("Dependencia")

            basediv = basediv & "<table style='width: 100%' cellpadding='0' cellspacing='0' border='0'>"
            basediv = basediv & " <tr>"

            basediv = basediv & " <td align='center' class='pdTituloBv'>¡Atención!</td>"
            basediv = basediv & " </tr>"

            basediv = basediv & " <tr>"
            basediv = basediv & " <td>"

            If strDependencia = "PS" Or strDependencia = "AD" Then

                basediv = basediv & " <p style='text-align: center'><b>De acuerdo a nuestros registros el Sostenedor o Encargado modificó el Nivel y/o Asignatura y/o establecimiento en el que se evaluará.</b></p>"

            Else

                basediv = basediv & " <p style='text-align: center'><b>De acuerdo a nuestros registros el Coordinador Comunal modificó el Nivel y/o Asignatura y/o establecimiento en el que se evaluará.</b></p>"

            End If


            basediv = basediv & " <p style='text-align: center'><b>Por favor verifique sus datos y tenga en cuenta que si su nivel fue modificado, la información de sus formularios puede haber cambiado.</b></p>"

            basediv = basediv & " </td>"
            basediv = basediv & " </tr>"

            basediv = basediv & " </table>"

            strReturn = "{""d"":{""__error"":" & Utilities.Serialize("", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
            strReturn = strReturn & """__body"":" & Utilities.Serialize(basediv, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"


        Catch ex As System.Exception
            strReturn = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

        End Try

        Return strReturn
    End Function

End Class
