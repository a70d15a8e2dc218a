' Code-behind for a page where a teacher reviews and updates their own profile data. Page_Load
' takes the BOSET kept in session under the application id and fills it with the teacher row that
' matches the RUT in session. It then loads the commune list, and on the first request
' CargarPantalla copies row fields and session values into the form controls. The shared web
' methods run without the page instance: SaveData writes posted values into that same session
' BOSET and saves it, so Page_Load must have filled it earlier in the session. MsjeImportante
' returns an HTML notice, and both methods return hand-built JSON whose "d" object carries an
' "__error" that is empty on success.
Imports System.Web
Imports System.Web.Services
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.Services.Protocols
Imports Solex.Base.DataAccess
Imports Solex.Base.Comun
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports HtmlToOpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml
Imports System.Text

Partial Public Class DocentePrimeraVezP
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Points at the session-held BOSET, so the row loaded here is the one SaveData later edits.
    ''' </summary>
    Dim myBoSet As BOSET
    Dim myBoSession As BOSession

    ''' <summary>
    ''' Keys the session entry, giving "15_Boset"; SaveData declares its own 15, so the two values
    ''' must stay equal.
    ''' </summary>
    Dim Id_Aplicacion As Integer = 15
    Dim Sql_Reader As SqlDataReader
    Dim StrSql As String

    ''' <summary>
    ''' Runs on every request, postbacks included, so the teacher row is reloaded each time.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        myBoSession = CType(Session("MySession"), BOSession)
        ' The BOSET is created once per session; ApplyFilter and ApplyTop are switched off only at
        ' creation.
        If (Session(Id_Aplicacion & "_Boset") Is Nothing) Then

            Session(Id_Aplicacion & "_Boset") = CType(Session("MySession"), BOSession).GetBoset(Id_Aplicacion, True)
            CType(Session(Id_Aplicacion & "_Boset"), BOSET).ApplyFilter = False
            CType(Session(Id_Aplicacion & "_Boset"), BOSET).ApplyTop = False

        End If

        myBoSet = CType(Session(Id_Aplicacion & "_Boset"), BOSET)
        ' Reset comes before the new filter so the fill reads only this teacher, e.g. RUT 12345678
        ' gives "RUT =12345678"; a missing RUT converts to 0, a non-numeric one throws.
        myBoSet.Reset()
        myBoSet.SearchFilter = "RUT =" & CLng(Session("RUT_DOCENTE"))
        myBoSet.FillBoset(4)

        'CARGA LAS COMUNAS

        StrSql = "SELECT ID_COMUNA,NOMBRE FROM BO_COMUNA ORDER BY NOMBRE"
        ' Comunas are loaded on the first request, before CargarPantalla sets SelectedValue, so the
        ' stored ID_COMUNA is already in the list; on a postback the view state brings them back.
        Sql_Reader = myBoSet.ExecuteReader(StrSql)

        ' IsPostBack is tested first, so on a postback the reader is opened but never read; it is
        ' still closed below.
        While Not Page.IsPostBack AndAlso Sql_Reader.Read()
            Dim item As New ListItem
            item.Value = Sql_Reader(0)
            item.Text = Sql_Reader(1)
            Dd1_Comunas.Items.Add(item)
            item = Nothing
        End While

        Sql_Reader.Close()
        Sql_Reader = Nothing

        If (Not Page.IsPostBack) Then

            ' The form is filled only when the teacher row was found; otherwise the controls keep
            ' their defaults.
            If (myBoSet.RowCount > 0) Then

                primeraVez.Value = Session("Primer_Ingreso")

                ' When the first-login flag is 1, the cover image is hidden.
                If (primeraVez.Value = 1) Then

                    imgPortada.Visible = False

                End If

                CargarPantalla()

            End If

        End If

        ' Set on every request, unlike the fields filled by CargarPantalla.
        idEvaluacion.Value = Session("IdEvaluacion")

    End Sub

    ''' <summary>
    ''' Reads the current row of myBoSet, so it must run after FillBoset; an exception stops filling
    ''' at that field and is shown through MensajeError instead of failing the page.
    ''' </summary>
    Public Sub CargarPantalla()

        Dim Mensaje As String
        Dim Orden As String
        Dim sexoDoc As String

        Try

            sexoDoc = String.Empty
            Orden = String.Empty
            Mensaje = String.Empty

            nombre.Value = myBoSet.GetString("NOMBRES") & " " & myBoSet.GetString("APELLIDO_PATERNO") & " " & myBoSet.GetString("APELLIDO_MATERNO")
            ' The "," groups digits with the current culture's separator and "00" keeps at least
            ' two digits, e.g. 12345678 becomes 12,345,678 under an English culture.
            rut.Value = Format(myBoSet.GetInteger("RUT"), "##,##00")
            dv.Value = myBoSet.GetString("DV")

            ' Levels EP and PC show only Nivel; others are prefixed with Subsector, e.g. "A" and
            ' "B" give "A - B".
            If (Session("CodNivel") = "EP" Or Session("CodNivel") = "PC") Then
                nivel.Value = Session("Nivel")
            Else
                nivel.Value = Session("Subsector") + " - " + Session("Nivel")
            End If

            ' Name and RBD come from two separate scalar queries on the establishment id held in
            ' session.
            NomEstablecimiento.Value = myBoSet.ExecuteScalar("select NOMBRE from BO_ESTABLECIMIENTO where ID_ESTABLECIMIENTO = " & CLng(Session("Id_Establecimiento")))
            rbdEstablecimiento.Value = myBoSet.ExecuteScalar("select RBD from BO_ESTABLECIMIENTO where ID_ESTABLECIMIENTO = " & CLng(Session("Id_Establecimiento")))
            dependencia.Value = Session("Dependencia")

            ' Any code other than PS, AD or MUN, empty included, is shown as the last label.
            If (dependencia.Value = "PS") Then
                dependencia.Value = "Particular Subvencionado"
            ElseIf (dependencia.Value = "AD") Then
                dependencia.Value = "Administración Delegada"
            ElseIf (dependencia.Value = "MUN") Then
                dependencia.Value = "Municipal"
            Else
                dependencia.Value = "Servicios Locales de Educación"
            End If

            ' The year list is rebuilt before its value is assigned from the row.
            CargarCombo()

            ANIO_NACIMIENTO.Value = myBoSet.GetInteger("ANIO_NACIMIENTO")
            sexoDoc = myBoSet.GetString("SEXO").ToString()

            ' Only "F" or "M" checks a radio button; any other value leaves both unchecked.
            If (sexoDoc = "F") Then

                rdbMujer.Checked = True

            ElseIf (sexoDoc = "M") Then

                rdbHombre.Checked = True

            Else

                rdbHombre.Checked = False
                rdbMujer.Checked = False

            End If

            ' Password fields always start blank, while the email is copied into both the field
            ' and its confirmation.
            password.Value = String.Empty
            password_reingresado.Value = String.Empty
            email.Value = myBoSet.GetString("EMAIL").ToString
            email_reingresado.Value = myBoSet.GetString("EMAIL").ToString
            numContac.Value = myBoSet.GetString("TELEFONO").ToString
            numContac2.Value = myBoSet.GetString("TELEFONO2").ToString
            direccion.Value = myBoSet.GetString("DIRECCION").ToString

            ' Needs the commune list loaded in Page_Load; an id not in the list raises an
            ' exception that the Catch turns into MensajeError.
            Dd1_Comunas.SelectedValue = myBoSet.GetString("ID_COMUNA").ToString

        Catch ex As Exception
            MensajeError.Value = "Error: " & ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Shared, so it sees no page controls; formVars.Form looks up each posted field by name and
    ''' the row edited is whatever is current in the session BOSET.
    ''' </summary>
    <WebMethod()>
    Public Shared Function SaveData(ByVal formVars() As NameValue) As String
        Dim Respuesta As String
        Dim Id_Aplicacion As Integer = 15
        Dim myBoSet As BOSET

        Dim TableName As String = "BO_DOCENTE"
        Dim sexo As String = String.Empty
        Dim primerIngreso As String = String.Empty
        primerIngreso = HttpContext.Current.Session("Primer_Ingreso")

        ' Neither radio id leaves sexo empty, and the empty string is saved.
        If (formVars.Form("sexo") = "rdbHombre") Then
            sexo = "M"
        ElseIf (formVars.Form("sexo") = "rdbMujer") Then
            sexo = "F"
        End If

        myBoSet = CType(HttpContext.Current.Session(Id_Aplicacion & "_Boset"), BOSET)

        Try

            myBoSet = CType(HttpContext.Current.Session(Id_Aplicacion & "_Boset"), BOSET)
            ' The table must be selected before the setters below.
            myBoSet.CurrentTable = TableName

            myBoSet.SetString("SEXO", sexo)

            ' The "Seleccione" placeholder is stored as year 0.
            If (formVars.Form("ANIO_NACIMIENTO") = "Seleccione") Then
                myBoSet.SetInteger("ANIO_NACIMIENTO", 0)
            Else
                myBoSet.SetInteger("ANIO_NACIMIENTO", formVars.Form("ANIO_NACIMIENTO"))
            End If

            myBoSet.SetString("EMAIL", formVars.Form("email"))
            myBoSet.SetString("TELEFONO", formVars.Form("numContac"))
            myBoSet.SetString("TELEFONO2", formVars.Form("numContac2"))
            myBoSet.SetString("DIRECCION", formVars.Form("direccion"))
            myBoSet.SetString("ID_COMUNA", formVars.Form("Dd1_Comunas"))


            ' With the flag at 0 and no password typed, the stored password is kept; otherwise one
            ' is required, e.g. flag 1 with a blank password returns the "Debe ingresar" error.
            If primerIngreso = 0 And formVars.Form("password") = "" Then
            Else

                If formVars.Form("password") <> "" Then


                    Dim encryptPassword As String
                    ' The typed password is hashed with the stored salt; a match means it equals
                    ' the current one and is rejected, otherwise a fresh 16-length salt is made
                    ' and the new hash is stored with it.
                    encryptPassword = DOLogin.EncryptPassword(formVars.Form("password").Trim() & myBoSet.GetString("EXP_SALT"))

                    If myBoSet.GetString("EXP_PASSWORD") <> encryptPassword Then

                        Dim salt = DOLogin.CreateSalt(16)
                        encryptPassword = DOLogin.EncryptPassword(formVars.Form("password").Trim() & salt)
                        myBoSet.SetString("EXP_PASSWORD", encryptPassword)
                        myBoSet.SetString("EXP_SALT", salt)

                    Else
                        Return "{""d"":{""__error"":" & Utilities.Serialize("Debe ingresar una contraseña distinta a la actual.", StringEscapeHandling.EscapeHtml) & "}}"

                    End If

                Else

                    Return "{""d"":{""__error"":" & Utilities.Serialize("Debe ingresar una contraseña.", StringEscapeHandling.EscapeHtml) & "}}"

                End If

            End If


            ' On first login the validation date is set to the database date; otherwise the
            ' existing value is written back.
            If (primerIngreso = 1) Then

                myBoSet.SetDateTime("exp_FECHA_VALIDACION", myBoSet.GetDBDate())

            Else

                myBoSet.SetDateTime("exp_FECHA_VALIDACION", myBoSet.GetString("exp_FECHA_VALIDACION"))

            End If

            ' The update date and the cleared first-login flag are written on every path that
            ' reaches Save.
            myBoSet.SetDateTime("FECHA_ACTUALIZACION", myBoSet.GetDBDate())
            myBoSet.SetBoolean("EXP_PRIMER_INGRESO", 0)


            ' On success the reply carries the row index and the ROWSTAMP as a string; on failure
            ' it carries the BOSET error message.
            If (myBoSet.Save(1, True, Nothing) = True) Then

                Respuesta = "{""d"":{""__error"":""""," 'No Error

                Respuesta += """__rowindex"":""" & myBoSet.CurrRow & ""","

                Respuesta += """ROWSTAMP"":""" & Utilities.RowstampToString(myBoSet.GetObject("ROWSTAMP")) & """}}"

            Else
                Respuesta = "{""d"":{""__error"":" & Utilities.Serialize(myBoSet.ErrorMessage, StringEscapeHandling.EscapeHtml) & "}}"
            End If

        Catch ex As Exception
            ' The full exception text, stack trace included, is returned in __error.
            Respuesta = "{""d"":{""__error"":" & Utilities.Serialize(ex.ToString, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return Respuesta
    End Function

    ''' <summary>
    ''' Builds the notice as an HTML string; the help paragraph names the sostenedor for PS or AD
    ''' and the comunal or territorial coordinator for any other dependency.
    ''' </summary>
    <WebMethod()>
    Public Shared Function MsjeImportante() As String

        Dim respuesta As String = String.Empty
        Dim Mensaje As String = String.Empty
        Dim depeDocente As String = String.Empty

        Try


            depeDocente = HttpContext.Current.Session("Dependencia")


            Mensaje += "<table align='center' style='width: 810px; height: 350px;' cellspacing='4'>"
            Mensaje += " <tr style='border-radius: 60px; background-color: #B9CDE5; height: 350px;'>"
            Mensaje += "<td style='border-radius: 60px; background-color: #B9CDE5; padding-left: 110px; padding-right: 110px'>"
            Mensaje += " <p style='text-align: left; font-size: 1.2em' class='pdTituloBv'>¡IMPORTANTE!</p>"
            Mensaje += "<p style='text-align: justify; font-family: Calibri; font-size: 19px'>Revise que <b>todos sus datos estén correctos:</b> Nombre, RUT, inscripción y establecimiento."
            Mensaje += "</p>"
            Mensaje += "<p style='text-align: justify; font-family: Calibri; font-size: 19px'>Considere que <b>debe</b> elaborar su Portafolio según los datos de inscripción señalados en el recuadro anterior."
            Mensaje += "</p>"

            If depeDocente = "PS" Or depeDocente = "AD" Then
                Mensaje += "<p style='text-align: justify; font-family: Calibri; font-size: 19px'>Ante cualquier duda sobre esta información, comuníquese con su<br/>sostenedor/a o encargado/a, quien es responsable de la inscripción <br/>según la normativa vigente."
            Else
                Mensaje += "<p style='text-align: justify; font-family: Calibri; font-size: 19px'>Ante cualquier duda sobre esta información, comuníquese con su<br/>coordinador/a comunal o territorial, quien es responsable de la inscripción según la normativa vigente."
            End If

            Mensaje += "</p>"
            Mensaje += "</td>"
            Mensaje += "</tr>"
            Mensaje += "</table>"

            Mensaje += " <table align='center' style='width: 810px; height: 4px; background-color: white; border-collapse: collapse; border-width: 0px'>"
            Mensaje += "<tr>"
            Mensaje += "<td align='right'>"
            ' The button id 'continuar' is what client script can bind to.
            Mensaje += " <input type='button' id='continuar' value='Continuar' style='width: 100px;'/>"
            Mensaje += "</td>"
            Mensaje += "</tr>"
            Mensaje += "</table>"

            ' An empty serialized __error signals success, matching the shape SaveData uses.
            respuesta = "{""d"":{""__error"":" & Utilities.Serialize("", StringEscapeHandling.EscapeHtml) & ","

            respuesta += """__body"":" & Utilities.Serialize(Mensaje, StringEscapeHandling.EscapeHtml) & "}}"

        Catch ex As Exception
            respuesta = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & "}}"
        End Try

        Return respuesta

    End Function

    ''' <summary>
    ''' Clearing first keeps repeat calls from duplicating items; the loop adds 71 years, 1930 to
    ''' 2000 inclusive, each with the same text and value.
    ''' </summary>
    Private Sub CargarCombo()

        ANIO_NACIMIENTO.Items.Clear()
        ANIO_NACIMIENTO.Items.Add("Seleccione")

        For i As Integer = 1930 To 2000
            ANIO_NACIMIENTO.Items.Add(New ListItem(i))
        Next

    End Sub

End Class
