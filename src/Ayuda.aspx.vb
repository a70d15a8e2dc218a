' Builds a help page from rows of the FO_BANNER_MENU_VIEW table, held in a BOSET that is cached in
' the session. On the first load, Page_Load creates or reuses that BOSET, and CargarMenuPF fills
' it and writes a menu of modules and applications into divMenu. Each application link calls the
' CargarAcordeon web method from the browser. That method does not query again: it reads the table
' that CargarMenuPF filled in the same session, so it depends on the page having been loaded
' first.
Imports System.Web
Imports System.Web.Services
Imports Solex.Base.DataAccess
Imports Solex.Base.Comun
Imports Newtonsoft.Json

Public Class Ayuda
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Set in Page_Load; CargarMenuPF uses its own local copy taken from the session instead.
    ''' </summary>
    Dim myBoSet As BOSET
    Dim myBoSession As BOSession
    Dim Aplicacion_Id As Integer = 299
    Dim TablaMaestra As String = "FO_BANNER_MENU_VIEW"

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            myBoSession = CType(Session("MySession"), BOSession)
            ' The BOSET is created once per session under the key "299_Boset" and reused on later
            ' loads, so turning off ApplyFilter and ApplyTop only happens when it is created.
            If Session(Aplicacion_Id & "_Boset") Is Nothing Then
                Session(Aplicacion_Id & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Aplicacion_Id, True)
                CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyFilter = False
                CType(Session(Aplicacion_Id & "_Boset"), BOSET).ApplyTop = False
            End If
            myBoSet = CType(HttpContext.Current.Session(Aplicacion_Id & "_Boset"), BOSET)
            myBoSet.CurrentTable = TablaMaestra
            CargarMenuPF()
        End If
    End Sub

    ''' <summary>
    ''' Emits one header row each time MODULO changes and one link row each time APLICACION changes,
    ''' so the grouping relies on the SqlOrderBy sort keeping rows of one module and application
    ''' together.
    ''' </summary>
    Public Sub CargarMenuPF()
        Dim strHTML As String = String.Empty
        Dim ModuloAct As String = ""
        Dim AplicacionAct As String = ""
        Dim Aplicacion_Id As Integer = 299
        Dim myBoSet As BOSET = CType(HttpContext.Current.Session(Aplicacion_Id & "_Boset"), BOSET)
        ' Reset comes before FillBoset so the cached session BOSET is refilled from scratch with
        ' the new ordering.
        myBoSet.Reset()
        myBoSet.SqlOrderBy = "SEQ_MOD,ID_BANNER_MOD,SEQ_APLIC,ID_BANNER_APLIC,SEQ_DET"
        ' When no rows come back, strHTML stays empty and divMenu is cleared.
        If myBoSet.FillBoset(4) > 0 Then
            strHTML = String.Empty
            strHTML &= "<table width='100%' border='0' cellpadding='2' cellspacing='2'>"
            For J As Integer = 0 To myBoSet.RowCount - 1
                If ModuloAct <> myBoSet.GetString("MODULO") Then
                    strHTML &= "<tr>"
                    strHTML &= "<td colspan='2' class='pdAyudaModulo'>"
                    strHTML &= myBoSet.GetString("MODULO")
                    strHTML &= "</td>"
                    strHTML &= "</tr>"
                    ModuloAct = myBoSet.GetString("MODULO")
                    ' Clearing this makes the first application under a new module always get a
                    ' link, even if its name matches the last application of the previous module.
                    AplicacionAct = ""
                End If
                If AplicacionAct <> myBoSet.GetString("APLICACION") Then
                    strHTML &= "<tr>"
                    strHTML &= "<td style='width:5px'></td>"
                    strHTML &= "<td class='pdAyudaAplic'>"
                    ' Passes ID_BANNER_APLIC and the row index J to the client; for example, the
                    ' sixth row with ID 12 gives CargarAcordeon(12,5).
                    strHTML &= "<a href='javascript:CargarAcordeon(" + myBoSet.GetString("ID_BANNER_APLIC") + "," + J.ToString + ");' >" & myBoSet.GetString("APLICACION") & "</a>"
                    strHTML &= "</td>"
                    strHTML &= "</tr>"
                    AplicacionAct = myBoSet.GetString("APLICACION")
                End If
                myBoSet.NextRow()
            Next
            strHTML &= "</table>"
        End If
        divMenu.InnerHtml = strHTML
    End Sub

    <WebMethod()>
    Public Shared Function CargarAcordeon(idBanner As String) As String
        Dim idSerie As String = ""
        Dim Seccion As String = String.Empty
        Dim strHTML As String = String.Empty, strVideos As String = String.Empty
        '_____________________________________________________________________________________________
        Dim intAplicacion_Id As Integer = 299
        Dim dep As String = String.Empty
        Dim codDependencia As String = String.Empty
        Dim codInst As String = ""
        Dim result As String = String.Empty
        Try
            ' CInt throws on a non-numeric id, and the Catch turns that into an error response.
            Dim idBannerNumerico As Integer = CInt(idBanner)
            dep = CStr(HttpContext.Current.Session("Dependencia"))
            ' "PS" or "AD" maps to "PSAD". Anything else, including a missing session value, maps
            ' to "MUN".
            If dep = "PS" Or dep = "AD" Then
                codDependencia = "PSAD"
            Else
                codDependencia = "MUN"
            End If

            Dim myBoSet As BOSET = CType(HttpContext.Current.Session(intAplicacion_Id & "_Boset"), BOSET)

            Dim dtBanner As DataTable = myBoSet.Tables("FO_BANNER_MENU_VIEW")
            ' Rows whose DEPENDENCIA is empty apply to both groups, so they are kept together with
            ' the rows for the caller's group.
            Dim drvBanner As DataRow() = dtBanner.Select("ID_BANNER_APLIC = " & idBanner.ToString & " AND DEPENDENCIA in ('','" & codDependencia & "')")

            codInst = CStr(HttpContext.Current.Session("CodNivel"))
            strHTML = "<div id='divDetalleAyuda'>"
            For Each drw As DataRow In drvBanner
                strHTML &= "<h3>" & drw("TITULO") & "</h3>"
                strHTML &= "<div>"
                If codDependencia = "MUN" Then
                    If drw("TITULO") = "Borrador Word" Then
                        If drw("DETALLE").ToString.Contains("@borrador_word") Then
                            If codInst = "EMTP" Then
                                ' The replacement is written back into the cached session row.
                                ' Later calls in the same session then find no placeholder and
                                ' keep the first file name chosen.
                                drw("DETALLE") = drw("DETALLE").ToString.Replace("@borrador_word", "Borrador_Portafolio_TP_2019.docx")
                            Else
                                drw("DETALLE") = drw("DETALLE").ToString.Replace("@borrador_word", "Borrador_Portafolio_NOTP_2019.docx")
                            End If
                        End If
                    End If
                Else

                    If drw("TITULO") = "Borrador Word" Then
                        If drw("DETALLE").ToString.Contains("@borrador_word") Then
                            If codInst = "EMTP" Then
                                drw("DETALLE") = drw("DETALLE").ToString.Replace("@borrador_word", "Borrador_PortafolioPSAD_TP_2019.docx")
                            Else
                                drw("DETALLE") = drw("DETALLE").ToString.Replace("@borrador_word", "Borrador_PortafolioPSAD_2019.docx")
                            End If
                        End If
                    End If

                End If

                ' This placeholder is replaced for both dependency groups.
                If drw("TITULO") = "Descargar Formulario de Autorización Uso y Almacenamiento de Datos 2019" Then
                    If drw("DETALLE").ToString.Contains("@autorizacion_pdf") Then
                        drw("DETALLE") = drw("DETALLE").ToString.Replace("@autorizacion_pdf", "Formulario_autorizacion_2019.pdf")
                    End If
                End If

                strHTML &= "<p style='text-align: justify;'>" & drw("DETALLE") & "</p>"
                strHTML &= "</div>"
                myBoSet.NextRow()
            Next
            strHTML &= "</div>"

            ' The JSON is assembled by hand around Utilities.Serialize, which is given
            ' Newtonsoft's EscapeHtml handling for the embedded strings.
            result = "{""d"":{""__error"":" + Utilities.Serialize("", StringEscapeHandling.EscapeHtml) + ","
            result = result + """__PregFrecuente"":" + Utilities.Serialize(strHTML, StringEscapeHandling.EscapeHtml) + "}}"

        Catch ex As Exception
            ' On any exception the __PregFrecuente field is left out, so the client must check
            ' __error first.
            result = "{""d"":{""__error"":" + Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) + "}}"
        End Try
        Return result
    End Function

End Class
