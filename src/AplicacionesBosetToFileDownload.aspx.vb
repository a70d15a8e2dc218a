Imports System.Web.UI

Partial Public Class AplicacionesBosetToFileDownload
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Page_Load reads Tipo and NombreServidor from the posted form and picks a folder from the app
    ''' settings for each Tipo value. It then maps the file extension to a content type and streams
    ''' the file only when the file exists, lies inside that folder, and the folder lies inside
    ''' raizArchivo.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim nombreArchivo As String = String.Empty
        Dim rutaArchivo As String = String.Empty
        Dim raizArchivo As String = Nothing
        Dim extensionArchivo As String = String.Empty
        Dim NombreServidor As String = String.Empty
        Dim ruta As String = String.Empty
        Dim Tipo As String = String.Empty
        Dim Ano As String = String.Empty

        Try

            ' A missing form field makes ToString throw on Nothing; the Catch below rethrows it,
            ' and the Finally still ends the response.
            Tipo = Request.Form("Tipo").ToString
            NombreServidor = Request.Form("NombreServidor").ToString
            If Tipo = "0" Then
                Ano = Request.Form("Ano").ToString
                raizArchivo = System.Configuration.ConfigurationManager.AppSettings("PathDocumento")
                ' Tipo 0 builds PathDocumento + Ano + "/" + Evaluacion + "/", the same layout
                ' Fichas.DescargaDocumento uses when it checks that a document file exists.
                rutaArchivo = raizArchivo + Ano + "/" + Request.Form("Evaluacion").ToString + "/"
            ElseIf Tipo = "1" Then

                rutaArchivo = System.Configuration.ConfigurationManager.AppSettings("PathAyudaDocente")
            ElseIf Tipo = "2" Then
                rutaArchivo = System.Configuration.ConfigurationManager.AppSettings("pathExcel")
            ElseIf Tipo = "3" Then
                Ano = Request.Form("Ano").ToString
                raizArchivo = System.Configuration.ConfigurationManager.AppSettings("pathInformePdf")
                ' Tipo 3 and 4 append a backslash instead of a slash; GetFullPath in EstaDentroDe
                ' normalises both separators on Windows.
                rutaArchivo = raizArchivo + Ano & "\"
            ElseIf Tipo = "4" Then
                Ano = Request.Form("Ano").ToString
                raizArchivo = System.Configuration.ConfigurationManager.AppSettings("PathResolucionesCCE")
                rutaArchivo = raizArchivo + Ano & "\"

            ElseIf Tipo = "5" Then

                rutaArchivo = System.Configuration.ConfigurationManager.AppSettings("pathInformeRtf")
            ElseIf Tipo = "6" Then

                rutaArchivo = System.Configuration.ConfigurationManager.AppSettings("pathReporteRtf")
            ElseIf Tipo = "7" Then
                rutaArchivo = System.Configuration.ConfigurationManager.AppSettings("pathInformeComunaRtf")
            ElseIf Tipo = "8" Then
                rutaArchivo = System.Configuration.ConfigurationManager.AppSettings("pathInformeEstablecimientoRtf")
            ElseIf Tipo = "9" Then
                rutaArchivo = System.Configuration.ConfigurationManager.AppSettings("pathCartaOpcionalidad")
            End If

            ' For Tipo values without a separate root, the root becomes the folder itself, so the
            ' second containment check holds for any non-empty folder. A Tipo outside 0 to 9
            ' leaves both values empty, so EstaDentroDe returns False and nothing is sent.
            If raizArchivo Is Nothing Then
                raizArchivo = rutaArchivo
            End If

            Dim ArchivoADescargar As New System.IO.FileInfo(rutaArchivo + NombreServidor)

            ' Extension includes the dot and the comparisons are case-sensitive, so ".PDF" or an
            ' unlisted extension falls through to text/plain.
            If ArchivoADescargar.Extension = ".docx" Then
                extensionArchivo = "application/vnd.openxmlformats-officedocument.wordprocessingml.document"
            ElseIf ArchivoADescargar.Extension = ".doc" Then
                extensionArchivo = "application/msword"
            ElseIf ArchivoADescargar.Extension = ".xlsx" Then
                extensionArchivo = "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"
            ElseIf ArchivoADescargar.Extension = ".xls" Then
                extensionArchivo = "application/vnd.ms-excel"
            ElseIf ArchivoADescargar.Extension = ".pptx" Then
                extensionArchivo = "application/vnd.openxmlformats-officedocument.presentationml.presentation"
            ElseIf ArchivoADescargar.Extension = ".ppt" Then
                extensionArchivo = "application/vnd.ms-powerpoint"
            ElseIf ArchivoADescargar.Extension = ".jpg" Then
                extensionArchivo = "image/jpeg"
            ElseIf ArchivoADescargar.Extension = ".jpeg" Then
                extensionArchivo = "image/jpeg"
            ElseIf ArchivoADescargar.Extension = ".pdf" Then
                extensionArchivo = "application/pdf"
            ElseIf ArchivoADescargar.Extension = ".rar" Then
                extensionArchivo = "application/octet-stream"
            ElseIf ArchivoADescargar.Extension = ".zip" Then
                extensionArchivo = "application/x-zip-compressed"
            ElseIf ArchivoADescargar.Extension = ".rtf" Then
                extensionArchivo = "application/rtf"
            Else
                extensionArchivo = "text/plain"
            End If

            ' If any of the three conditions fails, no headers or body are written and the Finally
            ' ends an empty response.
            If ArchivoADescargar.Exists = True AndAlso EstaDentroDe(ArchivoADescargar.FullName, rutaArchivo) AndAlso EstaDentroDe(rutaArchivo, raizArchivo) Then
                nombreArchivo = Request.Form("NombreCliente").ToString
                ' The client-facing name comes from NombreCliente as posted, independent of the
                ' stored server name.
                Response.AddHeader("Content-Disposition", "attachment; filename=" + nombreArchivo)
                Response.AddHeader("Content-Length", ArchivoADescargar.Length.ToString)
                Response.ContentType = extensionArchivo
                Response.TransmitFile(ArchivoADescargar.FullName)
            End If

        Catch ex As Exception
            ' Only the message carries over into the new exception; the original type and stack
            ' trace are not kept.
            Throw New Exception(ex.Message)
        Finally
            ' Runs on every path, including after the Catch rethrows, so no page markup is
            ' appended after the transmitted file.
            Response.End()
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when ruta, resolved to a full path, equals carpeta or sits below it, using
    ''' ordinal case-insensitive comparison. For example, with carpeta "C:\a\b", the path
    ''' "C:\a\b\x.pdf" passes, "C:\a\bc\x.pdf" fails because of the appended separator, and
    ''' "C:\a\b\..\c.pdf" fails after resolving to "C:\a\c.pdf".
    ''' </summary>
    Private Shared Function EstaDentroDe(ByVal ruta As String, ByVal carpeta As String) As Boolean
        ' An empty or Nothing folder never contains anything, which is how unmatched Tipo values
        ' are refused.
        If String.IsNullOrEmpty(carpeta) Then Return False
        Dim separador As String = System.IO.Path.DirectorySeparatorChar.ToString()
        Dim baseCompleta As String = System.IO.Path.GetFullPath(carpeta)
        ' The trailing separator stops a sibling folder that merely shares a prefix from matching.
        If Not baseCompleta.EndsWith(separador) Then
            baseCompleta &= separador
        End If
        ' An empty ruta is resolved as "." (the process current directory).
        Dim rutaCompleta As String = System.IO.Path.GetFullPath(If(String.IsNullOrEmpty(ruta), ".", ruta))
        ' Covers ruta naming the folder itself without a trailing separator, for example when
        ' raizArchivo equals rutaArchivo.
        If Not rutaCompleta.EndsWith(separador) AndAlso String.Equals(rutaCompleta & separador, baseCompleta, StringComparison.OrdinalIgnoreCase) Then
            Return True
        End If
        Return rutaCompleta.StartsWith(baseCompleta, StringComparison.OrdinalIgnoreCase)
    End Function


End Class
