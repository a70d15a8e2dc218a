' Stand-in for the common helpers of the maker's library (Solex.Base.Comun), which cannot be had.
' Written from what the site's code calls: JSON text for the hand-built replies, access and opening-date
' checks, rowstamp text, text clean-up, the name/value pairs that page methods receive, and a log file.
Imports System.Collections
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Web
Imports Newtonsoft.Json

Namespace Solex.Base.Comun

    Public Class Utilities

        ''' <summary>The value as JSON, strings with their quotes.</summary>
        Public Shared Function Serialize(ByVal value As Object, Optional ByVal esc As StringEscapeHandling = StringEscapeHandling.Default) As String
            Return JsonConvert.SerializeObject(value, New JsonSerializerSettings With {.StringEscapeHandling = esc})
        End Function

        ''' <summary>
        ''' After a closing date: ht(clave) stays "E" (may edit) only when the teacher's TIPO_ACCESO has
        ''' "E" at the position of that section (0 = AE, 1..5 = T1..T5); otherwise it becomes "V" (view only).
        ''' </summary>
        Public Shared Sub CalcularTipoAcceso(ByVal ht As Hashtable, ByVal tipoAcceso As String, ByVal clave As String, ByVal posicion As Integer)
            If tipoAcceso IsNot Nothing AndAlso tipoAcceso.Length > posicion AndAlso Char.ToUpperInvariant(tipoAcceso(posicion)) = "E"c Then
                ht(clave) = "E"
            Else
                ht(clave) = "V"
            End If
        End Sub

        ''' <summary>The rowversion bytes as Base64; "" when there is none.</summary>
        Public Shared Function RowstampToString(ByVal rowstamp As Object) As String
            If rowstamp Is Nothing OrElse IsDBNull(rowstamp) Then Return ""
            If TypeOf rowstamp Is Byte() Then Return Convert.ToBase64String(CType(rowstamp, Byte()))
            Return rowstamp.ToString()
        End Function

        ''' <summary>Whether the section is open today: "AE" from fecha_InicioAE, the portfolio (PF, T1..T5) from fecha_InicioPF.</summary>
        Public Shared Function fnValidarIngreso(ByVal ficha As Object) As Boolean
            Dim clave = If(UCase(CStr(ficha)) = "AE", "fecha_InicioAE", "fecha_InicioPF")
            Dim inicio = HttpContext.Current.Session(clave)
            Return inicio Is Nothing OrElse DateTime.Today >= CDate(inicio).Date
        End Function

        ''' <summary>A file-name-safe text: accents dropped, only letters, digits, "_", "-" and "." kept.</summary>
        Public Shared Function ReplaceCharFreak(ByVal s As String) As String
            Dim sb As New StringBuilder()
            For Each ch In If(s, "").Normalize(NormalizationForm.FormD)
                If CharUnicodeInfo.GetUnicodeCategory(ch) = UnicodeCategory.NonSpacingMark Then Continue For
                If (ch < ChrW(128) AndAlso Char.IsLetterOrDigit(ch)) OrElse ch = "_"c OrElse ch = "-"c OrElse ch = "."c Then sb.Append(ch)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Typed text without the control characters 0 to 31 other than tab, line feed and carriage return.</summary>
        Public Function ReplaceCharEspeciales(ByVal s As String) As String
            Dim sb As New StringBuilder()
            For Each ch In If(s, "")
                If ch >= " "c OrElse ch = vbTab OrElse ch = vbLf OrElse ch = vbCr Then sb.Append(ch)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Stored text for report HTML: control characters dropped, "&lt;" "&gt;" written as &amp;lt / &amp;gt, CR as &lt;br&gt;.</summary>
        Public Function TextToHtml(ByVal s As String) As String
            Return ReplaceCharEspeciales(s).Replace("<", "&lt").Replace(">", "&gt").Replace(vbCr, "<br>")
        End Function
    End Class

    Public Module CadenaExtensionMethods
        <Extension()>
        Public Function ReplaceCharFreak(ByVal s As String) As String
            Return Utilities.ReplaceCharFreak(s)
        End Function
    End Module

    ''' <summary>One field that a page method receives from the browser ({name, value}).</summary>
    Public Class NameValue
        Public Property name As String
        Public Property value As String
    End Class

    Public Module NameValueExtensionMethods
        ''' <summary>The value of the first field with that name (any case); "" when there is none.</summary>
        <Extension()>
        Public Function Form(ByVal formVars() As NameValue, ByVal name As String) As String
            For Each nv In If(formVars, New NameValue() {})
                If nv IsNot Nothing AndAlso String.Equals(nv.name, name, StringComparison.OrdinalIgnoreCase) Then Return If(nv.value, "")
            Next
            Return ""
        End Function
    End Module

    Public Class cLog
        Private Shared ReadOnly cerrojo As New Object()

        ''' <summary>Appends a timestamped line to App_Data\cLog.txt of the site (the temp folder outside a site); never throws.</summary>
        Public Shared Sub WriteMessage(ByVal message As String)
            Try
                Dim carpeta = If(HttpRuntime.AppDomainAppPath IsNot Nothing, Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data"), Path.GetTempPath())
                SyncLock cerrojo
                    Directory.CreateDirectory(carpeta)
                    File.AppendAllText(Path.Combine(carpeta, "cLog.txt"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & Environment.NewLine)
                End SyncLock
            Catch
            End Try
        End Sub
    End Class

End Namespace
