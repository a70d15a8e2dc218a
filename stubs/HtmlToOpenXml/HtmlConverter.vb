' Stand-in for the third-party HTML-to-Word converter (NotesFor.HtmlToOpenXml), which the package
' feed does not serve. It holds only what ClassAvancePFAE calls: New HtmlConverter(mainPart) and
' Parse(html). It reads the HTML that TextToHtml writes (plain text, &lt / &gt with or without the
' semicolon, <br> line breaks) and returns one Word paragraph whose runs are split by breaks.
' Other tags are dropped and their text kept.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Wordprocessing

Namespace NotesFor.HtmlToOpenXml

    Public Class HtmlConverter

        Private ReadOnly mainPart As MainDocumentPart

        Public Sub New(ByVal mainPart As MainDocumentPart)
            Me.mainPart = mainPart
        End Sub

        Public Function Parse(ByVal html As String) As IList(Of OpenXmlCompositeElement)
            Dim paragraph As New Paragraph()
            Dim lines = Regex.Split(If(html, ""), "<br\s*/?>", RegexOptions.IgnoreCase)
            For i As Integer = 0 To lines.Length - 1
                Dim run As New Run()
                If i > 0 Then run.Append(New Break())
                run.Append(New Text(Decode(lines(i))) With {.Space = SpaceProcessingModeValues.Preserve})
                paragraph.Append(run)
            Next
            Return New List(Of OpenXmlCompositeElement) From {paragraph}
        End Function

        Private Shared Function Decode(ByVal text As String) As String
            text = Regex.Replace(text, "<[^>]*>", "")
            text = Regex.Replace(text, "[\r\n]+", " ")
            text = Regex.Replace(text, "&lt;?", "<")
            text = Regex.Replace(text, "&gt;?", ">")
            text = text.Replace("&quot;", """").Replace("&nbsp;", " ")
            Return text.Replace("&amp;", "&").Trim()
        End Function

    End Class

End Namespace
