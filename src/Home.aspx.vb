Imports System.Web.UI
Imports System.Configuration
Imports System.Web.Services
Imports Solex.Base.Comun
Imports Newtonsoft.Json
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing
Imports HtmlToOpenXml
Imports System.IO

Imports System.Threading

Imports System.Web
Imports Solex.Base.DataAccess

''' <summary>
''' Code-behind for the teacher's home page. Page_Load runs only on the first request and copies
''' session values into labels, hidden fields and banners for the client script. Each shared
''' WebMethod returns a hand-built JSON string shaped as {"d":{"__error":...}}, where an empty
''' __error means success. Several methods share session state: "MySession" holds the BOSession,
''' keys like "298_Boset" cache BOSET objects between calls, and "grilla" holds the comparison
''' table. showInformeCopia must run before InformeCopia or descargaPDFCOPIA, because only
''' showInformeCopia fills "grilla".
''' </summary>
Public Class Home
    Inherits System.Web.UI.Page

#Region "Load"

    ''' <summary>
    ''' Runs only when IsPostBack is false, so postbacks keep whatever the controls already hold.
    ''' Order matters here: primeraVezMod is set before cargar_aviso reads it, and dependencia is
    ''' set before cargar_banner reads it. If either assignment moves below its reader, that method
    ''' sees an empty field.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim Contenido As String = String.Empty

        'SE COMPRUEBA QUE NO SEA POSTBACK PARA DISTINGUIR LA PRIMERA VEZ EN CARGAR LA PAGINA.
        If Not Page.IsPostBack Then

            'SE DESPLAGAN EN EL NAVEGADOR EL NOMBRE DEL DOCENTE Y TAREA ASIGNADA
            label_bienvenido.InnerText = "Bienvenido/a " & Session("Nombre_Docente")
            ' The label reads "Subsector - Nivel", while DatosDocente1 builds the opposite order,
            ' "Nivel - Subsector", for the comparison report.
            label_evidencia.InnerText = Session("Subsector") & " - " & Session("Nivel")
            ' Both first-login flags go to hidden fields so the client can decide what to show.
            ' The session copy of Primer_Ingreso_Mod is cleared further down only after this line
            ' has captured it.
            primeraVez.Value = Session("Primer_Ingreso")
            primeraVezMod.Value = Session("Primer_Ingreso_Mod")

            ' Must precede the cargar_banner calls, because they pick the banner dependency group
            ' from this hidden field and not from the session.
            dependencia.Value = Session("Dependencia")

            'Se cargan los banner
            cargar_banner(2)
            ' Banners 2 and 3 are filtered by dependency group inside cargar_banner.
            cargar_banner(3)
            ' Banner 4 is queried with no dependency filter, so every dependency sees the same
            ' content.
            cargar_banner(4)
            ' Server-side file name of the portfolio manual, built from the level code and the
            ' period, for example "Man_" + CodNivel + "_" + AnoPeriodo. The matching _Cli field
            ' below holds the name offered to the user.
            manual_PF_Serv.Value = "Man_" & Session("CodNivel") & "_" & Session("AnoPeriodo")
            ' Spaces in the level name become underscores before ReplaceCharFreak runs. For
            ' example, a Nivel of "Primer Ciclo" becomes "Manual_Primer_Ciclo" before that call.
            manual_PF_Cli.Value = "Manual_" & Replace(Session("Nivel"), " ", "_").ReplaceCharFreak
            ' Self-evaluation manual: the server name depends only on the period, and the client
            ' name is fixed.
            manual_AE_Serv.Value = "Man_AE_" & Session("AnoPeriodo")
            manual_AE_Cli.Value = "Manual_Autoevaluacion"
            ' Curricular objectives follow the same server/client naming pair as the portfolio
            ' manual: level code plus period on the server, underscored level name for the client.
            Obj_curr_Serv.Value = "Obj_" & Session("CodNivel") & "_" & Session("AnoPeriodo")
            Obj_curr_Cli.Value = "Obj_Curriculares_" & Replace(Session("Nivel"), " ", "_").ReplaceCharFreak

            nivel.Value = Session("CodNivel")

            Art_70.Value = Session("Art_70")
            idEvaluacion.Value = Session("IdEvaluacion")


            ' idEvaluacion.Value is a string and is converted to Integer here, at the call. The
            ' conversion therefore happens in Page_Load, outside cargar_aviso's Try block.
            cargar_aviso(idEvaluacion.Value)

            'CONTROL DE FAQ
            If Session("Primer_Ingreso_Mod") = 1 Then
                ' Only the session copy is reset; the hidden field set above still carries 1 for
                ' this page load. The database column is cleared separately by cargar_aviso just
                ' before this.
                Session("Primer_Ingreso_Mod") = 0
            End If

            ' The three display flags are copied to the client. Only the closing alert is reset
            ' afterwards, so it appears once until something sets the session value again.
            ' MostrarFormAutorizacion stays as is until SaveDataFormAutorizacion sets it to 0.
            MostrarAlertaCierrePortafolio.Value = Session("MostrarAlertaCierrePortafolio")
            MostrarFormAutorizacion.Value = Session("MostrarFormAutorizacion")
            MostarBotonFormulario.Value = Session("MostarBotonFormulario")
            Session("MostrarAlertaCierrePortafolio") = 0

            iTimeOut.Value = Session.Timeout * 999999999999999
        End If

    End Sub
    ''' <summary>
    ''' Consumes the "modified first login" flag in the database. When the hidden field holds 1,
    ''' PRIMER_INGRESO_MOD for this evaluation is set to 0, so later sessions no longer load it as
    ''' 1. It depends on Page_Load having filled primeraVezMod first.
    ''' </summary>
    Private Sub cargar_aviso(IdEval As Integer)
        Dim Cmd As SqlClient.SqlCommand
        ' The connection string comes from the appSettings key "Hostname"; the WebMethods below
        ' use the lowercase key "hostname".
        Dim cn As New SqlClient.SqlConnection(ConfigurationManager.AppSettings("Hostname"))
        Dim sql As String
        Dim results As String = String.Empty
        sql = String.Empty
        Try
            ' The field is a string compared with an integer, so VB converts it. An empty or
            ' non-numeric value throws inside the Try, and then no update runs.
            If primeraVezMod.Value = 1 Then
                sql = "update BO_EVALUACION_DOCENTE SET PRIMER_INGRESO_MOD = 0  WHERE ID_EVALUACION = " & IdEval

                Cmd = New SqlClient.SqlCommand(sql, cn) _
                    With {
                        .CommandType = CommandType.Text
                        }
                cn.Open()
                results = Cmd.ExecuteScalar()
                cn.Close()
            End If
        Catch ex As Exception

        Finally

            ' Close is called whether or not the connection was ever opened. Calling Close on a
            ' connection that is not open does not raise, so the Finally block holds for both
            ' paths.
            Cmd = Nothing
            cn.Close()
            cn = Nothing

        End Try
    End Sub

    ''Rescatar el contenido de los banners
    Private Sub cargar_banner(banner As Integer)
        ' Loads one banner's HTML from FO_BANNER into the matching banner2/3/4 control. The SQL
        ' filter is chosen by the banner number and by the dependency group read from the
        ' dependencia hidden field. On any exception the control keeps the content it already had.
        Dim Cmd As SqlClient.SqlCommand
        Dim cn As New SqlClient.SqlConnection(ConfigurationManager.AppSettings("Hostname"))
        Dim sql As String
        Dim results As String = String.Empty
        Dim depend As String
        sql = String.Empty
        depend = String.Empty
        Dim contenido As String
        contenido = String.Empty
        Try
            ' Maps the dependency to a banner group. "PS" and "AD" share "PSAD", "MUN" stays
            ' "MUN", and any other value, including empty, falls to "SLE". For example, "AD" is
            ' mapped to "PSAD".
            If (dependencia.Value = "PS") Or (dependencia.Value = "AD") Then
                depend = "PSAD"
            Else
                If (dependencia.Value = "MUN") Then
                    depend = "MUN"
                Else
                    depend = "SLE"
                End If
            End If
            ' Every banner query starts from rows with ID_PERFIL 8 that are active. The SEQ clause
            ' added below picks the slot.
            sql = "SELECT CONTENIDO FROM FO_BANNER WHERE ID_PERFIL = 8 AND ACTIVO = 1"
            If banner = 2 Then
                ' IN ('', group) matches rows meant for all dependencies (empty DEPENDENCIA) as
                ' well as rows for this group.
                sql = sql & (" AND SEQ = 2 AND DEPENDENCIA IN  ('','" & depend & "')")
            End If
            If banner = 3 Then
                sql = sql & " AND SEQ = 3 AND DEPENDENCIA IN ('','" & depend & "')"
            End If
            If banner = 4 Then
                ' Slot 4 adds no DEPENDENCIA clause, unlike slots 2 and 3.
                sql = sql & " AND SEQ = 4"
            End If

            Cmd = New SqlClient.SqlCommand(sql, cn) _
                With {
                    .CommandType = CommandType.Text
                    }
            cn.Open()
            ' ExecuteScalar returns CONTENIDO from the first returned row. With no ORDER BY, it is
            ' unspecified which row wins when a generic row and a group row both match. With no
            ' rows, results becomes Nothing. A NULL CONTENIDO converts to String with an
            ' exception, which the Catch absorbs.
            results = Cmd.ExecuteScalar()
            cn.Close()
            If banner = 2 Then
                ' InnerHtml writes the stored content as markup, so the banner rows in the
                ' database are rendered as HTML rather than as text.
                banner2.InnerHtml = results
            End If
            If banner = 3 Then
                banner3.InnerHtml = results
            End If
            If banner = 4 Then
                banner4.InnerHtml = results
            End If

        Catch ex As Exception

        Finally

            Cmd = Nothing
            cn.Close()
            cn = Nothing

        End Try
    End Sub

#End Region

#Region "Descarga archivo"
    ''' <summary>
    ''' Only checks that the file exists; it returns no file content. keypath names an appSettings
    ''' entry that holds a directory. That value is joined to nombre_servidor with no separator, so
    ''' the configured path must end with one.
    ''' </summary>
    <WebMethod()>
    Public Shared Function DescargarArchivo(keypath As String, nombre_servidor As String) As String

        Const iBosId As Integer = 263
        Const stTableName As String = "BO_OC_REC"
        Dim results As String = String.Empty
        Dim strFile As String = String.Empty

        Dim ex As Exception = Nothing
        Dim ruta As String = String.Empty

        Try
            ' A key missing from appSettings gives Nothing, and the concatenation below then
            ' leaves just nombre_servidor.
            ruta = ConfigurationManager.AppSettings(keypath)

            strFile = ruta & nombre_servidor

            If Not System.IO.File.Exists(strFile) Then
                ' A missing file yields the message in __error. The client tells the cases apart
                ' only by whether __error is empty.
                results = "{""d"":{""__error"":" & Utilities.Serialize("No existe archivo para descargar.", StringEscapeHandling.EscapeHtml) & "}}"
            Else
                results = "{""d"":{""__error"":""""}}"
            End If
        Catch ex
            results = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return results

    End Function

#End Region

#Region "Descargar Manuales"

    ''' <summary>
    ''' Reports whether the manuals can be downloaded yet. Today's date is compared with the
    ''' FECHA_HABILITACION_MANUALES parameter. Before that date, __error carries a message naming
    ''' the day and month; from that day on, __error is empty.
    ''' </summary>
    <WebMethod()>
    Public Shared Function DescargarManuales() As String

        Dim results As String = String.Empty
        Dim StrSql As String = String.Empty
        Dim Cmd As SqlClient.SqlCommand
        Dim Cn As SqlClient.SqlConnection
        Try
            ' Formatting Now as "yyyy/MM/dd" and converting it back to Date drops the time of day,
            ' so the comparison below is by calendar day only.
            Dim Fecha_Actual As Date = DateTime.Now.ToString("yyyy/MM/dd")
            Dim Fecha_Habilitacion_Manuales As Date
            Dim splitfecha() As String

            Cn = New SqlClient.SqlConnection(ConfigurationManager.AppSettings("hostname"))
            Cn.Open()

            ' Style 103 makes SQL Server read the stored text as dd/mm/yyyy.
            StrSql = "select convert(datetime, valor, 103) from bo_parametros where parametro = 'FECHA_HABILITACION_MANUALES'"

            Cmd = New SqlClient.SqlCommand(StrSql, Cn) _
            With {
                .CommandType = CommandType.Text
            }
            ' A missing parameter row or a NULL value cannot convert to Date. The exception is
            ' then returned as __error by the Catch.
            Fecha_Habilitacion_Manuales = Cmd.ExecuteScalar
            Cn.Close()
            ' Strictly less than: on the enablement day itself the download is allowed.
            If Fecha_Actual < Fecha_Habilitacion_Manuales Then
                ' "dd MMMMM" yields the two-digit day and the full month name in the server's
                ' current culture. Splitting on the space gives the day and the month, so a value
                ' formatted as "05 marzo" gives "05" and "marzo".
                splitfecha = Split(Fecha_Habilitacion_Manuales.ToString("dd MMMMM"), " ")
                results = "{""d"":{""__error"":" & Utilities.Serialize("Archivo disponible a partir del " & splitfecha(0) & " de " & splitfecha(1) & ".", StringEscapeHandling.EscapeHtml) & "}}"
            Else
                results = "{""d"":{""__error"":""""}}"
            End If

        Catch ex As Exception
            results = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        Finally
            Cmd = Nothing
            If Cn IsNot Nothing Then Cn.Close()
            Cn = Nothing
        End Try

        Return results

    End Function

