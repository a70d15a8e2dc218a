''' <summary>
''' Serves a page where a teacher reviews and completes their profile, working on a BOSET kept in
''' session under the key "15_Boset". Page_Load creates or reuses that BOSET, filters it to the
''' session RUT and fills it, and on the first request loads the commune list and the form through
''' CargarPantalla. SaveData is a shared web method called from the client. It reads the same
''' session BOSET, writes the posted fields into its current row and saves, answering with a
''' hand-built JSON object of the form {"d":{"__error":...}}. MsjeImportante returns an HTML notice
''' in the same envelope, so SaveData only works after Page_Load has run in that session.
''' </summary>
Public Class DocentePrimeraVez
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shared through session so the shared web methods, which cannot reach page fields, work on
    ''' the same row the page loaded.
    ''' </summary>
    Private myBoSet As Solex.Base.DataAccess.BOSET
    Private myBoSession As Solex.Base.DataAccess.BOSession
    ''' <summary>
    ''' Also forms the session key "15_Boset"; SaveData rebuilds that key from its own constant 15,
    ''' so the two values must match.
    ''' </summary>
    Private Id_Aplicacion As Integer = 15
    Private Sql_Reader As SqlClient.SqlDataReader
    Private StrSql As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        myBoSession = Session("MySession")

        ' The BOSET is created once per session and reused by later loads; ApplyFilter and
        ' ApplyTop are switched off only at creation.
        If Session(Id_Aplicacion & "_Boset") Is Nothing Then
            Session(Id_Aplicacion & "_Boset") = CType(Session("MySession"), Solex.Base.DataAccess.BOSession).GetBoset(Id_Aplicacion, True)

            CType(Session(Id_Aplicacion & "_Boset"), Solex.Base.DataAccess.BOSET).ApplyFilter = False
            CType(Session(Id_Aplicacion & "_Boset"), Solex.Base.DataAccess.BOSET).ApplyTop = False
        End If

        myBoSet = Session(Id_Aplicacion & "_Boset")

        ' Reset and refilter on every request, postbacks included, so the current row is reloaded
        ' from the database each time; CLng turns the session RUT into a number before it is
        ' joined into the filter text.
        myBoSet.Reset()
        myBoSet.SearchFilter = "RUT =" & CLng(Session("RUT_DOCENTE"))
        ' RowCount is checked further down to tell whether a teacher row was found for this RUT.
        myBoSet.FillBoset(4)

        StrSql = "SELECT ID_COMUNA,NOMBRE FROM BO_COMUNA ORDER BY NOMBRE"
        'cargael dropdowlist
        Sql_Reader = myBoSet.ExecuteReader(StrSql)

        ' The communes are loaded on the first request, before CargarPantalla so that its
        ' SelectedValue can find the commune; on a postback the view state brings them back.
        While Not Page.IsPostBack AndAlso Sql_Reader.Read()
            Dim item_dd As New System.Web.UI.WebControls.ListItem
            item_dd.Value = Sql_Reader(0)
            item_dd.Text = Sql_Reader(1)
            Dd1_Comunas.Items.Add(item_dd)
            item_dd = Nothing
        End While

        ' Closed whether or not any rows were read, releasing the reader before the BOSET is used
        ' again.
        Sql_Reader.Close()
        Sql_Reader = Nothing

        If Not (Page.IsPostBack) Then

            ' With no matching teacher row the form is not filled and its fields keep their
            ' defaults.
            If myBoSet.RowCount > 0 Then
                ' Sends the first-login flag to the client in a hidden field; when it is 1 the
                ' cover image is hidden.
                primeraVez.Value = Session("Primer_Ingreso")
                If primeraVez.Value = 1 Then
                    imgPortada.Visible = False
                End If
                CargarPantalla()
            End If

        End If

        ' Written on every request, postbacks included, unlike the form fields.
        idEvaluacion.Value = Session("IdEvaluacion")

    End Sub

    ''' <summary>
    ''' Copies the current BOSET row and several session values into the form controls. Any
    ''' exception stops the filling at that point and puts its message in MensajeError, so controls
    ''' after the failing line stay at their defaults.
    ''' </summary>
    Public Sub CargarPantalla()
        Dim strDependencia As String
        Dim telefono As String
        Dim sexo As String

        Try
            telefono = String.Empty
            sexo = String.Empty
            strDependencia = String.Empty
            Me.nombre.Value = myBoSet.GetString("NOMBRES") & " " & myBoSet.GetString("APELLIDO_PATERNO") & " " & myBoSet.GetString("APELLIDO_MATERNO")
            ' The custom format groups digits with the current culture's separator, e.g. 12345678
            ' becomes 12.345.678 under a Spanish culture.
            Me.rut.Value = Format(myBoSet.GetInteger("RUT"), "##,##00")
            Me.dv.Value = myBoSet.GetString("DV")
            Me.nivel.Value = Session("Subsector") + " - " + Session("Nivel")
            ' The same establishment id from session feeds two scalar queries, one for the name
            ' and one for the RBD.
            Me.NomEstablecimiento.Value = myBoSet.ExecuteScalar("select NOMBRE from BO_ESTABLECIMIENTO where ID_ESTABLECIMIENTO = " & CLng(Session("Id_Establecimiento")))
            Me.rbdEstablecimiento.Value = myBoSet.ExecuteScalar("select RBD from BO_ESTABLECIMIENTO where ID_ESTABLECIMIENTO = " & CLng(Session("Id_Establecimiento")))
            Me.dependencia.Value = Session("Dependencia")
            ' Maps the dependency code to its label; any code other than PS, AD or MUN, including
            ' an empty one, shows "Servicios Locales de Educación".
            If dependencia.Value = "PS" Then
                dependencia.Value = "Particular Subvencionado"
            ElseIf dependencia.Value = "AD" Then
                dependencia.Value = "Administración Delegada"
            ElseIf dependencia.Value = "MUN" Then
                dependencia.Value = "Municipal"
            Else
                dependencia.Value = "Servicios Locales de Educación"
            End If
            ' The years list is rebuilt before the stored year is set, so there are items for it
            ' to match.
            CargarCombo()
            Me.ANIO_NACIMIENTO.Value = myBoSet.GetInteger("ANIO_NACIMIENTO")

            sexo = myBoSet.GetString("SEXO").ToString()

            ' Any value other than F or M leaves both radio buttons unchecked.
            If sexo = "F" Then
                rdbMujer.Checked = True
            ElseIf sexo = "M" Then
                rdbHombre.Checked = True
            Else
                rdbHombre.Checked = False
                rdbMujer.Checked = False
            End If

            ' Password fields always start empty; SaveData decides from an empty password whether
            ' to touch the stored password.
            password.Value = String.Empty
            password_reingresado.Value = String.Empty

            email_reingresado.Value = myBoSet.GetString("EMAIL").ToString()
            email.Value = myBoSet.GetString("EMAIL").ToString()
            numContac.Value = myBoSet.GetString("TELEFONO").ToString()
            numContac2.Value = myBoSet.GetString("TELEFONO2").ToString()
            direccion.Value = myBoSet.GetString("DIRECCION").ToString()
            ' Depends on the commune items loaded in Page_Load before this method runs.
            Dd1_Comunas.SelectedValue = myBoSet.GetString("ID_COMUNA").ToString()


        Catch ex As Exception
            MensajeError.Value = "Error: " & ex.Message
        End Try

    End Sub

    ''' <summary>
    ''' Reads session through HttpContext and looks up posted values by control id in formVars. An
    ''' empty __error means success, and the reply then also carries __rowindex and the ROWSTAMP as
    ''' text.
    ''' </summary>
    <System.Web.Services.WebMethod()>
    Public Shared Function SaveData(formVars() As Solex.Base.Comun.NameValue) As String

        Const Id_Aplicacion As Integer = 15
        Const Table As String = "BO_DOCENTE"

        Dim strJSON As String
        Dim docenteBoset As Solex.Base.DataAccess.BOSET
        Dim oContext As System.Web.HttpContext = System.Web.HttpContext.Current

        Dim base64Rowstamp As String

        Dim sexo As String = String.Empty
        Dim primer_Ingreso As String = String.Empty
        Dim NuevoPass As String
        Dim Salt As String

        primer_Ingreso = oContext.Session("Primer_Ingreso")

        ' If neither radio button was posted, SEXO is written as an empty string.
        If Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "sexo") = "rdbHombre" Then
            sexo = "M"
        ElseIf Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "sexo") = "rdbMujer" Then
            sexo = "F"
        End If


        docenteBoset = oContext.Session(Id_Aplicacion & "_Boset")

        Try

            ' Writes go to whichever row Page_Load left current in the session BOSET.
            docenteBoset = oContext.Session(Id_Aplicacion & "_Boset")

            docenteBoset.CurrentTable = Table

            docenteBoset.SetString("SEXO", sexo)

            ' The placeholder is stored as 0; any other text is converted to an integer, and a
            ' non-numeric value throws into the catch below.
            If Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "ANIO_NACIMIENTO") = "Seleccione" Then
                docenteBoset.SetInteger("ANIO_NACIMIENTO", 0)
            Else
                docenteBoset.SetInteger("ANIO_NACIMIENTO", Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "ANIO_NACIMIENTO"))
            End If

            docenteBoset.SetString("EMAIL", Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "email"))
            docenteBoset.SetString("TELEFONO", Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "numContac"))
            docenteBoset.SetString("TELEFONO2", Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "numContac2"))
            docenteBoset.SetString("DIRECCION", Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "direccion"))
            docenteBoset.SetString("ID_COMUNA", Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "Dd1_Comunas"))


            ' The password block is skipped only when this is not a first login and the password
            ' is empty. For example, with Primer_Ingreso 1 and an empty password, the block still
            ' runs and hashes the empty text.
            If Not ((primer_Ingreso = 0) And (Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "password") = "")) Then

                ' The typed password is hashed with the current salt so it can be compared to the
                ' stored hash; a match means it equals the current password.
                NuevoPass = Solex.Base.DataAccess.DOLogin.EncryptPassword(Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "password").Trim() & docenteBoset.GetString("EXP_SALT"))

                If docenteBoset.GetString("EXP_PASSWORD") <> NuevoPass Then
                    ' A different password gets a fresh 16-character salt, and the hash and salt
                    ' are stored together so later comparisons use the matching salt.
                    Salt = Solex.Base.DataAccess.DOLogin.CreateSalt(16)
                    NuevoPass = Solex.Base.DataAccess.DOLogin.EncryptPassword(Solex.Base.Comun.NameValueExtensionMethods.Form(formVars, "password").Trim() & Salt)
                    docenteBoset.SetString("EXP_PASSWORD", NuevoPass)
                    docenteBoset.SetString("EXP_SALT", Salt)
                Else
                    ' Returns the rejection at once; nothing is saved and the first-login state is
                    ' left as it was.
                    strJSON = Chr(123) & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" _
                        & Chr(34) & ":" & Solex.Base.Comun.Utilities.Serialize("Debe ingresar una contraseña distinta a la actual.", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & Chr(125) & Chr(125)
                    SaveData = strJSON
                    Exit Function
                End If
            End If


            ' On first login the validation date is stamped with the database date; otherwise the
            ' stored value is read as text, converted to a Date and written back.
            If primer_Ingreso = 1 Then
                docenteBoset.SetDateTime("exp_FECHA_VALIDACION", docenteBoset.GetDBDate())
            Else
                docenteBoset.SetDateTime("exp_FECHA_VALIDACION", CType(docenteBoset.GetString("exp_FECHA_VALIDACION"), Date))
            End If
            docenteBoset.SetDateTime("FECHA_ACTUALIZACION", docenteBoset.GetDBDate())
            ' Cleared in the row on every save, whichever path was taken.
            docenteBoset.SetBoolean("EXP_PRIMER_INGRESO", False)

            If docenteBoset.Save(1, True, Nothing) Then
                ' Setting the session flag to 0 makes later saves in this session follow the
                ' non-first-login path.
                oContext.Session("Primer_Ingreso") = 0

                strJSON = Chr(123) & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" _
                    & Chr(34) & ":""""," & Chr(34) & "__rowindex" & Chr(34) & ":""" _
                    & docenteBoset.CurrRow & ""","

                ' The row's ROWSTAMP object is turned into text so it can go into the JSON reply.
                base64Rowstamp = Solex.Base.Comun.Utilities.RowstampToString(CType(docenteBoset.GetObject("ROWSTAMP"), Array))

                strJSON = strJSON & """ROWSTAMP" & """:""" _
                & base64Rowstamp & """}}"

            Else
                ' On a failed save the BOSET's own error message is returned, serialized as a JSON
                ' string.
                strJSON = Chr(123) & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" _
                    & Chr(34) & ":" & Solex.Base.Comun.Utilities.Serialize(docenteBoset.ErrorMessage, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & Chr(125) & Chr(125)
            End If

        Catch ex As Exception
            ' Exceptions here return the full exception text, while MsjeImportante returns only
            ' the message.
            strJSON = Chr(123) & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" _
                    & Chr(34) & ":" & Solex.Base.Comun.Utilities.Serialize(ex.ToString, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & Chr(125) & Chr(125)
        End Try

        Return strJSON

    End Function

    ''' <summary>
    ''' Builds a fixed HTML notice in which only one paragraph varies: for PS or AD it points to the
    ''' sostenedor, for any other or missing dependency to the communal or territorial coordinator.
    ''' The HTML goes under __body with an empty __error.
    ''' </summary>
    <System.Web.Services.WebMethod()>
    Public Shared Function MsjeImportante() As String


        Dim strJSON As String = String.Empty
        Dim Mensaje As String = String.Empty
        Dim dependencia As String = String.Empty


        Try
            dependencia = System.Web.HttpContext.Current.Session("Dependencia")

            Mensaje = Mensaje & "<table align='center' style='width: 810px; height: 350px;' cellspacing='4'>"
            Mensaje = Mensaje & " <tr style='border-radius: 60px; background-color: #B9CDE5; height: 350px;'>"
            Mensaje = Mensaje & "<td style='border-radius: 60px; background-color: #B9CDE5; padding-left: 110px; padding-right: 110px'>"
            Mensaje = Mensaje & " <p style='text-align: left; font-size: 1.2em' class='pdTituloBv'>¡IMPORTANTE!</p>"
            Mensaje = Mensaje & "<p style='text-align: justify; font-family: Calibri; font-size: 19px'>Revise que <b>todos sus datos estén correctos:</b> Nombre, RUT, inscripción y establecimiento."
            Mensaje = Mensaje & "</p>"
            Mensaje = Mensaje & "<p style='text-align: justify; font-family: Calibri; font-size: 19px'>Considere que <b>debe</b> elaborar su Portafolio según los datos de inscripción señalados en el recuadro anterior."
            Mensaje = Mensaje & "</p>"
            If dependencia = "PS" Or dependencia = "AD" Then
                Mensaje = Mensaje & "<p style='text-align: justify; font-family: Calibri; font-size: 19px'>Ante cualquier duda sobre esta información, comuníquese con su<br/>Sostenedor/a o Encargado/a, quien es responsable de la inscripción <br/>según la normativa vigente."
            Else
                Mensaje = Mensaje & "<p style='text-align: justify; font-family: Calibri; font-size: 19px'>Ante cualquier duda sobre esta información, comuníquese con su<br/>coordinador/a comunal o territorial, quien es responsable de la inscripción según la normativa vigente."
            End If
            Mensaje = Mensaje & "</p>"
            Mensaje = Mensaje & "</td>"
            Mensaje = Mensaje & "</tr>"
            Mensaje = Mensaje & "</table>"
            Mensaje = Mensaje & " <table align='center' style='width: 810px; height: 4px; background-color: white; border-collapse: collapse; border-width: 0px'>"
            Mensaje = Mensaje & "<tr>"
            Mensaje = Mensaje & "<td align='right'>"
            Mensaje = Mensaje & " <input type='button' id='continuar' value='Continuar' style='width: 100px;'/>"
            Mensaje = Mensaje & "</td>"
            Mensaje = Mensaje & "</tr>"
            Mensaje = Mensaje & "</table>"

            ' EscapeHtml makes the serializer escape the HTML characters inside the JSON strings,
            ' and the client's JSON parsing restores them.
            strJSON = Chr(123) & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" _
                & Chr(34) & ":" & Solex.Base.Comun.Utilities.Serialize("", Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & "," & Chr(34) & "__body" & Chr(34) & ":" & Solex.Base.Comun.Utilities.Serialize(Mensaje, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & Chr(125) & Chr(125)
        Catch ex As Exception
            strJSON = Chr(123) & Chr(34) & "d" & Chr(34) & ":{" & Chr(34) & "__error" _
                    & Chr(34) & ":" & Solex.Base.Comun.Utilities.Serialize(ex.Message, Newtonsoft.Json.StringEscapeHandling.EscapeHtml) & Chr(125) & Chr(125)
        End Try

        Return strJSON

    End Function

    ''' <summary>
    ''' Clearing first keeps a second call from adding the items again; the list ends up as
    ''' "Seleccione" plus the 71 years 1930 to 2000.
    ''' </summary>
    Private Sub CargarCombo()
        ANIO_NACIMIENTO.Items.Clear()
        ANIO_NACIMIENTO.Items.Add("Seleccione")
        For i As Integer = 1930 To 2000
            ANIO_NACIMIENTO.Items.Add(New System.Web.UI.WebControls.ListItem(i))
        Next

    End Sub

End Class
