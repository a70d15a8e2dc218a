' Stand-in for the service that turns the progress reports into PDF (the real one is not to be had).
' It watches the report folders, pathDescargarPDFAE, pathDescargarPDFPF and pathDescargarPDFCOPIA of the
' site's web.config (or the folders given as arguments), converts each new "HHmmss_<name>.docx" there with
' LibreOffice (soffice --headless --convert-to pdf) and leaves "<name>.pdf" beside it, the name the site
' waits for; the .docx is then deleted.
' Usage: PdfService [site folder holding web.config | path of web.config | folder to watch ...]
' (default: src, the site folder; relative paths in the config are relative to the config's folder)
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml.Linq

Module PdfService

    Private ReadOnly Claves As String() = {"pathDescargarPDFAE", "pathDescargarPDFPF", "pathDescargarPDFCOPIA"}
    Private ReadOnly Fallidos As New HashSet(Of String)
    Private ReadOnly Perfil As String = Path.Combine(Path.GetTempPath(), "pdfservice-perfil")

    Sub Main(args As String())
        Dim carpetas As New List(Of String)
        Dim config = If(args.Length = 0, "src", args(0))
        If File.Exists(Path.Combine(config, "web.config")) Then config = Path.Combine(config, "web.config")
        If config.EndsWith(".config", StringComparison.OrdinalIgnoreCase) Then
            carpetas.AddRange(CarpetasDe(config))
        Else
            carpetas.AddRange(args.Select(Function(a) Path.GetFullPath(a.Replace("\"c, "/"c))))
        End If
        Console.WriteLine("PdfService: watching " & String.Join(", ", carpetas))
        Do
            For Each carpeta In carpetas
                If Not Directory.Exists(carpeta) Then Continue For
                For Each docx In Directory.GetFiles(carpeta, "*.docx")
                    If Fallidos.Contains(docx) Then Continue For
                    Try
                        Convertir(docx)
                    Catch ex As Exception
                        Console.WriteLine(Now.ToString("s") & " " & docx & ": " & ex.Message)
                        Fallidos.Add(docx)
                    End Try
                Next
            Next
            Thread.Sleep(500)
        Loop
    End Sub

    Private Function CarpetasDe(config As String) As IEnumerable(Of String)
        Dim raiz = Path.GetDirectoryName(Path.GetFullPath(config))
        Dim ajustes = XDocument.Load(config).Descendants("appSettings").Elements("add")
        Return Claves.Select(Function(clave) ajustes.First(Function(a) String.Equals(CStr(a.Attribute("key")), clave, StringComparison.OrdinalIgnoreCase))) _
                     .Select(Function(a) Path.GetFullPath(Path.Combine(raiz, CStr(a.Attribute("value")).Replace("\"c, "/"c))))
    End Function

    ' "140509_2024_12345678_AvanceAE.docx" becomes "2024_12345678_AvanceAE.pdf". LibreOffice writes into a
    ' private folder first; the PDF is renamed into place whole, so the site never reads a half-written one.
    Private Sub Convertir(docx As String)
        Dim carpeta = Path.GetDirectoryName(docx)
        Dim nombre = Regex.Match(Path.GetFileNameWithoutExtension(docx), "^\d{6}_(.+)$")
        If Not nombre.Success Then
            Fallidos.Add(docx)
            Return
        End If
        Dim salida = Path.Combine(Path.GetTempPath(), "pdfservice-" & Environment.ProcessId)
        Directory.CreateDirectory(salida)
        Dim inicio As New ProcessStartInfo("soffice")
        For Each a In {"--headless", "-env:UserInstallation=file://" & Perfil, "--convert-to", "pdf", "--outdir", salida, docx}
            inicio.ArgumentList.Add(a)
        Next
        inicio.RedirectStandardOutput = True
        inicio.RedirectStandardError = True
        Using p = Process.Start(inicio)
            p.StandardOutput.ReadToEndAsync()
            p.StandardError.ReadToEndAsync()
            If Not p.WaitForExit(60000) Then p.Kill(True)
        End Using
        Dim pdf = Path.Combine(salida, Path.GetFileNameWithoutExtension(docx) & ".pdf")
        If Not File.Exists(pdf) Then
            Console.WriteLine(Now.ToString("s") & " could not convert " & docx)
            Fallidos.Add(docx)
            Return
        End If
        Dim destino = Path.Combine(carpeta, nombre.Groups(1).Value & ".pdf")
        File.Copy(pdf, destino & ".part", True)
        File.Move(destino & ".part", destino, True)
        File.Delete(pdf)
        File.Delete(docx)
        Console.WriteLine(Now.ToString("s") & " " & destino)
    End Sub

End Module
