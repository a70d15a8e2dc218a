' Page and page method that look up a teacher by RUT and load their current-period evaluation data
' into session state. Page_Load makes sure the session holds a BOSET for application 15. The
' shared SeleccionarDocente method reuses that BOSET to find the teacher, then query the
' evaluation row. It stores the result in many session keys and an access map. It answers with a
' hand-built JSON string whose "__error" field is empty on success.
Imports System.Web
Imports System.Web.Security.AntiXss
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Newtonsoft.Json
Imports Solex.Base.Comun
Imports Solex.Base.DataAccess


''' <summary>
''' Reads and writes session keys under the "15_Boset", "MySession" and teacher-related names, so
''' other pages sharing the session see the same values.
''' </summary>
Public Class Seleccionar
    Inherits System.Web.UI.Page
    Private myBoSet As BOSET
    Private myBoSession As BOSession
    'Aqui hay que especificar de que aplicación es esta Pantalla, estos valores se encuentran
    'en la tabla BO_APLICACIONES
    Private Id_Aplicacion As Integer = 15

    ''' <summary>
    ''' Creates the BOSET once per session and caches it under the application id. Later loads and
    ''' the page method reuse the same instance, so changes to its filter or page size carry over
    ''' between requests.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        myBoSession = CType(Session("MySession"), BOSession)
        ' Filtering and TOP are switched off only when the BOSET is first created; an existing
        ' cached instance keeps whatever flags it already has.
        If Session(Id_Aplicacion & "_Boset") Is Nothing Then
            Session(Id_Aplicacion & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Id_Aplicacion, True)
            CType(Session(Id_Aplicacion & "_Boset"), BOSET).ApplyFilter = False
            CType(Session(Id_Aplicacion & "_Boset"), BOSET).ApplyTop = False
        End If
        myBoSet = CType(Session(Id_Aplicacion & "_Boset"), BOSET)

        If Not Me.Page.IsPostBack Then

        End If
    End Sub

    ''' <summary>
    ''' Being shared, the method cannot see the page fields, so it repeats the application id and
    ''' reads the BOSET back from session. If Page_Load never ran in this session, myBoSet is
    ''' Nothing and the first call on it fails inside the Try.
    ''' </summary>
    <System.Web.Services.WebMethod()>
    Public Shared Function SeleccionarDocente(ByVal rut As String) As String
        Dim rtn As String
        Dim cad As String = String.Empty
        Dim Id_Aplicacion As Integer = 15
        Dim daReader As SqlClient.SqlDataReader
        Dim myBoSet As BOSET = CType(HttpContext.Current.Session(Id_Aplicacion & "_Boset"), BOSET)

        rtn = String.Empty

        Dim Objdoc As New Hashtable
        Dim existe As Boolean = False

        Try
            ' Strips dots, the hyphen and the final check digit. For example, "12.345.678-9"
            ' becomes "123456789" and then "12345678". An empty input makes Remove(-1) throw,
            ' which returns the exception message as the error.
            Dim Rut_SinPuntos = Replace(rut.ToString, ".", "")
            Dim Rut_SinGuion = Replace(Rut_SinPuntos, "-", "")
            rut = Rut_SinGuion.Remove(Rut_SinGuion.Length - 1)

            Dim rutNumero As Long
            ' A non-numeric remainder leaves rutNumero at 0, so the filter searches for RUT = 0.
            Long.TryParse(rut.Trim(), rutNumero)

            ' The BOSET is reset and limited to one row before the RUT filter is set, so the later
            ' Get calls read the first matching record.
            myBoSet.Reset()
            myBoSet.PageSize = 1
            myBoSet.SearchFilter = "RUT = " & rutNumero.ToString()
            myBoSet.ApplyFilter = False

            myBoSet.FillBoset(4)
            If myBoSet.FillBoset(4) > 0 Then
                ' Both parameter values are read from bo_parameters every time a teacher is found
                ' and are stored in session as returned by ExecuteScalar.
                HttpContext.Current.Session("MostrarBotonCopia") = myBoSet.ExecuteScalar("select valor from bo_parametros where parametro='MUESTRA_INFORME_COPIA'")
                HttpContext.Current.Session("MostrarBotonCopiaPSAD") = myBoSet.ExecuteScalar("select valor from bo_parametros where parametro='MUESTRA_INFORME_COPIAPSAD'")

                HttpContext.Current.Session("RUT_DOCENTE") = myBoSet.GetInteger("RUT")
                HttpContext.Current.Session("Nombre_Docente") = myBoSet.GetString("NOMBRES") & " " & myBoSet.GetString("APELLIDO_PATERNO") & " " & myBoSet.GetString("APELLIDO_MATERNO")

                cad = "SELECT D.ID_DOCENTE, D.DV, E.ID_EVALUACION, P.ANO, CodNivel=B.CODIGO, Nivel=B.NOMBRE, CodSubSector=C.CODIGO, Subsector=C.NOMBRE ,"
                cad &= " EST.ID_COMUNA,DEPENDENCIA = EST.DEPENDENCIA, ID_ESTABLECIMIENTO = EST.ID_ESTABLECIMIENTO,E.PRIMER_INGRESO_MOD,E.ID_ESTADO "
                cad &= " FROM BO_EVALUACION_DOCENTE E, BO_DOCENTE D, BO_PERIODO P, BO_CATEGORIA2 B, BO_CATEGORIA4 C ,BO_ESTABLECIMIENTO EST"
                cad &= " WHERE P.ID_PERIODO = E.ID_PERIODO AND E.ID_DOCENTE = D.ID_DOCENTE AND "
                cad &= " E.ID_CATEGORIA2 = B.ID_CATEGORIA2 AND E.ID_CATEGORIA4 = C.ID_CATEGORIA4 AND "
                cad &= " E.ID_ESTABLECIMIENTO = EST.ID_ESTABLECIMIENTO AND "

                ' The query also depends on "idPeriodo" already being in session. The RUT comes
                ' from the value stored just above, not from the raw input.
                cad &= " E.ID_PERIODO = " & HttpContext.Current.Session("idPeriodo") & " AND D.RUT =" & HttpContext.Current.Session("RUT_DOCENTE")

                daReader = myBoSet.ExecuteReader(cad)
                ' Every row overwrites the same session keys, so with several evaluations in the
                ' period the last row read wins.
                While (daReader.Read())
                    existe = True
                    HttpContext.Current.Session("es_docente") = False
                    HttpContext.Current.Session("ID_Docente") = daReader("ID_DOCENTE")
                    HttpContext.Current.Session("IdEvaluacion") = daReader("ID_EVALUACION")
                    HttpContext.Current.Session("AnoPeriodo") = daReader("ANO")
                    HttpContext.Current.Session("CodNivel") = daReader("CodNivel")
                    HttpContext.Current.Session("Nivel") = daReader("Nivel")
                    HttpContext.Current.Session("CodSubSector") = daReader("CodSubSector")
                    HttpContext.Current.Session("Subsector") = daReader("Subsector")
                    HttpContext.Current.Session("Rut_DV") = daReader("DV")
                    HttpContext.Current.Session("Id_Establecimiento") = daReader("ID_ESTABLECIMIENTO")
                    HttpContext.Current.Session("Dependencia") = daReader("DEPENDENCIA")
                    HttpContext.Current.Session("Art_70") = 0
                    HttpContext.Current.Session("Id_Establecimiento") = daReader("ID_ESTABLECIMIENTO")
                    HttpContext.Current.Session("Id_Comuna") = daReader("ID_COMUNA")
                    HttpContext.Current.Session("Dependencia") = daReader("DEPENDENCIA")
                    ' PRIMER_INGRESO_MOD is normalised to 1 when true and 0 otherwise.
                    HttpContext.Current.Session("Primer_Ingreso_Mod") = IIf(daReader("PRIMER_INGRESO_MOD"), 1, 0)
                    HttpContext.Current.Session("idEstado") = daReader("ID_ESTADO")
                End While

                daReader.Close()
                daReader = Nothing

                If existe Then

                    ' Each of the six keys gets "E" when the session profile equals 500 and "V"
                    ' for any other profile. The map is stored in session as "TipoAcceso".
                    If myBoSet.BOSession.Profile = 500 Then
                        Objdoc.Add("AE", "E")
                        Objdoc.Add("T1", "E")
                        Objdoc.Add("T2", "E")
                        Objdoc.Add("T3", "E")
                        Objdoc.Add("T4", "E")
                        Objdoc.Add("T5", "E")
                    Else
                        Objdoc.Add("AE", "V")
                        Objdoc.Add("T1", "V")
                        Objdoc.Add("T2", "V")
                        Objdoc.Add("T3", "V")
                        Objdoc.Add("T4", "V")
                        Objdoc.Add("T5", "V")
                    End If


                    HttpContext.Current.Session("TipoAcceso") = Objdoc

                    ' A success reply has both "__error" and "__message" empty.
                    rtn = "{""d"":{""__error"":""" & String.Empty & ""","
                    rtn += """__message"":""" & String.Empty & """}}"
                    Return rtn

                Else
                    ' Finding the teacher without an evaluation row in the period gives the same
                    ' error text as not finding the teacher at all.
                    rtn = "{""d"":{""__error"":" & Utilities.Serialize("El docente no está actualmente inscrito.", StringEscapeHandling.EscapeHtml) & ","
                    rtn += """__message"":""" & String.Empty & """}}"
                    Return rtn
                End If


            Else
                rtn = "{""d"":{""__error"":" & Utilities.Serialize("El docente no está actualmente inscrito.", StringEscapeHandling.EscapeHtml) & ","
                rtn += """__message"":""" & String.Empty & """}}"
                Return rtn
            End If

        Catch ex As Exception
            ' Exception text is JSON-serialised with HTML escaping before it is embedded, like the
            ' fixed error messages.
            rtn = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & ","
            rtn += """__message"":""" & String.Empty & """}}"

            Return rtn
        Finally
            ' Clearing the local variable does not remove the BOSET from session, so its reset
            ' state and filter remain for the next request.
            If (myBoSet Is Nothing = False) Then
                myBoSet = Nothing
            End If
        End Try

    End Function


End Class
