Imports System.IO
Imports System.Web.SessionState
Imports Newtonsoft.Json
Imports Solex.Base.Comun
Imports Solex.Base.DataAccess

' Receives the file that cargar_documento posts from Tarea2, Tarea4 or T5: stores it under
' PathDocumento<Año>/<IdEvaluacion>/, adds its PD_DOCUMENTO row (rec_ID_DOCUMENTO = 0) or replaces the
' file of an existing one, and runs PD_ACT_ESTADO_AVANCE_<tabla>, as Fichas.EliminarDocumento does in reverse.
Public Class SubirDocumento
    Implements IHttpHandler, IRequiresSessionState

    ''' <summary>
    ''' Returning False makes ASP.NET create a new handler for each request instead of pooling this
    ''' one.
    ''' </summary>
    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Const ID_APLICACION As Integer = 296
        Dim Resultado As String
        Dim Nuevo As String = String.Empty
        Dim Guardado As Boolean = False
        Dim documento As BOSET = Nothing

        Try
            Dim Tabla As String = context.Request.Form("rec_NOMBRE_TABLA")
            Dim idTabla As String = context.Request.Form("rec_ID_TABLA")
            Dim idDocumento As Integer = CInt(context.Request.Form("rec_ID_DOCUMENTO"))
            Dim archivo As HttpPostedFile = context.Request.Files("archivo")
            ' The posted Id_Aplicacion picks which application's BOSET in the session holds the
            ' task row that the page is editing.
            Dim tarea = CType(context.Session(context.Request.Form("Id_Aplicacion") & "_Boset"), BOSET)

            ' The page must still show the task row the session holds (same check as EliminarDocumento).
            If tarea Is Nothing OrElse idTabla <> tarea.GetString("ID_" & Tabla) Then
                Throw New Exception("Esta sesión expiró. Existe una sesión activa en otra pestaña.")
            End If

            ' The document BOSET of application 296 is built once per session and reused. Writing
            ' to the session here depends on the class implementing IRequiresSessionState.
            If context.Session(ID_APLICACION & "_Boset") Is Nothing Then
                context.Session(ID_APLICACION & "_Boset") = CType(context.Session("MySession"), BOSession).GetBoset(ID_APLICACION, True)
            End If
            documento = CType(context.Session(ID_APLICACION & "_Boset"), BOSET)

            Dim Evaluacion As Integer = CInt(context.Session("IdEvaluacion"))
            Dim Carpeta As String = System.Configuration.ConfigurationManager.AppSettings("PathDocumento") & context.Session("AnoPeriodo") & "/" & Evaluacion & "/"
            Dim NombreReal As String = Path.GetFileName(archivo.FileName)
            ' For Tabla "T5" and the upload "C:\x\informe.pdf", this gives "T5_" plus a 17-digit
            ' timestamp plus ".pdf". The millisecond stamp makes a replacement get a new name, so
            ' it never overwrites the previous file on disk.
            Dim NombreServidor As String = Tabla & "_" & DateTime.Now.ToString("yyyyMMddHHmmssfff") & Path.GetExtension(NombreReal)
            Dim Valores As New Dictionary(Of String, Object) From {
                {"NOMBRE_TABLA", Tabla}, {"ID_TABLA", CInt(idTabla)}, {"NOMBRE_CAMPO", context.Request.Form("rec_NOMBRE_CAMPO")},
                {"ID_EVALUACION", Evaluacion}, {"NOMBRE_DOCUMENTO_REAL", NombreReal}, {"NOMBRE_DOCUMENTO_REAL_FORMATEADO", NombreReal},
                {"NOMBRE_DOCUMENTO_SERVIDOR", NombreServidor}, {"TIPO_MATERIAL", context.Request.Form("tipoMaterial")},
                {"PESO", archivo.ContentLength}}

            documento.Reset()
            documento.SearchFilter = "ID_DOCUMENTO = " & idDocumento
            documento.SearchFilter = "ID_TABLA = " & CInt(idTabla)
            documento.FillBoset(4)
            Dim Anterior As String = String.Empty
            ' An id of 0 creates a new row. Any other id must match a read row, whose fields are
            ' overwritten after remembering the old server file name for deletion below.
            If idDocumento = 0 Then
                Dim fila As DataRow = documento.NewRow()
                For Each v In Valores
                    documento.SetNewRow(fila, v.Key, v.Value)
                Next
                If Not documento.AddRowToDataset(fila) Then
                    Throw New Exception(documento.ErrorMessage)
                End If
            ElseIf documento.RowCount > 0 Then
                Anterior = documento.GetString("NOMBRE_DOCUMENTO_SERVIDOR")
                For Each v In Valores
                    documento.SetString(v.Key, v.Value)
                Next
            Else
                Throw New Exception("No existe el archivo que desea reemplazar.")
            End If

            ' The file is written before Save. If Save or anything before it fails, the catch
            ' deletes this file, because Guardado is still False.
            Directory.CreateDirectory(Carpeta)
            Nuevo = Carpeta & NombreServidor
            Using destino As FileStream = File.Create(Nuevo)
                archivo.InputStream.CopyTo(destino)
            End Using
            If Not documento.Save(1, True, Nothing) Then
                Throw New Exception(documento.ErrorMessage)
            End If
            ' From here on the saved row names the new file, so the catch must keep it even if the
            ' stored procedure fails.
            Guardado = True

            Dim lParams(0) As BoParameter
            lParams(0) = New BoParameter("@ID_EVALUACION", BoType.Number, 32, Evaluacion)
            ' The procedure name is built from the posted table name, e.g.
            ' PD_ACT_ESTADO_AVANCE_T5.
            documento.ExecuteSp("PD_ACT_ESTADO_AVANCE_" & Tabla, lParams)

            ' The replaced file is deleted only after both the save and the status procedure have
            ' succeeded.
            If Anterior <> String.Empty AndAlso File.Exists(Carpeta & Anterior) Then
                File.Delete(Carpeta & Anterior)
            End If
            Resultado = "{""d"":{""__error"":"""",""__message"":""El archivo fue cargado exitosamente."","
            ' For a new document this is the ID_DOCUMENTO of the row just saved, which the page
            ' keeps for a later replacement.
            Resultado &= """__ID_DOCUMENTO"":""" & documento.GetInteger("ID_DOCUMENTO") & """}}"
        Catch ex As Exception
            If documento IsNot Nothing Then
                ' This discards unsaved edits in the session-held BOSET, so the next request does
                ' not start with them.
                documento.RejectChanges()
            End If
            If Not Guardado AndAlso Nuevo <> String.Empty AndAlso File.Exists(Nuevo) Then
                File.Delete(Nuevo)
            End If
            ' Only the error path escapes its text through Serialize; the success reply is built
            ' by hand from fixed text and an integer.
            Resultado = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        context.Response.ContentType = "application/json"
        context.Response.Write(Resultado)
    End Sub
End Class