#End Region

#Region "FormularioCierre"

    '   Método de guardado del formulario donde se pide la autorización para uso de datos.
    <WebMethod()>
    Public Shared Function SaveDataFormAutorizacion(autoriza As Integer) As String

        ' Saves the data-use authorization on the current evaluation through BOSET 48. The BOSET
        ' is cached in session under "48_Boset" and created from the "MySession" BOSession on
        ' first use.
        Const iBosId As Integer = 48
        Const stTableName As String = "MANT Evaluaciones"
        Dim results As String = String.Empty

        Dim bset As BOSET = Nothing


        Try

            If HttpContext.Current.Session(iBosId & "_Boset") Is Nothing Then
                HttpContext.Current.Session(iBosId & "_Boset") = CType(HttpContext.Current.Session("MySession"), BOSession).GetBoset(iBosId)

            End If
            'SE RESCATA LA TABLA DE BD DE BO_EVALUACIONES DOCENTE PARA REALIZAR LA GRABACIÓN

            bset = CType(HttpContext.Current.Session(iBosId & "_Boset"), BOSET)
            ' The cached BOSET is reused across calls and requests, so each call resets it and
            ' filters it again on the session's current IdEvaluacion before filling it.
            bset.Reset()
            bset.SearchFilter = "ID_EVALUACION = " & HttpContext.Current.Session("IdEvaluacion")
            bset.FillBoset()

            Dim fechahoy As Date
            Dim fechacierre As Date


            ' No matching evaluation returns an error message, and nothing is written.
            If bset.RowCount > 0 Then

                fechahoy = DateTime.Now.ToString("yyyy/MM/dd")
                fechacierre = CDate(bset.ExecuteScalar("select convert(datetime, valor, 103) from bo_parametros where parametro = 'CIERRE_PORTAFOLIO'"))


                ' Writes only when the new value differs from the stored one. For example, stored
                ' 1 with autoriza 1 returns success with no save, while autoriza 0 writes 0 plus
                ' the authorization and audit timestamps.
                Dim Ingreso As Integer = bset.GetOldInteger("AUTORIZA_USO_DATOS")

                If autoriza <> Ingreso Then
                    bset.SetInteger("AUTORIZA_USO_DATOS", autoriza)
                    ' FECHA_AUTORIZA_USO_DATOS and FECHA_ACTUALIZACION both come from GetDBDate,
                    ' so both dates use the same time source.
                    bset.SetDateTime("FECHA_AUTORIZA_USO_DATOS", bset.GetDBDate)
                    ' Todo registro que se guarda debe dejar una auditoría de "Actualización" 
                    bset.SetDateTime("FECHA_ACTUALIZACION", bset.GetDBDate)
                    bset.SetString("ID_USR_ACTUALIZACION", bset.BOSession.UserID)
                    ' On a failed save, the BOSET's own error text is returned. Exit Try then
                    ' skips the session update, so the form keeps showing on the next page load.
                    If Not bset.Save(, True) Then
                        results = "{""d"":{""__error"":" & Utilities.Serialize(bset.ErrorMessage, StringEscapeHandling.EscapeHtml) & "}}"
                        Exit Try
                    End If
                    ' Clearing this flag makes the next first-load of Home put 0 into the
                    ' MostrarFormAutorizacion hidden field.
                    HttpContext.Current.Session("MostrarFormAutorizacion") = 0
                    results = "{""d"":{""__error"":""""}}"
                Else
                    results = "{""d"":{""__error"":""""}}"
                End If

            Else
                results = "{""d"":{""__error"":" & Utilities.Serialize("No se encontraron registros.", StringEscapeHandling.EscapeHtml) & "}}"
            End If


        Catch ex As Exception
            results = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        Finally
            If Not bset Is Nothing Then bset = Nothing
        End Try

        Return results

    End Function

    '   Método que se encarga de mostrar la información de la persona 
    '   a la cual se le solicita la autorización para el uso de los datos.
    <WebMethod()>
    Public Shared Function showFormAutorizacion() As String
        ' Builds the data the authorization form shows: the teacher's name, the formatted RUT, the
        ' stored authorization mark, and a day/month pair. That pair is today's date when nothing
        ' has been authorized yet, or the stored authorization date otherwise.
        Dim autorizacion As Integer
        Dim fechaAuto As Date
        Dim porFecha() As String
        Dim porFechaNow() As String


        Dim Cn As SqlClient.SqlConnection
        Dim Cmd As SqlClient.SqlCommand
        Dim Dr As SqlClient.SqlDataReader
        Dim rut As Integer
        Dim dv As String
        Dim rutDV As String

        Dim retorno As String = String.Empty

        Try
            Dim sql As String = String.Empty

            Cn = New SqlClient.SqlConnection(ConfigurationManager.AppSettings("hostname"))
            Cn.Open()

            'SE RESCATA LA TABLA DE BD DE BO_EVALUACIONES DOCENTE PARA REALIZAR LA GRABACIÓN
            sql = "select AUTORIZA_USO_DATOS, isnull(FECHA_AUTORIZA_USO_DATOS,0) AS FECHA from BO_EVALUACION_DOCENTE where ID_PERIODO = " & HttpContext.Current.Session("idPeriodo") & " and ID_EVALUACION = " & HttpContext.Current.Session("IdEvaluacion")
            Cmd = New SqlClient.SqlCommand(sql, Cn) _
            With {
                .CommandType = CommandType.Text
            }
            ' isnull(...,0) turns a missing authorization date into SQL Server's base date, so
            ' FECHA always converts to Date here. AUTORIZA_USO_DATOS itself is read without that
            ' guard.
            Dr = Cmd.ExecuteReader()
            ' If no row matches the period and evaluation, autorizacion stays 0 and fechaAuto
            ' keeps its default. The 0 branch below then shows today's date, so the default is
            ' never displayed.
            If Dr.Read Then
                autorizacion = Dr("AUTORIZA_USO_DATOS")
                fechaAuto = Dr("FECHA")
            End If
            ' cerrar los manejadores
            Dr.Close()
            Cn.Close()
            'TOMAR LA FECHA ACTUAL RESCATADA DE LA MÁQUINA DONDE ESTÁ EL SERVIDOR
            ' - Se obtienen los días y meses, usando un array
            Dim fechoy As Date = DateTime.Now.ToString("yyyy/MM/dd")
            ' Both dates are split into day and full month name in the server culture, the same
            ' way as DescargarManuales.
            porFechaNow = Split(fechoy.ToString("dd MMMMM"), " ")
            porFecha = Split(fechaAuto.ToString("dd MMMMM"), " ")

            ' Se completa la información a mostrar 
            rut = HttpContext.Current.Session("RUT_DOCENTE")
            dv = HttpContext.Current.Session("Rut_DV")
            ' "{0:N0}" groups digits with the current culture's thousands separator before the
            ' check digit is appended. For example, 1234567 with dv "K" gives "1.234.567-K" under
            ' a Spanish culture.
            rutDV = String.Format("{0:N0}", rut) & "-" & dv

            retorno = "{""d"":{""__error"":"""","

            retorno += """__Nombre"":" & Utilities.Serialize(HttpContext.Current.Session("Nombre_Docente"), StringEscapeHandling.EscapeHtml) & ","
            retorno += """__Rut"":" & Utilities.Serialize(rutDV, StringEscapeHandling.EscapeHtml) & ","
            retorno += """__Marca"":" & Utilities.Serialize(autorizacion, StringEscapeHandling.EscapeHtml) & ","
            ' A mark of 0 means not yet authorized, so today's date is shown as the date the form
            ' would record.
            If autorizacion = 0 Then
                retorno += """__Fecha"":" & Utilities.Serialize(porFechaNow(0), StringEscapeHandling.EscapeHtml) & ","
                ' No trailing comma here, because __Mes is the last property before the closing
                ' braces added after the If.
                retorno += """__Mes"":" & Utilities.Serialize(porFechaNow(1), StringEscapeHandling.EscapeHtml) & ""
            Else
                retorno += """__Fecha"":" & Utilities.Serialize(porFecha(0), StringEscapeHandling.EscapeHtml) & ","
                retorno += """__Mes"":" & Utilities.Serialize(porFecha(1), StringEscapeHandling.EscapeHtml) & ""
            End If
            retorno += "}}"

        Catch ex As Exception
            retorno = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        Finally
            Cmd = Nothing
            If Cn IsNot Nothing Then Cn.Close()
            Cn = Nothing
            Dr = Nothing
        End Try

        Return retorno
    End Function


