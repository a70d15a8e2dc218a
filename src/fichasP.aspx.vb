' Serves a page whose tab captions, hidden fields and labels come from session values, request
' data and app settings, and which also exposes page methods called from script. The two document
' methods share a session-cached BOSET stored under the key "296_Boset" and find one row by
' document id plus the session's IdEvaluacion. They build files from the PathDocumento setting,
' the session period year and the evaluation id. Each page method returns hand-built JSON text
' with a "d" object carrying "__error" and, where needed, "__message" or other fields. Messages go
' through Serialize with EscapeHtml, whose result is placed unquoted into the JSON.
Imports System.Web.UI
Imports Solex.BASE.DataAccess
Imports Solex.BASE.COMUN
Imports System.Web
Imports System.Web.Services
Imports Newtonsoft.Json
Imports System.Web.UI.WebControls

Public Class FichasP
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' Only a two-character Ficha value is checked against Utilities.fnValidarIngreso. A
            ' failing check redirects to the home page before any field is filled.
            If Request("Ficha").Length = 2 Then
                If Utilities.fnValidarIngreso(Request("Ficha")) = False Then
                    Response.Redirect("../../portada/home.aspx")
                End If
            End If

            label_bienvenido.InnerText = "Docente    " & Session("Nombre_Docente")
            label_evidencia.InnerText = Session("Subsector") & " - " & Session("Nivel")
            dependencia.Value = Session("Dependencia")
            tipo_ficha.Value = Request("Ficha")
            Art_70.Value = Session("Art_70")
            idEvaluacion.Value = Session("IdEvaluacion")
            ' Session.Timeout is in minutes, so it is turned into milliseconds for the client; for
            ' example, 20 minutes gives "1200000".
            iTimeOut.Value = CStr(Session.Timeout * 60000)
            modo.Value = System.Configuration.ConfigurationManager.AppSettings("modo")
            ' The modo setting picks the five tab captions. PilotoEE blanks only T4, and PilotoCG
            ' keeps only T4 as "Clase Grabada". Any other value leaves the captions as the markup
            ' has them.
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
    ''' Returns the names of a document's client file and server file, but only when its row matches
    ''' both the given id and the session evaluation and its file exists on disk. The script uses
    ''' __ano, __eval and __servidor to locate the file.
    ''' </summary>
    <WebMethod()>
    Public Shared Function DescargaDocumento(ByVal idDocumento As String) As String
        Dim sSalida As String = String.Empty
        Dim sPath As String = String.Empty
        Dim sNombreArchivoReal As String = String.Empty
        Dim sNombreArchivoServidor As String = String.Empty
        Dim sAno As String = String.Empty
        Dim BOID_TABLE As Integer = 296

        Try
            ' A non-numeric id throws here, and the Catch turns it into an "__error" response.
            Dim ID_DOCUMENTO As Integer = CInt(idDocumento)


            ' The BOSET is built once from the session's BOSession and reused by later calls.
            ' EliminarDocumento keeps it under the same key.
            If (CType(HttpContext.Current.Session(BOID_TABLE & "_Boset"), BOSET) Is Nothing) Then
                HttpContext.Current.Session(BOID_TABLE & "_Boset") =
                    CType(HttpContext.Current.Session("MySession"), BOSession).GetBoset(BOID_TABLE, True)
            End If

            Dim IdEval As Integer = CInt(HttpContext.Current.Session("IdEvaluacion"))
            Dim boDocumento As BOSET = CType(HttpContext.Current.Session(BOID_TABLE & "_Boset"), BOSET)
            ' Reset clears what an earlier call left in the shared BOSET before the new filter is
            ' applied.
            boDocumento.Reset()
            ' The evaluation id is added to the filter, so a document id from another evaluation
            ' matches no row and gives the "no documents" error.
            boDocumento.SearchFilter = "ID_DOCUMENTO = " & ID_DOCUMENTO.ToString() & " AND ID_EVALUACION = " & IdEval.ToString()
            boDocumento.FillBoset(4)

            If boDocumento.RowCount > 0 Then

                sAno = CStr(HttpContext.Current.Session("AnoPeriodo"))
                ' The folder is PathDocumento followed by the year, a backslash, the evaluation id
                ' and a backslash. For evaluation 15 it ends in "\15\", so PathDocumento must end
                ' with its own separator.
                sPath = System.Configuration.ConfigurationManager.AppSettings("PathDocumento") & sAno & "\" & IdEval & "\"
                sNombreArchivoReal = boDocumento.GetString("NOMBRE_DOCUMENTO_REAL")
                sNombreArchivoServidor = boDocumento.GetString("NOMBRE_DOCUMENTO_SERVIDOR")
                If (System.IO.File.Exists(sPath & sNombreArchivoServidor)) Then

                    ' The success answer has "__message" set to "Ok" and an empty "__error". The
                    ' file names are escaped, but the year and evaluation id are inserted as they
                    ' stand.
                    sSalida = "{""d"":{""__message"":""Ok"","
                    sSalida += """__error"":"""","
                    sSalida += """__ano"":""" & sAno & ""","
                    sSalida += """__eval"":""" & IdEval & ""","
                    sSalida += """__cliente"":" & Serialize(sNombreArchivoReal, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
                    sSalida += """__servidor"":" & Serialize(sNombreArchivoServidor, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
                Else
                    sSalida = "{""d"":{""__error"":" & Serialize("No se encuentra el archivo.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
                End If
            Else
                sSalida = "{""d"":{""__error"":" & Serialize("Docente no tiene documentos.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
            End If
        Catch ex As Exception
            sSalida = "{""d"":{""__error"":" & Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
        End Try
        Return sSalida

    End Function

    ''' <summary>
    ''' Deletes a document row and its file, updates progress with a stored procedure, and then
    ''' writes a backup row marked "ELIMINA" to the BOSET stored as "297_Boset". idApliccion selects
    ''' the session BOSET of the parent record, and Tabla names its "ID_" column.
    ''' </summary>
    <WebMethod()>
    Public Shared Function EliminarDocumento(ByVal idDocumento As String, ByVal idTabla As String, ByVal Tabla As String, ByVal idApliccion As String) As String

        Dim sSalida As String = String.Empty

        Dim sPath As String = String.Empty
        Dim sNombreArchivoServidor As String = String.Empty
        Dim sAno As String = String.Empty
        Dim boServer_Doc_Actividades As BOSET
        Dim boRespaldo_Doc_Actividades As BOSET
        Dim boPadre As BOSET

        Dim BOID_TABLE As Integer = 296
        Dim BOID_TABLE_BAK As Integer = 297

        ' CHequeo las Boset del Documento
        If (CType(HttpContext.Current.Session(BOID_TABLE & "_Boset"), BOSET) Is Nothing) Then
            HttpContext.Current.Session(BOID_TABLE & "_Boset") =
                CType(HttpContext.Current.Session("MySession"), BOSession).GetBoset(BOID_TABLE, True)
        End If
        If (CType(HttpContext.Current.Session(BOID_TABLE_BAK & "_Boset"), BOSET) Is Nothing) Then
            HttpContext.Current.Session(BOID_TABLE_BAK & "_Boset") =
                CType(HttpContext.Current.Session("MySession"), BOSession).GetBoset(BOID_TABLE_BAK, True)
        End If

        boRespaldo_Doc_Actividades = CType(HttpContext.Current.Session(BOID_TABLE_BAK & "_Boset"), BOSET)
        boServer_Doc_Actividades = CType(HttpContext.Current.Session(BOID_TABLE & "_Boset"), BOSET)

        Try
            boPadre = CType(HttpContext.Current.Session(idApliccion & "_Boset"), BOSET)
            ' Valido que el idTabla a eliminar sea el mismo que tiene el BO de la sesion de control de acceso
            ' Porque Si no es el mismo el BO no tendria DOCTO repetido y por lo tanto estaria tratando de eliminar un registro en lun IdTabla que no es el correcto
            If boPadre IsNot Nothing AndAlso idTabla = boPadre.GetString("ID_" & Tabla) Then
                boServer_Doc_Actividades.Reset()
                Dim lIdDocumento As Integer = 0
                ' An unparsable id leaves lIdDocumento at 0. The filter then looks for document 0
                ' and normally falls through to "No existe el archivo".
                Integer.TryParse(idDocumento, lIdDocumento)
                Dim IdEval As Integer = CInt(HttpContext.Current.Session("IdEvaluacion"))
                boServer_Doc_Actividades.SearchFilter = "ID_DOCUMENTO = " & lIdDocumento.ToString() & " AND ID_EVALUACION = " & IdEval.ToString()
                boServer_Doc_Actividades.FillBoset(4)
                If boServer_Doc_Actividades.RowCount > 0 Then
                    sAno = CStr(HttpContext.Current.Session("AnoPeriodo"))

                    sPath = System.Configuration.ConfigurationManager.AppSettings("PathDocumento") + sAno & "\" & IdEval & "\"
                    sNombreArchivoServidor = boServer_Doc_Actividades.GetString("NOMBRE_DOCUMENTO_SERVIDOR")
                    Dim lDataRow As DataRow
                    ' The backup row is filled from the current server row before the delete,
                    ' while those column values can still be read.
                    lDataRow = boRespaldo_Doc_Actividades.NewRow()

                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "ID_DOCUMENTO", boServer_Doc_Actividades.GetInteger("ID_DOCUMENTO"))
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "NOMBRE_TABLA", boServer_Doc_Actividades.GetString("NOMBRE_TABLA"))
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "ID_TABLA", boServer_Doc_Actividades.GetInteger("ID_TABLA"))
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "NOMBRE_CAMPO", boServer_Doc_Actividades.GetString("NOMBRE_CAMPO"))
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "ID_EVALUACION", boServer_Doc_Actividades.GetInteger("ID_EVALUACION"))
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "NOMBRE_DOCUMENTO_REAL", boServer_Doc_Actividades.GetString("NOMBRE_DOCUMENTO_REAL"))
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "NOMBRE_DOCUMENTO_REAL_FORMATEADO", boServer_Doc_Actividades.GetString("NOMBRE_DOCUMENTO_REAL_FORMATEADO"))
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "NOMBRE_DOCUMENTO_SERVIDOR", boServer_Doc_Actividades.GetString("NOMBRE_DOCUMENTO_SERVIDOR"))
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "TIPO_MATERIAL", boServer_Doc_Actividades.GetString("TIPO_MATERIAL"))
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "PESO", boServer_Doc_Actividades.GetString("PESO"))
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "OPERACION", "ELIMINA")
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "ID_USR_ACTUALIZACION", boServer_Doc_Actividades.BOSession.UserID)
                    boRespaldo_Doc_Actividades.SetNewRow(lDataRow, "FECHA_ACTUALIZACION", boServer_Doc_Actividades.GetDBDate())
                    Dim sTabla As String
                    boServer_Doc_Actividades.BeginTransaction()
                    ' The table name is read before DeleteRow so it can name the stored procedure
                    ' that runs afterwards.
                    sTabla = boServer_Doc_Actividades.GetString("NOMBRE_TABLA")
                    If boServer_Doc_Actividades.DeleteRow(boServer_Doc_Actividades.CurrRow) = False Then
                        Throw New Exception(boServer_Doc_Actividades.ErrorMessage)
                    End If

                    ' Any failed delete or save is raised as an exception. The Catch then discards
                    ' changes and rolls back the open transaction.
                    If boServer_Doc_Actividades.Save(1, True, Nothing) = False Then
                        Throw New Exception(boServer_Doc_Actividades.ErrorMessage)
                    End If
                    ' Actualizo Archivos Cargados
                    Dim lParams(0) As BoParameter
                    lParams(0) = New BoParameter("@ID_EVALUACION", BoType.Integer, 32, IdEval)
                    ' The procedure name ends with the row's NOMBRE_TABLA value. For a value X it
                    ' calls PD_ACT_ESTADO_AVANCE_X with @ID_EVALUACION, inside the same
                    ' transaction.
                    boServer_Doc_Actividades.ExecuteSp("PD_ACT_ESTADO_AVANCE_" & sTabla, lParams)

                    ' The success answer is set before the commit. If the commit throws, the Catch
                    ' replaces it with the error message.
                    sSalida = "{""d"":{""__error"":"""","
                    sSalida += """__message"":""El archivo fue eliminado exitosamente.""}}"

                    ' The commit comes after the database delete and the stored procedure; the
                    ' file is removed only once the transaction is committed.
                    boServer_Doc_Actividades.CommitTransaction()
                    If System.IO.File.Exists(sPath & sNombreArchivoServidor) Then
                        System.IO.File.Delete(sPath & sNombreArchivoServidor)
                    End If
                    ' The backup is written after the commit and the file deletion. If it fails,
                    ' the response carries the backup error even though the document is already
                    ' gone, and RejectChanges clears only the backup BOSET.
                    If boRespaldo_Doc_Actividades.AddRowToDataset(lDataRow, ARTD.Ninguna, Nothing) = False Then
                        ' si hay error en la inserción en la tabla de respaldo 
                        ' descartamos los cambios del respaldo y cortocircuitamos la rutina
                        Dim sError As String = boRespaldo_Doc_Actividades.ErrorMessage
                        sSalida = "{""d"":{""__error"":" & Serialize(sError, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
                        sSalida += """__message"":""""}}"

                        boRespaldo_Doc_Actividades.RejectChanges()
                        Return sSalida
                    End If
                    ' A failed backup save also replaces the success answer with the error.
                    ' Execution then reaches the single Return at the end.
                    If boRespaldo_Doc_Actividades.Save(1, True, Nothing) = False Then
                        ' descartamos los cambios del respaldo
                        Dim sError As String = boRespaldo_Doc_Actividades.ErrorMessage
                        sSalida = "{""d"":{""__error"":" & Serialize(sError, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
                        sSalida += """__message"":""""}}"

                        boRespaldo_Doc_Actividades.RejectChanges()
                    End If
                Else
                    ' No row matched the id and the session evaluation, so nothing is changed.
                    sSalida = "{""d"":{""__error"":""No existe el archivo que desea eliminar."","
                    sSalida += """__message"":""""}}"
                End If
            Else
                ' This message is returned when the parent BOSET is missing from the session or
                ' its id differs from idTabla.
                sSalida = "{""d"":{""__error"":" & Serialize("Esta sesión expiró. Existe una sesión activa en otra pestaña.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
                sSalida += """__message"":""""}}"
            End If
        Catch ex As Exception
            sSalida = "{""d"":{""__error"":" & Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & ","
            sSalida += """__message"":""""}}"
            ' Pending row changes are discarded before the rollback. The rollback runs only if the
            ' session is still in a transaction, because a failure after the commit leaves none
            ' open.
            boServer_Doc_Actividades.RejectChanges()
            If boServer_Doc_Actividades.BOSession.IsOnTransaction Then
                boServer_Doc_Actividades.RollbackTransaction(True)
            End If
        End Try
        Return sSalida
    End Function
    ''' <summary>
    ''' Compares the evaluation id held by the client with the session value and returns "__Estado"
    ''' "S" when they are equal and "N" otherwise. This lets the script notice that another tab has
    ''' switched the session's evaluation.
    ''' </summary>
    <WebMethod()>
    Public Shared Function validar_evaluacion(ByVal idEvaluacion As String) As String
        Dim Salida As String = String.Empty

        If idEvaluacion = HttpContext.Current.Session("IdEvaluacion") Then
            Salida = "{""d"":{""__Estado"":""S""}}"
        Else
            Salida = "{""d"":{""__Estado"":""N""}}"
        End If
        Return Salida

    End Function
    ''' <summary>
    ''' Script-side counterpart of the Page_Load check. "AE" and "PF" return an empty "__error" when
    ''' Utilities.fnValidarIngreso allows entry, or otherwise a message with the session start date
    ''' for that form.
    ''' </summary>
    <WebMethod()>
    Public Shared Function fnValidarIngreso(ByVal _Ficha) As String
        Dim sSalida As String = String.Empty
        Try
            ' Both dates are read before the Select, so a session value that cannot be converted
            ' to Date fails even for the other form and ends in the Catch.
            Dim fecha_inicioAE As Date = HttpContext.Current.Session("fecha_InicioAE")
            Dim fecha_inicioPF As Date = HttpContext.Current.Session("fecha_InicioPF")

            Select Case _Ficha
                Case "AE"
                    If Utilities.fnValidarIngreso(_Ficha) Then
                        sSalida = "{""d"":{""__error"":""""}}"
                    Else
                        Dim lista() As String
                        ' "dd MMMMM" gives the two-digit day, a space and the full month name in
                        ' the current culture. Split yields the day at index 0 and the month at
                        ' index 1, which fill "del <day> de <month>".
                        lista = Split(fecha_inicioAE.ToString("dd MMMMM"), " ")
                        sSalida = "{""d"":{""__error"":" & Serialize("Disponible a partir del " & lista(0) & " de " & lista(1) & ". Le recomendamos avanzar revisando el Manual Autoevaluación.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
                    End If
                Case "PF"
                    If Utilities.fnValidarIngreso(_Ficha) Then
                        sSalida = "{""d"":{""__error"":""""}}"
                    Else
                        Dim lista() As String
                        lista = Split(fecha_inicioPF.ToString("dd MMMMM"), " ")
                        sSalida = "{""d"":{""__error"":" & Serialize("Disponible a  partir del " & lista(0) & " de " & lista(1) & ". Le recomendamos avanzar revisando el Manual Portafolio.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"

                    End If

            End Select
        Catch ex As Exception
            sSalida = "{""d"":{""__error"":" & Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "}}"
        Finally

        End Try
        ' A Ficha value other than "AE" or "PF" matches no Case, and an empty string is returned.
        Return sSalida
    End Function
End Class
