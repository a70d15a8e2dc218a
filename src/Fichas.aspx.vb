Imports System.Web.Services
Imports Newtonsoft.Json
Imports Solex.Base.Comun
Imports Solex.Base.DataAccess

Partial Public Class Fichas
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' On the first request only, a two-character Ficha value is checked by
    ''' Utilities.fnValidarIngreso and the user is redirected home if refused. It then copies
    ''' session values into page fields for client script.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then

            ' Len of a missing value is 0, so an absent Ficha, or one of any other length, skips
            ' the check.
            If Len(Request("Ficha")) = 2 Then
                If Not Utilities.fnValidarIngreso(Request("Ficha")) Then
                    Response.Redirect("../../portada/home.aspx")
                End If
            End If

            ' Concatenation with & turns a missing session value into an empty string instead of
            ' throwing.
            label_bienvenido.InnerText = "Docente    " & Session("Nombre_Docente")
            label_evidencia.InnerText = Session("Subsector") & " - " & Session("Nivel")
            dependencia.Value = Session("Dependencia")
            tipo_ficha.Value = Request("Ficha")
            Art_70.Value = Session("Art_70")
            idEvaluacion.Value = Session("IdEvaluacion")
            ' The session timeout is in minutes and is converted to milliseconds, e.g. 20 minutes
            ' gives 1200000.
            iTimeOut.Value = (Session.Timeout * 60000)
        End If
    End Sub

    ''' <summary>
    ''' DescargaDocumento looks up one document row by id in the session-cached BOSET and builds the
    ''' folder from AnoPeriodo and IdEvaluacion. If the stored file exists, it returns JSON with the
    ''' year, evaluation, client name and server name; otherwise it returns a message in __error.
    ''' </summary>
    <WebMethod()>
    Public Shared Function DescargaDocumento(ByVal idDocumento As String) As String

        Dim Resultado = String.Empty
        Dim FileName As String = String.Empty
        Dim FilePath As String = String.Empty
        Dim Ano As String = String.Empty
        Dim Evaluacion As Integer
        ' Keys the session cache entry "296_Boset" shared with EliminarDocumento.
        Dim ID_APLICACION As Integer = 296
        Dim msgError As String = String.Empty

        Try
            ' A non-numeric id throws here and is returned as __error; after conversion the filter
            ' text built below holds only an integer.
            Dim iDocumento As Integer = CType(idDocumento, Integer)

            ' The BOSET is created once per session and reused across calls, so Reset is called
            ' before each new filter.
            If System.Web.HttpContext.Current.Session(ID_APLICACION & "_Boset") Is Nothing Then
                System.Web.HttpContext.Current.Session(ID_APLICACION & "_Boset") = DirectCast(System.Web.HttpContext.Current.Session("MySession"), BOSession).GetBoset(ID_APLICACION, True)
            End If
            Dim consultaEv As BOSET = DirectCast(System.Web.HttpContext.Current.Session(ID_APLICACION & "_Boset"), BOSET)

            consultaEv.Reset()
            consultaEv.SearchFilter = "ID_DOCUMENTO = " & iDocumento.ToString

            consultaEv.FillBoset(4)
            ' No matching row is reported as the teacher having no documents rather than as a
            ' missing file.
            If consultaEv.RowCount > 0 Then
                Ano = System.Web.HttpContext.Current.Session("AnoPeriodo")
                Evaluacion = CType(System.Web.HttpContext.Current.Session("IdEvaluacion"), Integer)
                FilePath = System.Configuration.ConfigurationManager.AppSettings("PathDocumento") + Ano + "/" & Evaluacion & "/"
                FileName = consultaEv.GetString("NOMBRE_DOCUMENTO_REAL")
                Dim nombreServidor = consultaEv.GetString("NOMBRE_DOCUMENTO_SERVIDOR")

                If System.IO.File.Exists(FilePath + nombreServidor) Then
                    ' The JSON is built by hand in a {"d":{...}} shape. The file names go through
                    ' Utilities.Serialize with HTML escaping, while year and evaluation are
                    ' inserted directly between quotes.
                    Resultado = "{""d"":{""__message"":""Ok"","
                    Resultado = Resultado & """__error"":"""","
                    Resultado = Resultado & """__ano"":""" & Ano & ""","
                    Resultado = Resultado & """__eval"":""" & Evaluacion & ""","
                    Resultado = Resultado & """__cliente"":" & Utilities.Serialize(FileName, StringEscapeHandling.EscapeHtml) & ","
                    Resultado = Resultado & """__servidor"":" & Utilities.Serialize(nombreServidor, StringEscapeHandling.EscapeHtml) & "}}"

                Else
                    Resultado = "{""d"":{""__error"":" & Utilities.Serialize("No se encuentra el archivo.", StringEscapeHandling.EscapeHtml) & "}}"
                End If
            Else
                Resultado = "{""d"":{""__error"":" & Utilities.Serialize("Docente no tiene documentos.", StringEscapeHandling.EscapeHtml) & "}}"
            End If
        Catch ex As Exception
            ' Any failure, including a missing session object or a bad conversion, comes back as
            ' JSON with only __error set.
            Resultado = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' EliminarDocumento confirms the caller's record matches the parent BOSET held in session,
    ''' copies the document row into the backup set marked ELIMINA, and deletes the row. It then
    ''' runs the progress-state procedure for the row's table and commits, and deletes the file from
    ''' disk only after that. Every outcome returns JSON with __error and __message.
    ''' </summary>
    <WebMethod()>
    Public Shared Function EliminarDocumento(ByVal idDocumento As String, ByVal idTabla As String, ByVal Tabla As String, ByVal idApliccion As String) As String
        Dim Resultado = String.Empty
        Dim FilePath As String = String.Empty
        Dim Ano As String = String.Empty
        Dim Evaluacion As Integer
        Dim ID_APLICACION As Integer = 296
        Dim ID_APLICACION_RESPALDO As Integer = 297
        Dim msgError As String = String.Empty

        ' These lookups run outside the Try, so a missing MySession throws to the caller instead
        ' of producing JSON.
        If System.Web.HttpContext.Current.Session(ID_APLICACION & "_Boset") Is Nothing Then
            System.Web.HttpContext.Current.Session(ID_APLICACION & "_Boset") = DirectCast(System.Web.HttpContext.Current.Session("MySession"), BOSession).GetBoset(ID_APLICACION, True)
        End If

        If System.Web.HttpContext.Current.Session(ID_APLICACION_RESPALDO & "_Boset") Is Nothing Then
            System.Web.HttpContext.Current.Session(ID_APLICACION_RESPALDO & "_Boset") = DirectCast(System.Web.HttpContext.Current.Session("MySession"), BOSession).GetBoset(ID_APLICACION_RESPALDO, True)
        End If
        Dim boRespaldo As BOSET = DirectCast(System.Web.HttpContext.Current.Session(ID_APLICACION_RESPALDO & "_Boset"), BOSET)
        Dim consultaEv As BOSET = DirectCast(System.Web.HttpContext.Current.Session(ID_APLICACION & "_Boset"), BOSET)

        Try
            Dim iDocumento As Integer = CType(idDocumento, Integer)
            Dim FileName As String = String.Empty
            Dim Path As String = String.Empty
            ' The session key comes from the caller's idApliccion; if nothing is cached under it,
            ' boPadre is Nothing and the session-expired message is returned.
            Dim boPadre = CType(System.Web.HttpContext.Current.Session(idApliccion & "_Boset"), BOSET)
            ' A mismatch between idTabla and the parent's current ID_<Tabla> means the page refers
            ' to a different record than the one loaded in session, reported as another active
            ' tab.
            If boPadre IsNot Nothing AndAlso idTabla = boPadre.GetString("ID_" & Tabla) Then
                consultaEv.Reset()
                consultaEv.SearchFilter = "ID_DOCUMENTO = " & iDocumento.ToString
                consultaEv.FillBoset(4)
                If consultaEv.RowCount > 0 Then
                    consultaEv.BeginTransaction()
                    Ano = System.Web.HttpContext.Current.Session("AnoPeriodo")
                    Evaluacion = CType(System.Web.HttpContext.Current.Session("IdEvaluacion"), Integer)
                    ' The file path and, below, nombreTabla are read from the current row before
                    ' DeleteRow removes it.
                    Path = System.Configuration.ConfigurationManager.AppSettings("PathDocumento") + Ano & "/" & Evaluacion & "/" & consultaEv.GetString("NOMBRE_DOCUMENTO_SERVIDOR")
                    Dim dVersion As DataRow = boRespaldo.NewRow()
                    boRespaldo.SetNewRow(dVersion, "ID_DOCUMENTO", consultaEv.GetInteger("ID_DOCUMENTO"))
                    boRespaldo.SetNewRow(dVersion, "NOMBRE_TABLA", consultaEv.GetString("NOMBRE_TABLA"))
                    boRespaldo.SetNewRow(dVersion, "ID_TABLA", consultaEv.GetInteger("ID_TABLA"))
                    boRespaldo.SetNewRow(dVersion, "NOMBRE_CAMPO", consultaEv.GetString("NOMBRE_CAMPO"))
                    boRespaldo.SetNewRow(dVersion, "ID_EVALUACION", consultaEv.GetInteger("ID_EVALUACION"))
                    boRespaldo.SetNewRow(dVersion, "NOMBRE_DOCUMENTO_REAL", consultaEv.GetString("NOMBRE_DOCUMENTO_REAL"))
                    boRespaldo.SetNewRow(dVersion, "NOMBRE_DOCUMENTO_REAL_FORMATEADO", consultaEv.GetString("NOMBRE_DOCUMENTO_REAL_FORMATEADO"))
                    boRespaldo.SetNewRow(dVersion, "NOMBRE_DOCUMENTO_SERVIDOR", consultaEv.GetString("NOMBRE_DOCUMENTO_SERVIDOR"))
                    boRespaldo.SetNewRow(dVersion, "TIPO_MATERIAL", consultaEv.GetString("TIPO_MATERIAL"))
                    boRespaldo.SetNewRow(dVersion, "PESO", consultaEv.GetString("PESO"))
                    ' The backup row records the deletion together with the acting user and the
                    ' database date.
                    boRespaldo.SetNewRow(dVersion, "OPERACION", "ELIMINA")
                    boRespaldo.SetNewRow(dVersion, "ID_USR_ACTUALIZACION", consultaEv.BOSession.UserID)
                    boRespaldo.SetNewRow(dVersion, "FECHA_ACTUALIZACION", consultaEv.GetDBDate)
                    ' On both backup failures the backup changes are rejected, the transaction is
                    ' rolled back through consultaEv, and the error returns early.
                    If Not boRespaldo.AddRowToDataset(dVersion) Then
                        msgError = boRespaldo.ErrorMessage
                        Resultado = "{""d"":{""__error"":" & Utilities.Serialize(msgError, StringEscapeHandling.EscapeHtml) & ","
                        Resultado = Resultado & """__message"":""""}}"
                        boRespaldo.RejectChanges()
                        consultaEv.RollbackTransaction(True)
                        Return Resultado
                    End If

                    If Not boRespaldo.Save(1, True, Nothing) Then
                        msgError = boRespaldo.ErrorMessage
                        Resultado = "{""d"":{""__error"":" & Utilities.Serialize(msgError, StringEscapeHandling.EscapeHtml) & ","
                        Resultado = Resultado & """__message"":""""}}"
                        boRespaldo.RejectChanges()
                        consultaEv.RollbackTransaction(True)
                        Return Resultado
                    End If

                    'actualizando estado de avance
                    Dim nombreTabla As String = consultaEv.GetString("NOMBRE_TABLA")

                    ' Failures from here on are thrown so the Catch rejects changes and rolls back
                    ' while a transaction is open.
                    If Not consultaEv.DeleteRow(consultaEv.CurrRow) Then
                        Throw New Exception(consultaEv.ErrorMessage)
                    End If

                    If Not consultaEv.Save(1, True, Nothing) Then
                        Throw New Exception(consultaEv.ErrorMessage)
                    End If

                    Dim lParams(0) As BoParameter
                    lParams(0) = New BoParameter("@ID_EVALUACION", BoType.Number, 32, Evaluacion)
                    ' The procedure name is derived from the row's table, e.g. NOMBRE_TABLA "X"
                    ' calls PD_ACT_ESTADO_AVANCE_X with the session evaluation id.
                    consultaEv.ExecuteSp("PD_ACT_ESTADO_AVANCE_" & nombreTabla, lParams)

                    consultaEv.CommitTransaction()

                    ' Deleting after the commit means a failed database step leaves the file in
                    ' place; an already missing file is skipped without error.
                    If System.IO.File.Exists(Path) Then
                        System.IO.File.Delete(Path)
                    End If
                    Resultado = "{""d"":{""__error"":"""","
                    Resultado = Resultado & """__message"":""El archivo fue eliminado exitosamente.""}}"
                Else
                    Resultado = "{""d"":{""__error"":""No existe el archivo que desea eliminar."","
                    Resultado = Resultado & """__message"":""""}}"
                End If
            Else
                Resultado = "{""d"":{""__error"":" & Utilities.Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.", StringEscapeHandling.EscapeHtml) & ","
                Resultado = Resultado & """__message"":""""}}"
            End If
        Catch ex As Exception
            Resultado = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & ","
            Resultado = Resultado & """__message"":""""}}"
            consultaEv.RejectChanges()
            If consultaEv.BOSession.IsOnTransaction Then
                consultaEv.RollbackTransaction(True)
            End If
        End Try

        Return Resultado
    End Function

    ''' <summary>
    ''' validar_evaluacion returns "S" when the given id equals the session's IdEvaluacion and "N"
    ''' otherwise, letting the client detect a page opened for a different evaluation.
    ''' </summary>
    <WebMethod()>
    Public Shared Function validar_evaluacion(ByVal idEvaluacion As String) As String
        Dim Resultado As String = String.Empty
        If idEvaluacion = System.Web.HttpContext.Current.Session("IdEvaluacion") Then
            Resultado = "{""d"":{""__Estado"":""S""}}"
        Else
            Resultado = "{""d"":{""__Estado"":""N""}}"
        End If
        Return Resultado
    End Function

    ''' <summary>
    ''' fnValidarIngreso handles only "AE" and "PF": it returns an empty __error when
    ''' Utilities.fnValidarIngreso allows entry and a start-date notice otherwise. Any other value
    ''' returns an empty string.
    ''' </summary>
    <WebMethod()>
    Public Shared Function fnValidarIngreso(ByVal _Ficha As Object) As String
        Dim msg As String = String.Empty
        Dim Fecha_AE, Fecha_PF As Date
        Try
            Fecha_AE = CType(System.Web.HttpContext.Current.Session("fecha_InicioAE"), Date)
            Fecha_PF = CType(System.Web.HttpContext.Current.Session("fecha_InicioPF"), Date)

            Select Case _Ficha
                Case "AE"
                    If Utilities.fnValidarIngreso(_Ficha) Then
                        msg = "{""d"":{""__error"":""""}}"
                    Else
                        ' "dd MMMMM" yields the two-digit day and the full month name in the
                        ' current culture, so splitting on the space gives e.g. "05" and "marzo",
                        ' producing "Disponible a partir del 05 de marzo".
                        Dim aFechaInicio = Split(Fecha_AE.ToString("dd MMMMM"), " ")

                        msg = "{""d"":{""__error"":" & Utilities.Serialize("Disponible a partir del " & aFechaInicio(0) & " de " & aFechaInicio(1) & ". Le recomendamos avanzar revisando el Manual Autoevaluación.", StringEscapeHandling.EscapeHtml) & "}}"
                    End If

                Case "PF"
                    If Utilities.fnValidarIngreso(_Ficha) Then
                        msg = "{""d"":{""__error"":""""}}"
                    Else
                        Dim aFechaInicioPF = Split(Fecha_PF.ToString("dd MMMMM"), " ")
                        msg = "{""d"":{""__error"":" & Utilities.Serialize("Disponible a  partir del " & aFechaInicioPF(0) & " de " & aFechaInicioPF(1) & ". Le recomendamos avanzar revisando el Manual Portafolio.", StringEscapeHandling.EscapeHtml) & "}}"
                    End If
            End Select
        Catch ex As Exception
            msg = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        Finally
        End Try

        Return msg
    End Function
End Class