#End Region

#Region "Formulario INFORME DE COMPARACION LOCAL"

    ''' <summary>
    ''' Server-side data source for a DataTables grid that lists colleagues whose evidence matched
    ''' the current teacher's. The response uses the sEcho, iTotalRecords, iTotalDisplayRecords and
    ''' aaData fields, plus the usual "d" error object. All rows are returned at once, so both
    ''' totals equal the row count.
    ''' </summary>
    <WebMethod>
    Public Shared Function showInformeCopia(gridParams As NameValue()) As String

        Const iBosId As Integer = 298

        Dim iDisplayLength As Integer = NameValueExtensionMethods.Form(gridParams, "iDisplayLength")
        Dim iDisplayStart As Integer = NameValueExtensionMethods.Form(gridParams, "iDisplayStart")
        Dim stSortDir As String = NameValueExtensionMethods.Form(gridParams, "sSortDir_0").ToString()
        ' These four lists are comma-separated and aligned by position: column name, format
        ' string, maximum length and alignment. Each of the last three must have at least as many
        ' entries as LISTA_CAMPOS_SELECT, or the index lookup throws and the error JSON is
        ' returned.
        Dim LISTA_CAMPOS_SELECT As String = NameValueExtensionMethods.Form(gridParams, "LISTA_CAMPOS_SELECT").ToString()
        Dim LISTA_CAMPOS_FORMATOS As String = NameValueExtensionMethods.Form(gridParams, "LISTA_CAMPOS_FORMATOS").ToString()
        Dim LISTA_CAMPOS_LARGOS As String = NameValueExtensionMethods.Form(gridParams, "LISTA_CAMPOS_LARGOS").ToString()
        Dim LISTA_CAMPOS_ALINEACION As String = NameValueExtensionMethods.Form(gridParams, "LISTA_CAMPOS_ALINEACION").ToString()
        Dim stRefrescarBoset As String = NameValueExtensionMethods.Form(gridParams, "stRefrescarBoset").ToString()
        Dim stLinkColumn As String = NameValueExtensionMethods.Form(gridParams, "iLinkColum").ToString()
        Dim bOnlySelectedIds As Boolean = NameValueExtensionMethods.Form(gridParams, "bOnlySelectedIds")
        Dim stPreFilter As String = NameValueExtensionMethods.Form(gridParams, "stPreFilter")
        Const stTableName As String = "PD_ESTADO_AVANCE"
        Dim stJson As String = String.Empty
        Dim stResponse As String


        Try

            Dim Da As New SqlClient.SqlDataAdapter
            Dim Cmd As SqlClient.SqlCommand
            Dim Dt As New DataTable
            Dim dr As DataRow

            Dim Cn As New SqlClient.SqlConnection(ConfigurationManager.AppSettings("hostname"))
            Dim iCount As Integer


            ' inicializar Datatable( tb : tabla de datos ) nbset ( bs : es el boset)
            Dim nbSet As Solex.Base.DataAccess.BOSET
            ' BOSET 298 is built once per session with ApplyFilter on; later calls only clear its
            ' selected IDs. descargaPDFCOPIA uses the same cache key and handles it the same way.
            If HttpContext.Current.Session(iBosId.ToString & "_Boset") Is Nothing Then
                HttpContext.Current.Session(iBosId.ToString & "_Boset") = CType(HttpContext.Current.Session("MySession"), Solex.Base.DataAccess.BOSession).GetBoset(iBosId, True)
                CType(HttpContext.Current.Session(iBosId.ToString & "_Boset"), Solex.Base.DataAccess.BOSET).ApplyFilter = True  ' aplicar el BO_ROLES.SearchFilter en la consulta del BOSET
            Else
                CType(HttpContext.Current.Session(iBosId.ToString & "_Boset"), Solex.Base.DataAccess.BOSET).SelectedIDs.Clear()
            End If

            Dim IdEva As Integer = HttpContext.Current.Session("IdEvaluacion")
            Dim myBoSession As Solex.Base.DataAccess.BOSession
            myBoSession = CType(HttpContext.Current.Session("MySession"), Solex.Base.DataAccess.BOSession)
            nbSet = CType(HttpContext.Current.Session(iBosId.ToString & "_Boset"), Solex.Base.DataAccess.BOSET)

            'PONER EN ESTADO 2 
            Dim sSql3 As String


            ' Every call marks the current evaluation's report state as 2 before the grid is read.
            ' descargaPDFCOPIA later moves it to 3, but only after a successful PDF.
            sSql3 = "UPDATE A SET A.ID_ESTADO_INFORME_COPIA = 2 "
            sSql3 += " FROM PD_ESTADO_AVANCE A "
            sSql3 += " WHERE A.ID_EVALUACION = " & IdEva

            nbSet.ExecuteNonQuery(sSql3)

            'SE RESCATA LOS ID DE LOS DOCENTES E INFORMES QUE SI COMPLETAN A O B ESE 80%
            If HttpContext.Current.Session("grilla") Is Nothing Then
                ' The query runs only while "grilla" is empty. After that, every call in the
                ' session, as well as InformeCopia and descargaPDFCOPIA, works from the cached
                ' DataTable, so new detection rows appear only in a new session.
                Cn.Open()
                ' Primero poblamos nuestro DataTable
                Dt.Clear()
                Cmd = New SqlClient.SqlCommand(sqlCopiaInforme(), Cn)
                Da.SelectCommand = Cmd
                Da.Fill(Dt)
                Cn.Close()
                HttpContext.Current.Session("grilla") = Dt
            Else
                Dt = CType(HttpContext.Current.Session("grilla"), DataTable)

            End If

            ' Se genera el Json para que pueda ser transmitido al cliente
            stJson = "{"
            ' sEcho is copied back unchanged so the grid can match the response to its request.
            stJson &= String.Format("""sEcho"": {0},", NameValueExtensionMethods.Form(gridParams, "sEcho"))
            stJson &= String.Format("""iTotalRecords"": {0},", Dt.Rows.Count)
            stJson &= String.Format("""iTotalDisplayRecords"": {0},", Dt.Rows.Count)
            stJson &= """aaData"": ["
            Dim aLISTA_CAMPOS_SELECT() As String = LISTA_CAMPOS_SELECT.Split(",")
            Dim aLISTA_CAMPOS_FORMATOS() As String = LISTA_CAMPOS_FORMATOS.Split(",")
            Dim aLISTA_CAMPOS_LARGOS() As String = LISTA_CAMPOS_LARGOS.Split(",")
            Dim aLISTA_CAMPOS_ALINEACION() As String = LISTA_CAMPOS_ALINEACION.Split(",")
            iCount = 1
            Dim bPrimero As Boolean = False
            Dim stCampoValor As String = String.Empty

            ' bPrimero puts a comma before every row except the first, which yields a valid JSON
            ' array of arrays.
            For Each dr In Dt.Rows

                If bPrimero Then stJson &= ","
                stJson &= "["
                ' The counter is 1-based and each lookup subtracts 1; the last column gets no
                ' trailing comma.
                For iCounter As Integer = 1 To aLISTA_CAMPOS_SELECT.Length
                    Dim iIndex As Integer = iCounter - 1

                    Dim objCampoValor
                    objCampoValor = dr(aLISTA_CAMPOS_SELECT(iCounter - 1))
                    Dim stCampoFormato As String = aLISTA_CAMPOS_FORMATOS(iIndex)
                    ' AGREGAN FORMATO, CORTAN TEXTO Y PERMITEN HACER LINKS EN LAS CELDAS
                    If stCampoFormato <> "" Then
                        ' A non-empty format string goes through String.Format, for example
                        ' "{0:N0}" on 1500 gives "1,500" under an English culture. Otherwise
                        ' ToString is used, which gives "" for DBNull.
                        stCampoValor = String.Format(stCampoFormato, objCampoValor)
                    Else
                        stCampoValor = objCampoValor.ToString
                    End If
                    ' Cuts text longer than the configured length and appends " ...". With length
                    ' 5, "abcdefgh" becomes "abcde ...".
                    If aLISTA_CAMPOS_LARGOS(iCounter - 1) <> "" AndAlso stCampoValor.Length > CInt(aLISTA_CAMPOS_LARGOS(iCounter - 1)) Then
                        stCampoValor = stCampoValor.Substring(0, CInt(aLISTA_CAMPOS_LARGOS(iCounter - 1))) & " ..."
                    End If

                    'VERIFICO SI SE ESTARIAN COPIANDO CON ALGUNO DE LOS INFORMES
                    If aLISTA_CAMPOS_SELECT(iCounter - 1) = "T2" Then
                        If (dr(aLISTA_CAMPOS_SELECT(iCounter - 1))) = "Ver" Then
                            ' Task 2 passes two answer fields and an empty third one.
                            stCampoValor = "<a href='javascript:mostrar_copia(""" & dr("ID_EVALUACION") & """,2,""T2_ANALISIS_RESULT"", ""T2_DESAF_ESTRATEG"",""""," & """" & dr("PERIODO") & """)'>" & objCampoValor.ToString & "</a>"
                        Else
                            stCampoValor = objCampoValor.ToString
                        End If
                    Else
                        If aLISTA_CAMPOS_SELECT(iCounter - 1) = "T3" Then
                            If (dr(aLISTA_CAMPOS_SELECT(iCounter - 1))) = "Ver" Then
                                ' Task 3 passes all three answer fields.
                                stCampoValor = "<a href='javascript:mostrar_copia(""" & dr("ID_EVALUACION") & """,3,""T3_CARACT_ALUMNOS"",""T3_DESCRIP_ERROR"",""T3_RETRO_ERROR"",""" & dr("PERIODO") & """)'>" & objCampoValor.ToString & "</a>"
                            Else
                                stCampoValor = objCampoValor.ToString
                            End If

                        Else
                            If aLISTA_CAMPOS_SELECT(iCounter - 1) = "T5" Then
                                If (dr(aLISTA_CAMPOS_SELECT(iCounter - 1))) = "Ver" Then
                                    ' Task 5 passes a single answer field and two empty ones.
                                    stCampoValor = "<a href='javascript:mostrar_copia(""" & dr("ID_EVALUACION") & """,5, ""T5_TC_BALANCE"",""""," & """""," & """" & dr("PERIODO") & """)'>" & objCampoValor.ToString & "</a>"
                                Else
                                    stCampoValor = objCampoValor.ToString
                                End If

                            End If
                        End If
                    End If


                    If aLISTA_CAMPOS_ALINEACION(iCounter - 1) <> "" Then
                        ' A non-empty alignment wraps the cell, link included, in a label with
                        ' that text-align.
                        stCampoValor = String.Format("<label style='text-align:{0}'>{1}</label>", aLISTA_CAMPOS_ALINEACION(iCounter - 1), stCampoValor)
                    End If
                    ' Each cell is written as a JSON string with HTML escape handling, so the link
                    ' and label markup travels as escaped text inside aaData.
                    stCampoValor = Utilities.Serialize(stCampoValor, StringEscapeHandling.EscapeHtml)
                    stJson &= stCampoValor
                    If iCounter < aLISTA_CAMPOS_SELECT.Length Then stJson &= ","
                Next
                stJson &= "]"
                bPrimero = True
                iCount += 1

            Next
            stJson &= "],"

            ' The DataTables fields and the "d" error object share one top-level object.
            stJson &= """d"":{""__error"":""""}"
            stJson &= "}"

            stResponse = stJson

        Catch ex As Exception
            ' Unlike the other methods, this one returns ex.ToString, so __error includes the
            ' exception type and stack trace, not just the message.
            stResponse = String.Format("{{""d"":{{""__error"":{0}}}}}", Utilities.Serialize(ex.ToString, StringEscapeHandling.EscapeHtml))
        End Try


        Return stResponse
    End Function

    ''' <summary>
    ''' Builds the grid query. It gathers colleagues paired with the session teacher in BO_DETECCION
    ''' in either position, excluding self-pairs, with PORCENTAJE of at least 0.8 and TAREA up to 6.
    ''' UNION removes duplicate (RUT, period) pairs, so a colleague matched from both sides appears
    ''' once per period. T1 and T4 are fixed to "-"; T2, T3 and T5 ask Copia_ExisteCopia about task
    ''' code groups "1,2", "3,4,5" and "6".
    ''' </summary>
    Private Shared Function sqlCopiaInforme() As String
        ' The RUT is placed in the SQL text as a bare number, so an empty session value leaves the
        ' WHERE clauses incomplete and the query fails.
        Dim Usuario As String = HttpContext.Current.Session("RUT_DOCENTE")

        Dim sql As String = "SELECT"
        sql &= " DOCENTE = D.NOMBRES +' '+ D.APELLIDO_PATERNO +' '+ D.APELLIDO_MATERNO"
        sql &= " ,A.PERIODO"
        sql &= " ,T1='-'"
        sql &= " ,T2=dbo.Copia_ExisteCopia(A.RUT, " & Usuario & ",A.PERIODO,'1,2')"
        sql &= " ,T3=dbo.Copia_ExisteCopia(A.RUT, " & Usuario & ",A.PERIODO,'3,4,5')"
        sql &= " ,T4='-'"
        sql &= " ,T5=dbo.Copia_ExisteCopia(A.RUT, " & Usuario & ",A.PERIODO,'6')"
        sql &= " ,E.ID_EVALUACION"
        sql &= " FROM ("
        sql &= "      SELECT RUT_DOCENTE2 AS RUT,PERIODO2 AS PERIODO"
        sql &= "      FROM BO_DETECCION "
        sql &= "      WHERE RUT_DOCENTE1 = " & Usuario & " AND RUT_DOCENTE1 <> RUT_DOCENTE2 AND PORCENTAJE >= 0.8"
        sql &= "      AND TAREA <= 6"
        sql &= " UNION "
        ' The second branch takes RUT_DOCENTE1 as the colleague but still reads PERIODO2, the same
        ' period column as the first branch.
        sql &= "      SELECT RUT_DOCENTE1, PERIODO2"
        sql &= "      FROM BO_DETECCION"
        sql &= "      WHERE RUT_DOCENTE2 = " & Usuario & " AND RUT_DOCENTE1 <> RUT_DOCENTE2 AND PORCENTAJE >= 0.8"
        sql &= "      AND TAREA <= 6"
        sql &= " ) A"
        sql &= " INNER JOIN BO_DOCENTE D ON D.RUT = A.RUT"
        sql &= " INNER JOIN BO_EVALUACION_DOCENTE E ON E.ID_DOCENTE = D.ID_DOCENTE"
        ' Each detection period picks one ID_PERIODO through the CASE; any period not listed falls
        ' to the ELSE value.
        sql &= " AND ID_PERIODO = (CASE WHEN A.PERIODO = 2018 THEN 15 WHEN A.PERIODO = 2017 THEN 14 ELSE 13 END)"

        Return sql
    End Function

    ''' <summary>
    ''' Appends the session teacher's block to the shared html buffer passed ByRef. The session name
    ''' and level are inserted as they are, with no encoding.
    ''' </summary>
    Public Shared Sub DatosDocente1(ByRef html As String)
        Dim nombre As String = HttpContext.Current.Session("Nombre_Docente")
        Dim asignatura As String = HttpContext.Current.Session("Nivel") & " - " & HttpContext.Current.Session("Subsector")


        html &= "<table class='ResultadosTabla'>"
        html &= "<tr style='height:40px'> <td> <b>DATOS DOCENTE 1 </b> </td> </tr>"
        '-------------------NOMBRE--------------------------
        html &= "<tr>"
        html &= "<td class='ResultadoDetalle'> <b> Nombre:</b> " & nombre & "</td>"
        html &= "</tr>"
        '------------------ASIGNATURA------------------------
        html &= "<td class='ResultadoDetalle'> <b> Asignatura: </b>" & asignatura & "</td>"
        html &= "</tr>"
        html &= "</table>"

    End Sub

    ' Esta funcion rescata los datos de un docente cuya evaluación se está comparando.

    Public Shared Sub DatosDocente2(ByRef html As String, evaluacion As String, Tarea As String, periodo As String, ByRef myboset As BOSET)
        ' Appends the colleague's name and subject block. The period picks the source: "2017"
        ' reads PD_T{Tarea}_ANT2_VIEW, "2016" reads PD_T{Tarea}_ANT1_VIEW, and any other value
        ' reads VIEW_PD_T{Tarea}. For example, Tarea "3" with periodo "2016" queries
        ' PD_T3_ANT1_VIEW.
        Dim asignatura As String
        Dim nombre As String

        Dim sqlNombre As String
        Dim sqlAsignatura As String
        If periodo = "2017" Then
            sqlNombre = "SELECT EXP_NOMBRE_DOCENTE FROM PD_T" & Tarea & "_ANT2_VIEW"
            sqlNombre &= " WHERE ID_EVALUACION = '" & evaluacion & "'"

            nombre = myboset.ExecuteScalar(sqlNombre).ToString
            sqlAsignatura = "SELECT  EXP_ASIGNATURA  FROM PD_T" & Tarea & "_ANT2_VIEW"
            sqlAsignatura &= " WHERE ID_EVALUACION = '" & evaluacion & "'"
            asignatura = myboset.ExecuteScalar(sqlAsignatura).ToString
        Else
            If periodo = "2016" Then
                sqlNombre = "SELECT EXP_NOMBRE_DOCENTE FROM PD_T" & Tarea & "_ANT1_VIEW"
                sqlNombre &= " WHERE ID_EVALUACION = '" & evaluacion & "'"

                nombre = myboset.ExecuteScalar(sqlNombre).ToString
                sqlAsignatura = "SELECT  EXP_ASIGNATURA  FROM PD_T" & Tarea & "_ANT1_VIEW"
                sqlAsignatura &= " WHERE ID_EVALUACION = '" & evaluacion & "'"
                asignatura = myboset.ExecuteScalar(sqlAsignatura).ToString
            Else
                sqlNombre = "SELECT  EXP_NOMBRE_DOCENTE  FROM VIEW_PD_T" & Tarea
                sqlNombre &= " WHERE ID_EVALUACION = '" & evaluacion & "'"
                nombre = myboset.ExecuteScalar(sqlNombre).ToString
                ' Only the current-period view builds the subject from level and subsector; the
                ' older views give EXP_ASIGNATURA directly.
                sqlAsignatura = "SELECT  EXP_NOMBRE_NIVEL + ' - ' + EXP_NOMBRE_SUBSECTOR  FROM VIEW_PD_T" & Tarea
                sqlAsignatura &= " WHERE ID_EVALUACION = '" & evaluacion & "'"
                asignatura = myboset.ExecuteScalar(sqlAsignatura).ToString
            End If
        End If
        html &= "<table class='ResultadosTabla'>"
        html &= "<tr style='height:40px'> <td> <b>DATOS DOCENTE 2 </b> </td> </tr>"
        '-------------------NOMBRE--------------------------
        html &= "<tr>"
        html &= "<td class='ResultadoDetalle'> <b> Nombre:</b> " & nombre & "</td>"
        html &= "</tr>"
        '------------------ASIGNATURA------------------------
        html &= "<td class='ResultadoDetalle'> <b> Asignatura: </b>" & asignatura & "</td>"
        html &= "</tr>"
        html &= "</table>"

    End Sub
    ''' <summary>
    ''' Builds the side-by-side comparison for one colleague and task. For each answer field, a
    ''' detection row of at least 0.8 between the two evaluations is looked up, and only when one
    ''' exists are both answers read. The HTML holds empty divs for the two teachers, and the answer
    ''' texts travel separately in the JSON.
    ''' </summary>
    <WebMethod()>
    Public Shared Function InformeCopia(idEva As String, Tarea As String, NomTarea1 As String, NomTarea2 As String, NomTarea3 As String, Periodo As String) As String

        Const iBosId As Integer = 272
        Const stTableName As String = "BO_DETECCION_view"
        Dim stResponse As String = String.Empty
        Dim Tarea1 As String
        Dim Tarea2 As String
        Dim Tarea3 As String

        Dim html As String = String.Empty


        Dim valor1_1 As String
        Dim valor1_2 As String
        Dim valor1_3 As String
        Dim valor2_1 As String
        Dim valor2_2 As String
        Dim valor2_3 As String

        Dim stCommand As String = String.Empty
        Dim stResult As String = String.Empty
        Dim stError As String = ""

        'Inicializaciones
        Tarea1 = ""
        Tarea2 = ""
        Tarea3 = ""
        valor1_1 = ""
        valor1_2 = ""
        valor1_3 = ""
        valor2_1 = ""
        valor2_2 = ""
        valor2_3 = ""

        Dim dt As DataTable = CType(System.Web.HttpContext.Current.Session("grilla"), DataTable)

        Try

            ' Every parameter except Periodo must pass EsValorSeguro before being placed into SQL
            ' text. Periodo is only compared against literals and never concatenated. Empty values
            ' also pass the check.
            If Not (EsValorSeguro(idEva) AndAlso EsValorSeguro(Tarea) AndAlso EsValorSeguro(NomTarea1) AndAlso EsValorSeguro(NomTarea2) AndAlso EsValorSeguro(NomTarea3)) Then
                Throw New ArgumentException("Parámetros no válidos.")
            End If

            If System.Web.HttpContext.Current.Session(iBosId.ToString & "_Boset") Is Nothing Then
                System.Web.HttpContext.Current.Session(iBosId.ToString & "_Boset") = CType(System.Web.HttpContext.Current.Session("MySession"), BOSession).GetBoset(iBosId, True)
                CType(System.Web.HttpContext.Current.Session(iBosId.ToString & "_Boset"), BOSET).ApplyFilter = True
            Else
                CType(System.Web.HttpContext.Current.Session(iBosId.ToString & "_Boset"), BOSET).SelectedIDs.Clear()
            End If

            Dim ID_EVALUACION1 As Integer = System.Web.HttpContext.Current.Session("IdEvaluacion")

            Dim myBoSession As BOSession = CType(System.Web.HttpContext.Current.Session("MySession"), BOSession)
            Dim nbSet As BOSET = CType(System.Web.HttpContext.Current.Session(iBosId.ToString & "_Boset"), BOSET)

            ' The buffer opens with the session teacher's block; the colleague's block is appended
            ' inside each task case.
            DatosDocente1(html)
            'TAREA 1
            Tarea1 = nbSet.ExecuteScalar("SELECT NOMBRE_TAREA FROM " & stTableName & " WHERE ((ID_EVALUACION1 = " & ID_EVALUACION1 & " AND ID_EVALUACION2 = " & idEva & ") or (ID_EVALUACION1 = " & idEva & " AND ID_EVALUACION2 = " & ID_EVALUACION1 & ") or (ID_EVALUACION1 = " & idEva & " AND ID_EVALUACION3 = " & ID_EVALUACION1 & ") or (ID_EVALUACION1 = " & ID_EVALUACION1 & " AND ID_EVALUACION3 = " & idEva & ")) AND NOMBRE_TAREA = '" & NomTarea1 & "' AND PORCENTAJE >= 0.8 ")

            ' A non-empty Tarea1 means a qualifying detection row was found for NomTarea1. The
            ' lookup above accepts four pairings of the two evaluations across the
            ' ID_EVALUACION1/2/3 columns.
            If Tarea1 <> "" Then
                ' The session teacher's answer always comes from PD_T{Tarea}. The colleague's
                ' answer table is chosen by period, following the same rule as DatosDocente2.
                stCommand = "SELECT " & NomTarea1 & " FROM PD_T" & Tarea
                stCommand &= " WHERE ID_EVALUACION = " & ID_EVALUACION1
                valor1_1 = nbSet.ExecuteScalar(stCommand).ToString
                If Periodo = "2017" Then
                    stCommand = "SELECT " & NomTarea1 & " FROM PD_T" & Tarea & "_ANT2_VIEW"
                    stCommand &= " WHERE ID_EVALUACION = " & idEva
                Else
                    If Periodo = "2016" Then
                        stCommand = "SELECT " & NomTarea1 & " FROM PD_T" & Tarea & "_ANT1_VIEW"
                        stCommand &= " WHERE ID_EVALUACION = " & idEva
                    Else
                        stCommand = "SELECT " & NomTarea1 & " FROM PD_T" & Tarea
                        stCommand &= " WHERE ID_EVALUACION = " & idEva
                    End If
                End If

                valor2_1 = nbSet.ExecuteScalar(stCommand).ToString
            End If
            ' Tarea is a string compared with integers, so VB converts it, and a non-numeric value
            ' throws into the Catch. Task 2 checks a second field; task 3 also checks a third. The
            ' Tarea3 lookup runs for task 2 too, but its answers are fetched only when Tarea is 3.
            If Tarea = 2 Or Tarea = 3 Then
                'TAREA 2
                Tarea2 = nbSet.ExecuteScalar("SELECT NOMBRE_TAREA FROM " & stTableName & " WHERE ((ID_EVALUACION1 = " & ID_EVALUACION1 & " AND ID_EVALUACION2 = " & idEva & ")  or (ID_EVALUACION1 = " & idEva & " AND ID_EVALUACION2 = " & ID_EVALUACION1 & ") or (ID_EVALUACION1 = " & idEva & " AND ID_EVALUACION3 = " & ID_EVALUACION1 & ") or (ID_EVALUACION1 = " & ID_EVALUACION1 & " AND ID_EVALUACION3 = " & idEva & ")) AND NOMBRE_TAREA ='" & NomTarea2 & "'  AND PORCENTAJE >= 0.8 ")

                'TAREA 3
                Tarea3 = nbSet.ExecuteScalar("SELECT NOMBRE_TAREA FROM " & stTableName & " WHERE ((ID_EVALUACION1 = " & ID_EVALUACION1 & " AND ID_EVALUACION2 = " & idEva & ")  or (ID_EVALUACION1 = " & idEva & " AND ID_EVALUACION2 = " & ID_EVALUACION1 & ") or (ID_EVALUACION1 = " & idEva & " AND ID_EVALUACION3 = " & ID_EVALUACION1 & ") or (ID_EVALUACION1 = " & ID_EVALUACION1 & " AND ID_EVALUACION3 = " & idEva & ")) AND NOMBRE_TAREA ='" & NomTarea3 & "'  AND PORCENTAJE >= 0.8 ")

                If Tarea2 <> "" Then
                    stCommand = "SELECT " & NomTarea2 & " FROM PD_T" & Tarea
                    stCommand &= " WHERE ID_EVALUACION = '" & ID_EVALUACION1 & "'"
                    valor1_2 = nbSet.ExecuteScalar(stCommand).ToString
                    If Periodo = "2017" Then
                        stCommand = "SELECT " & NomTarea2 & " FROM PD_T" & Tarea & "_ANT2_VIEW"
                        stCommand &= " WHERE ID_EVALUACION = '" & idEva & "'"
                    Else
                        If Periodo = "2016" Then
                            stCommand = "SELECT " & NomTarea2 & " FROM PD_T" & Tarea & "_ANT1_VIEW"
                            stCommand &= " WHERE ID_EVALUACION = '" & idEva & "'"
                        Else
                            stCommand = "SELECT " & NomTarea2 & " FROM PD_T" & Tarea
                            stCommand &= " WHERE ID_EVALUACION = '" & idEva & "'"
                        End If
                    End If

                    valor2_2 = nbSet.ExecuteScalar(stCommand).ToString
                End If
                If (Tarea3 <> "") And Tarea = 3 Then
                    stCommand = "SELECT " & NomTarea3 & " FROM PD_T" & Tarea
                    stCommand &= " WHERE ID_EVALUACION = '" & ID_EVALUACION1 & "'"
                    valor1_3 = nbSet.ExecuteScalar(stCommand).ToString
                    If Periodo = "2017" Then
                        stCommand = "SELECT " & NomTarea3 & " FROM PD_T" & Tarea & "_ANT2_VIEW"
                        stCommand &= " WHERE ID_EVALUACION = '" & idEva & "'"
                    Else
                        If Periodo = "2016" Then
                            stCommand = "SELECT " & NomTarea3 & " FROM PD_T" & Tarea & "_ANT1_VIEW"
                            stCommand &= " WHERE ID_EVALUACION = '" & idEva & "'"
                        Else
                            stCommand = "SELECT " & NomTarea3 & " FROM PD_T" & Tarea
                            stCommand &= " WHERE ID_EVALUACION = '" & idEva & "'"
                        End If
                    End If
                    valor2_3 = nbSet.ExecuteScalar(stCommand).ToString
                End If
            End If


            'PRIMERO DETERMINANDO POR TAREA
            Select Case Tarea
                ' Each case writes the task header and sections for the session teacher, with div
                ' IDs ending in 1. It then calls DatosDocente2 and writes the same sections for
                ' the colleague, with IDs ending in 2. For example, NomTarea1 "T2_ANALISIS_RESULT"
                ' gives "T2_ANALISIS_RESULT1" and "T2_ANALISIS_RESULT2". Any task other than 2, 3
                ' or 5 leaves only the first teacher's block.
                Case "2"
                    html &= "<br/><table class='ResultadosTabla' style='width:100%'>"
                    html &= "<tr style='height:40px'> <td> <b> TAREA 2 - EVALUACIÓN </b> </td> </tr>"
                    html &= "</table> "
                    'PRIMER EJERCICIO

                    If Tarea1 <> "" Then

                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b>B.1 Considerando... </b> </td> </tr>"
                        ' Concatenating with the number 1 appends the character "1" to the field
                        ' name to form the div ID.
                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 1 & "' style='align-self: center; height: 100px; overflow-y: scroll; border-radius: 6px'>"
                        html &= "</div></td> </tr>"
                        html &= "</table> </br>"
                    End If
                    'SEGUNDO EJERCICIO
                    If Tarea2 <> "" Then
                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b> B.2 ¿Que desafíos...?</b> </td> </tr>"
                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea2 & 1 & "' style='align-self: center; height: 100px; overflow-y: scroll; border-radius: 6px'>"
                        html &= "</div></td> </tr>"
                        html &= "</table>"
                    End If
                    ' The colleague block sits between the two halves, so each set of answers
                    ' appears under its own teacher's data.
                    DatosDocente2(html, idEva, Tarea, Periodo, nbSet)

                    html &= "<br/><table class='ResultadosTabla' style='width:100%'>"
                    html &= "<tr style='height:40px'> <td> <b> TAREA 2 - EVALUACIÓN </b> </td> </tr>"
                    html &= "</table> "
                    'PRIMER EJERCICIO

                    If Tarea1 <> "" Then

                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b>B.1 Considerando... </b> </td> </tr>"
                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 2 & "' style='align-self: center; height: 100px; overflow-y: scroll; border-radius: 6px'>"
                        html &= "</div></td> </tr>"
                        html &= "</table> </br>"
                    End If
                    'SEGUNDO EJERCICIO
                    If Tarea2 <> "" Then
                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b> B.2 ¿Que desafíos...?</b> </td> </tr>"
                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea2 & 2 & "' style='align-self: center; height: 100px; overflow-y: scroll; border-radius: 6px'>"
                        html &= "</div></td> </tr>"
                        html &= "</table>"
                    End If

                ' Task 3 can show up to three sections per teacher, each present only when its
                ' detection lookup found a row.
                Case "3"
                    html &= "<br/><table class='ResultadosTabla' style='width:100%'>"
                    html &= "<tr style='height:40px'> <td> <b> TAREA 3 - REFLEXIÓN </b> </td> </tr>"
                    html &= "</table>"
                    'PRIMER EJERCICIO

                    If Tarea1 <> "" Then

                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b> A.1 ¿Cómo...?</br> A.2 Escoja dos de las...</b> </td> <tr>"

                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 1 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"

                        html &= "</td> </tr>"
                        html &= "</table></br>"
                    End If
                    'SEGUNDO EJERCICIO
                    If Tarea2 <> "" Then
                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b> B.2 ¿Cuál fue...? </br>¿Qué cree que...?</b> </td> <tr>"
                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea2 & 1 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"

                        html &= "</td> </tr>"
                        html &= "</table><br/>"

                    End If
                    'TERCER EJERCICIO
                    If Tarea3 <> "" Then
                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b> B.3 ¿A través de...? </br> ¿Por qué...?</b> </td> <tr>"
                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea3 & 1 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"
                        html &= "</td> </tr>"
                        html &= "</table><br/>"
                    End If

                    DatosDocente2(html, idEva, Tarea, Periodo, nbSet)


                    html &= "<br/><table class='ResultadosTabla' style='width:100%'>"
                    html &= "<tr style='height:40px'> <td> <b> TAREA 3 - REFLEXIÓN </b> </td> </tr>"
                    html &= "</table>"
                    'PRIMER EJERCICIO

                    If Tarea1 <> "" Then

                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b> A.1 ¿Cómo...?</br> A.2 Escoja dos de las...</b> </td> <tr>"

                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 2 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"
                        html &= "</td> </tr>"
                        html &= "</table></br>"
                    End If
                    'SEGUNDO EJERCICIO
                    If Tarea2 <> "" Then
                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b> B.2 ¿Cuál fue...? </br> ¿Qué cree que...?</b> </td> <tr>"
                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea2 & 2 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"

                        html &= "</td> </tr>"
                        html &= "</table>"
                    End If
                    'TERCER EJERCICIO
                    If Tarea3 <> "" Then
                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b> B.3 ¿A través de...? </br> ¿Por qué...?</b> </td> <tr>"
                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea3 & 2 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"

                        html &= "</td> </tr>"
                        html &= "</table><br/>"
                    End If
                ' Task 5 has a single answer section per teacher.
                Case "5"
                    html &= "<br/><table class='ResultadosTabla' style='width:100%'>"
                    html &= "<tr style='height:40px'> <td> <b> TAREA 5 - TRABAJO COLABORATIVO PARA EL APRENDIZAJE DOCENTE </b> </td> </tr>"
                    html &= "</table>"
                    'PRIMER EJERCICIO
                    If Tarea1 <> "" Then

                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b> ¿Qué balance hace de...? </b> </td> </tr>"

                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 1 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"
                        html &= "</td> </tr>"
                        html &= "</table> </br>"
                    End If
                    DatosDocente2(html, idEva, Tarea, Periodo, nbSet)

                    html &= "<br/><table class='ResultadosTabla' style='width:100%'>"
                    html &= "<tr style='height:40px'> <td> <b> TAREA 5 - TRABAJO COLABORATIVO PARA EL APRENDIZAJE DOCENTE </b> </td> </tr>"
                    html &= "</table>"
                    'PRIMER EJERCICIO
                    If Tarea1 <> "" Then

                        html &= "<table class='ResultadosTabla' style='width:100%'>"
                        html &= "<tr> <td class='ResultadoDetalle'> <b> ¿Qué balance hace de...? </b> </td> </tr>"

                        html &= "<tr> <td class='ResultadoDetalle'><div id='" & NomTarea1 & 2 & "' style='align-self: center; height: 150px; overflow-y: scroll; border-radius: 6px'>"
                        html &= "</td> </tr>"
                        html &= "</table> </br>"
                    End If

            End Select

            ' The finished HTML is also kept in session under "COPIAHTML".
            HttpContext.Current.Session("COPIAHTML") = html

            stResponse = "{""d"":{""__error"":" & Utilities.Serialize(stError, StringEscapeHandling.EscapeHtml) & ","
            stResponse &= """__body"":" & Utilities.Serialize(html, StringEscapeHandling.EscapeHtml) & ","
            ' Answer keys are built from the task number: C1 holds the session teacher's text and
            ' C2 the colleague's. The suffix is the field number, so task 3 gives "__T3C1_1" and
            ' "__T3C2_1".
            stResponse &= """__T" & Tarea & "C1_1"":" & Utilities.Serialize(valor1_1, StringEscapeHandling.EscapeHtml) & ","
            stResponse &= """__T" & Tarea & "C2_1"":" & Utilities.Serialize(valor2_1, StringEscapeHandling.EscapeHtml) & ","

            ' Task 5 sends only the _1 pair. Tasks 2 and 3 add _2, and only task 3 adds _3 and
            ' __NOMBRE_TAREA3.
            If Tarea = 2 Or Tarea = 3 Then
                stResponse &= """__T" & Tarea & "C1_2"":" & Utilities.Serialize(valor1_2, StringEscapeHandling.EscapeHtml) & ","
                stResponse &= """__T" & Tarea & "C2_2"":" & Utilities.Serialize(valor2_2, StringEscapeHandling.EscapeHtml) & ","
            End If
            If Tarea = 3 Then
                stResponse &= """__T" & Tarea & "C1_3"":" & Utilities.Serialize(valor1_3, StringEscapeHandling.EscapeHtml) & ","
                stResponse &= """__T" & Tarea & "C2_3"":" & Utilities.Serialize(valor2_3, StringEscapeHandling.EscapeHtml) & ","
            End If
            If Tarea = 3 Then
                stResponse &= """__NOMBRE_TAREA3"":" & Utilities.Serialize(NomTarea3, StringEscapeHandling.EscapeHtml) & ","
            End If
            stResponse &= """__NOMBRE_TAREA1"":" & Utilities.Serialize(NomTarea1, StringEscapeHandling.EscapeHtml) & ","
            stResponse &= """__NOMBRE_TAREA2"":" & Utilities.Serialize(NomTarea2, StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            stResponse = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return stResponse
    End Function

    ' Solo se aceptan identificadores y números en los valores que forman parte de las consultas
    Private Shared Function EsValorSeguro(valor As String) As Boolean
        ' Null or empty input returns True. Otherwise the whole value must be an optional leading
        ' minus followed by one or more ASCII letters, digits or underscores. "T3_RETRO_ERROR" and
        ' "-15" pass; "12 34" and "a,b" fail.
        If String.IsNullOrEmpty(valor) Then Return True
        Return System.Text.RegularExpressions.Regex.IsMatch(valor, "^-?[A-Za-z0-9_]+$")
    End Function

#End Region

#Region "Genera PDF"

    ''' <summary>
    ''' Builds the comparison list as a Word file from a template, with one row per cached "grilla"
    ''' row, and drops it into the configured folder. It then polls that folder for a PDF with the
    ''' expected name. This method never writes the PDF itself; the response carries that PDF's
    ''' name, or an error if it did not appear in time.
    ''' </summary>
    <WebMethod()>
    Public Shared Function descargaPDFCOPIA() As String
        Const iBosId As Integer = 298
        Const stTableName As String = "PD_ESTADO_AVANCE"
        Dim stCommand As String = String.Empty
        Dim stResponse As String = String.Empty
        Dim documento As WordprocessingDocument = Nothing
        Dim idEva As Integer
        Dim nombreArch As String = String.Empty
        Dim nbSet As BOSET
        Dim myBoSession As BOSession
        ' Read before the Try block. If "grilla" was never filled, dt is Nothing, and reading its
        ' row count inside the Try throws into the Catch.
        Dim dt As DataTable = CType(System.Web.HttpContext.Current.Session("grilla"), DataTable)

        'TOMO VARIABLES DE SESSION NECESARIAS.

        Dim periodo = HttpContext.Current.Session("AnoPeriodo")
        Dim error_generar_pdf As String = ""

        Dim ruta As String
        Dim nombreservidor As String
        Dim nombreTemp As String
        Dim nombrePDF As String

        ' The configured path is joined to file names with no separator, so it must end with one
        ' and must contain a "temp/" subfolder.
        ruta = ConfigurationManager.AppSettings("pathDescargarPDFCOPIA")
        'Se crea el nombre con el que se escribe y guarda en el servidor
        nombrePDF = periodo & "_" & HttpContext.Current.Session("Rut_Docente") & "_" & "InformeComparativo"
        ' The server copy is prefixed with the time as HHmmss, so runs in different seconds
        ' produce different .docx names. A run at 14:03:07 gives "140307_" followed by the period,
        ' the RUT and "_InformeComparativo".
        nombreservidor = DateAndTime.Now.ToString("HHmmss") & "_" & periodo & "_" & HttpContext.Current.Session("Rut_Docente") & "_" & "InformeComparativo"
        'nombre temporal para generar archivos
        nombreTemp = ruta & "temp/" & nombrePDF & ".docx"

        Try
            'tomar conexion

            If System.Web.HttpContext.Current.Session(iBosId.ToString & "_Boset") Is Nothing Then
                System.Web.HttpContext.Current.Session(iBosId.ToString & "_Boset") = CType(System.Web.HttpContext.Current.Session("MySession"), BOSession).GetBoset(iBosId, True)
                CType(System.Web.HttpContext.Current.Session(iBosId.ToString & "_Boset"), BOSET).ApplyFilter = True
            Else
                CType(System.Web.HttpContext.Current.Session(iBosId.ToString & "_Boset"), BOSET).SelectedIDs.Clear()
            End If

            idEva = System.Web.HttpContext.Current.Session("IdEvaluacion")

            myBoSession = CType(HttpContext.Current.Session("MySession"), BOSession)
            nbSet = CType(HttpContext.Current.Session(iBosId.ToString & "_Boset"), BOSET)

            ' This is the first use of dt, so a missing "grilla" surfaces here as a
            ' NullReferenceException.
            Dim cantidad_filas As Integer = dt.Rows.Count

            '---------------CREAR NOMBRE DEL ARCHIVO Y GUARDARLO EN LA BD DESDE LA GRILLA--------------

            Dim templateDocument As String = ConfigurationManager.AppSettings("stPath_Plantilla") & ConfigurationManager.AppSettings("stNombre_InformeCopia")

            ' Any earlier PDF with the same name is removed first. Otherwise the polling loop
            ' would find a stale file and report success at once.
            If System.IO.File.Exists(ruta & nombrePDF & ".pdf") Then
                System.IO.File.Delete(ruta & nombrePDF & ".pdf")
            End If
            'El archivo se crea en disco
            System.IO.File.Copy(templateDocument, nombreTemp, True)
            'Se abre documento y se trabaja con estructura
            documento = WordprocessingDocument.Open(nombreTemp, True)


            ' The template body is cloned before being emptied. The rebuilt content comes from a
            ' second clone and is copied back into the emptied live body.
            Dim bodyOriginal As Body
            bodyOriginal = documento.MainDocumentPart.Document.Body.CloneNode(True)
            'VACIAR el body
            documento.MainDocumentPart.Document.Body.RemoveAllChildren()

            Dim cuerpo As Body = documento.MainDocumentPart.Document.Body
            Dim CloneBody As Body
            Dim bloque As SdtBlock
            Dim Tablamodelo As Table
            Dim filamodelo As TableRow
            Dim baseRow As TableRow = Nothing
            CloneBody = bodyOriginal.CloneNode(True)


            'DEFINO LA TABLA QUE ME BASARÁ PARA AGREGAR LAS FILAS SEGÚN LO QUE CONTENGA EL DATATABLE
            bloque = CloneBody.Descendants(Of SdtBlock)().SingleOrDefault(Function(r) r.SdtProperties.GetFirstChild(Of Tag)().Val = "listaDocentes")
            ' The template must contain a content control tagged "listaDocentes" that holds
            ' exactly one table. Every SdtBlock needs a Tag, because reading Val on a missing Tag
            ' throws. A missing block or a second table also throws.
            Tablamodelo = bloque.Descendants(Of Table)().Single()


            ' The loop leaves baseRow at the table's last row, so that row is the model. Earlier
            ' rows, such as headers, stay in place, and a table with no rows leaves baseRow as
            ' Nothing.
            For Each tr As TableRow In Tablamodelo.Elements(Of TableRow)()
                baseRow = tr
            Next
            filamodelo = baseRow.CloneNode(True)
            ' The model row is removed so its slx_ placeholders do not appear in the output next
            ' to the filled copies.
            baseRow.Remove()

            For fila As Integer = 0 To cantidad_filas - 1 Step 1
                Dim rowClone As TableRow = filamodelo.CloneNode(True)
                ' Placeholders are replaced within single Text elements. A placeholder split
                ' across runs in the template is therefore not matched and stays in the document.
                For Each texto As Text In rowClone.Descendants(Of Text)()
                    If texto.Text.Contains("slx_nombre") Then texto.Text = texto.Text.Replace("slx_nombre", dt.Rows(fila)("DOCENTE").ToString)
                    If texto.Text.Contains("slx_periodo") Then texto.Text = texto.Text.Replace("slx_periodo", dt.Rows(fila)("PERIODO").ToString)
                    If texto.Text.Contains("slx_T1") Then texto.Text = texto.Text.Replace("slx_T1", dt.Rows(fila)("T1").ToString)
                    If texto.Text.Contains("slx_T2") Then texto.Text = texto.Text.Replace("slx_T2", dt.Rows(fila)("T2").ToString)
                    If texto.Text.Contains("slx_T3") Then texto.Text = texto.Text.Replace("slx_T3", dt.Rows(fila)("T3").ToString)
                    If texto.Text.Contains("slx_T4") Then texto.Text = texto.Text.Replace("slx_T4", dt.Rows(fila)("T4").ToString)
                    If texto.Text.Contains("slx_T5") Then texto.Text = texto.Text.Replace("slx_T5", dt.Rows(fila)("T5").ToString)
                Next
                ' Rows are appended to the table inside CloneBody, so they are carried along when
                ' CloneBody's children are copied below.
                Tablamodelo.AppendChild(rowClone)
            Next

            ' Each top-level element of the rebuilt clone is cloned again into the emptied
            ' document body, keeping template order.
            For Each tabla As OpenXmlElement In CloneBody.ChildElements
                Dim cloneTabla = tabla.CloneNode(True)
                cuerpo.Append(cloneTabla)
            Next

            ' The document must be closed and disposed before the move below; an open package
            ' keeps the temp file locked.
            documento.Close()
            documento.Dispose()
            documento = Nothing
            If System.IO.File.Exists(nombreTemp) Then
                ' Moves the temp file into the main folder under the time-stamped name.
                System.IO.File.Move(nombreTemp, ruta & nombreservidor & ".docx")
            End If

            Dim i As Integer

            ' Checks up to 10 times and sleeps 2 seconds after each miss, about 20 seconds at
            ' most. If the PDF appears on try k, the loop exits with i equal to k; if it never
            ' appears, the For ends with i at 11.
            For i = 1 To 10
                If System.IO.File.Exists(ruta & nombrePDF & ".pdf") Then
                    Exit For
                End If

                'El programa se detiene 2 segundos para darle tiempo a procesar el documento sino da error.
                System.Threading.Thread.Sleep(2000)
            Next

            ' i above 10 means no check found the PDF, so the call is logged and a retry message
            ' goes to the client.
            If i > 10 Then 'Es probable que siempre de esta opcion debido a la latencia.
                cLog.WriteMessage("servicio que convierte a pdf tardo demasiado: " & HttpContext.Current.Session("Rut_Docente"))
                error_generar_pdf = "Servicio no disponible, intente nuevamente."
            Else
                nombreArch = nombrePDF & ".pdf"
            End If

            'PONER EN ESTADO 3 
            Dim sSql3 As String


            sSql3 = " UPDATE A "
            sSql3 += " SET A.ID_ESTADO_INFORME_COPIA = 3 "
            sSql3 += " FROM PD_ESTADO_AVANCE A "
            sSql3 += " WHERE A.ID_EVALUACION = " & idEva

            ' The state moves to 3 only when the PDF was found.
            If error_generar_pdf = "" Then nbSet.ExecuteNonQuery(sSql3)

            stResponse = "{""d"":{""__error"":" & Utilities.Serialize(error_generar_pdf, StringEscapeHandling.EscapeHtml) & ","
            ' __NombreServidor carries the PDF name, not the time-stamped .docx name, and is empty
            ' when generation failed.
            stResponse &= """__NombreServidor"":" & Utilities.Serialize(nombreArch, StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            ' Disposing here releases the temp file when an exception occurs while the document is
            ' open.
            If documento IsNot Nothing Then documento.Dispose()
            stResponse = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return stResponse
    End Function

    ''' <summary>
    ''' Returns a fixed notice as HTML. Only the wording about who changed the data varies: "PS" and
    ''' "AD" get one text, and any other dependency, including empty, gets the other.
    ''' </summary>
    <WebMethod>
    Public Shared Function msjeAtencion() As String

        Dim str As String = String.Empty
        Dim html As String = String.Empty
        Dim strDependecia As String = String.Empty
        Try
            strDependecia = HttpContext.Current.Session("Dependencia")

            html = html & "<table style='width: 100%' cellpadding='0' cellspacing='0' border='0'>"
            html = html & " <tr>"
            html = html & " <td align='center' class='pdTituloBv'>¡Atención!</td>"
            html = html & " </tr>"
            html = html & " <tr>"
            html = html & " <td>"
            If strDependecia = "PS" Or strDependecia = "AD" Then
                html = html & " <p style='text-align: center'>De acuerdo a nuestros registros el Sostenedor o Encargado modificó el Nivel y/o Asignatura y/o establecimiento <b>en el que se evaluará</b>.</p>"
            Else
                html = html & " <p style='text-align: center'>De acuerdo a nuestros registros el coordinador comunal o territorial modificó el Nivel y/o Asignatura y/o establecimiento <b>en el que se evaluará</b>.</p>"
            End If
            html = html & " <p style='text-align: center'><b>Por favor verifique sus datos y tenga en cuenta que si su nivel fue modificado, la información de sus formularios puede haber cambiado.</b></p>"
            html = html & " </td>"
            html = html & " </tr>"
            html = html & " </table>"


            str = "{""d"":{""__error"":" & Utilities.Serialize("", StringEscapeHandling.EscapeHtml) & ","
            str = str & """__body"":" & Utilities.Serialize(html, StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            str = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try
        Return str

    End Function

    ''' <summary>
    ''' Returns the markup for the comparison-report button, or an empty body. A button is produced
    ''' only when idEstado is 2009 and the flag for the teacher's dependency is 1.
    ''' </summary>
    <WebMethod>
    Public Shared Function BtsCopia() As String

        Dim stResponse As String = String.Empty
        Dim str As String = String.Empty
        Dim strDependecia As String = String.Empty
        Dim estado As String = String.Empty


        Try
            strDependecia = HttpContext.Current.Session("Dependencia")
            ' estado is compared with a number below, so VB converts the string. An empty value
            ' throws, and the Catch then returns the message as __error.
            estado = HttpContext.Current.Session("idEstado")

            ' "MUN" teachers use MostrarBotonCopia and the ID btnInformeCopia; every other
            ' dependency uses MostrarBotonCopiaPSAD and btnInformeCopiaPSAD. And is not
            ' short-circuiting, so all three conditions are always evaluated.
            If estado = 2009 And HttpContext.Current.Session("MostrarBotonCopia") = 1 And strDependecia = "MUN" Then
                str = str & "<button id='btnInformeCopia' class='botonPF' runat='server' style='width: 11em; height: 3em;'>Informe comparativo de evidencias</button>"
            Else
                If estado = 2009 And HttpContext.Current.Session("MostrarBotonCopiaPSAD") = 1 And strDependecia <> "MUN" Then
                    str = str & "<button id='btnInformeCopiaPSAD' class='botonPF' runat='server' style='width: 11em; height: 3em;'>Informe comparativo de evidencias</button>"
                Else
                    str = str & ""
                End If
            End If

            stResponse = "{""d"":{""__error"":" & Utilities.Serialize("", StringEscapeHandling.EscapeHtml) & ","
            stResponse = stResponse & """__body"":" & Utilities.Serialize(str, StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            stResponse = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try
        Return stResponse

    End Function

#End Region

End Class
