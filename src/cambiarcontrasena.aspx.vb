Imports System.Web.Services
Imports System.Data.SqlClient
Imports System.Configuration
Imports Newtonsoft.Json
Imports Solex.Base.Comun
Imports Solex.Base.DataAccess
Imports Solex.Base.Comun.BDCore
Imports Solex.Base.Comun.Utilities

Public Class cambiarcontrasena
    Inherits System.Web.UI.Page

    Private myBoSession As BOSession
    Dim nombreape As String
    ''' <summary>
    ''' Instance-level command and connection used only by CargarDatosPrincipales; the connection
    ''' string is read from the "hostname" app setting, and the shared web methods build their own
    ''' instead.
    ''' </summary>
    Dim cmd As New SqlCommand
    Dim conn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("hostname"))

    ''' <summary>
    ''' Query-string values are copied into fields on every request so that client script can pass
    ''' them back to SavePass.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        aux.Value = Request.QueryString("aux")
        ' A missing ap becomes an empty string, and each "*" is turned back into "+", so "ab*c"
        ' arrives as "ab+c".
        ap.Value = If(Request.QueryString("ap"), String.Empty).Replace("*", "+")
        localurl.Value = ConfigurationManager.AppSettings("urlSitio") & "inicio.aspx"
        ' The lookup runs only on the first GET; on postbacks the fields keep their values and no
        ' query is made.
        If Not Me.Page.IsPostBack Then
            no_pass.Visible = False
            in_RUT.Disabled = True
            in_NOMBRE.Disabled = True
            CargarDatosPrincipales(aux.Value, ap.Value)
        End If
    End Sub

    ''' <summary>
    ''' Fills the RUT, name and email fields for the teacher whose id and stored password value both
    ''' match the query string; otherwise it hides new_pass and shows no_pass. Returns False only
    ''' when an exception occurs.
    ''' </summary>
    Private Function CargarDatosPrincipales(ByVal id_docente As String, ByVal ant_pass As String) As Boolean
        Dim strSQL As String = String.Empty
        Dim sqlDRCiclo As SqlDataReader = Nothing

        Try
            cmd.Connection = conn
            cmd.CommandType = Data.CommandType.Text

            cmd.Connection.Open()

            strSQL = "SELECT RUT,DV,NOMBRES,APELLIDO_PATERNO,APELLIDO_MATERNO"
            strSQL &= ",EMAIL FROM view_BO_DOCENTE WHERE ID_DOCENTE = @ID_DOCENTE"
            strSQL &= " AND exp_PASSWORD = @PASSWORD"
            cmd.CommandText = strSQL
            ' CLng throws on a missing or non-numeric id, so the Catch block shows the no-password
            ' panel.
            cmd.Parameters.AddWithValue("@ID_DOCENTE", CLng(id_docente))
            cmd.Parameters.AddWithValue("@PASSWORD", If(ant_pass, String.Empty))

            sqlDRCiclo = cmd.ExecuteReader
            ' If more than one row matched, the last row read wins; if none matched, in_RUT stays
            ' empty.
            While sqlDRCiclo.Read
                in_RUT.Value = sqlDRCiclo("RUT") & "-" & sqlDRCiclo("DV")
                in_NOMBRE.Value = sqlDRCiclo("NOMBRES") & " " & sqlDRCiclo("APELLIDO_PATERNO") & " " & sqlDRCiclo("APELLIDO_MATERNO")
                correo.Value = sqlDRCiclo("EMAIL")
            End While
            sqlDRCiclo.Close()
            sqlDRCiclo = Nothing
            ' An empty RUT after reading means no row matched the id and password pair.
            If in_RUT.Value = "" Then
                new_pass.Visible = False
                no_pass.Visible = True
            End If
        Catch ex As Exception
            new_pass.Visible = False
            no_pass.Visible = True
            Return False
        Finally
            ' The reader and connection are closed here whether the query succeeded or failed.
            If cmd.Connection.State = ConnectionState.Open Then
                cmd.Connection.Close()
            End If
            If Not sqlDRCiclo Is Nothing Then
                If Not sqlDRCiclo.IsClosed Then
                    sqlDRCiclo.Close()
                    sqlDRCiclo = Nothing
                End If
            End If
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Page method called from client script; being Shared, it cannot reach page controls, so email
    ''' and name are reloaded from the database instead of trusting the arguments.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function SavePass(ByVal password As String, _
                                    ByVal repassword As String, _
                                    ByVal correo As String, _
                                    ByVal nombredocente As String, _
                                    ByVal aux As String, ByVal ap As String) As String
        Dim mensaje As String = String.Empty
        Dim salt As String = String.Empty
        Dim hash As String = String.Empty
        Dim new_passwd_string As String = String.Empty
        Dim usrid As String = String.Empty
        Dim idusr As String = String.Empty
        Dim anterior_passwd_string As String = String.Empty
        Dim cmd As New SqlCommand
        Dim conn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("hostname"))

        Dim strSQL As String = String.Empty
        Dim sqlDRCiclo As SqlDataReader = Nothing
        Dim strMsg As String = String.Empty
        Try

            ' ValidaContrasena returns either the literal "Ok" or a JSON error body, which is
            ' returned unchanged.
            strMsg = ValidaContrasena(password, repassword)

            If strMsg = "Ok" Then

                cmd.Connection = conn
                cmd.CommandType = Data.CommandType.Text

                cmd.Connection.Open()
                ' The lookup and the UPDATE share this transaction, so the new password and salt
                ' are stored together or not at all.
                cmd.Transaction = conn.BeginTransaction

                ' The same id-and-password check as the page load, this time also reading the salt
                ' and user id needed for the update.
                strSQL = "SELECT exp_SALT,ID_USUARIO,EMAIL,NOMBRES,APELLIDO_PATERNO,APELLIDO_MATERNO"
                strSQL &= " FROM view_BO_DOCENTE WHERE ID_DOCENTE = @ID_DOCENTE"
                strSQL &= " AND exp_PASSWORD = @PASSWORD"
                cmd.CommandText = strSQL
                cmd.Parameters.AddWithValue("@ID_DOCENTE", CLng(aux))
                cmd.Parameters.AddWithValue("@PASSWORD", If(ap, String.Empty))
                sqlDRCiclo = cmd.ExecuteReader

                While sqlDRCiclo.Read
                    salt = sqlDRCiclo("exp_SALT")
                    usrid = sqlDRCiclo("ID_USUARIO")
                    ' The correo and nombredocente arguments are overwritten with database values
                    ' when a row matches.
                    correo = Convert.ToString(sqlDRCiclo("EMAIL"))
                    nombredocente = sqlDRCiclo("NOMBRES") & " " & sqlDRCiclo("APELLIDO_PATERNO") & " " & sqlDRCiclo("APELLIDO_MATERNO")
                End While
                sqlDRCiclo.Close()
                sqlDRCiclo = Nothing

                ' Hashes the proposed password with the current salt, so it can be compared with
                ' the stored value passed in ap.
                new_passwd_string = Solex.Base.DataAccess.DOLogin.EncryptPassword(password & salt)

                ' If the hash matches ap, the new password equals the current one and is rejected.
                ' When no row matched, usrid stays empty and CLng below throws, which ends in the
                ' Catch block.
                If ap <> new_passwd_string Then

                    ' A fresh 16-length salt is made for each change, and the password is hashed
                    ' again with it before it is stored.
                    salt = Solex.Base.DataAccess.DOLogin.CreateSalt(16)
                    new_passwd_string = Solex.Base.DataAccess.DOLogin.EncryptPassword(password & salt)

                    strSQL = "UPDATE BO_USUARIO SET PASSWORD = @NEW_PASSWORD" & _
                             ",SALT = @SALT" & _
                             " WHERE ID_USUARIO = @ID_USUARIO"

                    cmd.CommandText = strSQL
                    ' The lookup's parameters must be cleared first, or the UPDATE would carry the
                    ' stale @ID_DOCENTE and @PASSWORD values.
                    cmd.Parameters.Clear()
                    cmd.Parameters.AddWithValue("@NEW_PASSWORD", new_passwd_string)
                    cmd.Parameters.AddWithValue("@SALT", salt)
                    cmd.Parameters.AddWithValue("@ID_USUARIO", CLng(usrid))
                    cmd.ExecuteScalar()
                Else
                    ' Response bodies copy the {"d":{...}} wrapper that ASP.NET uses for
                    ' page-method results; Serialize supplies a quoted JSON string with
                    ' HTML-escaped characters.
                    mensaje = "{""d"":{""__error"":" & Utilities.Serialize("Debe ingresar una contraseña distinta a la actual.", StringEscapeHandling.EscapeHtml) & ","
                    mensaje = mensaje & """__message"":""""}}"
                    Return mensaje
                End If

                'Envia email de confirmacion al docente
                If MandarEmail(correo, nombredocente) Then
                    mensaje = "{""d"":{""__error"":"""","
                    mensaje = mensaje & """__message"":" & Utilities.Serialize("Información actualizada correctamente.", StringEscapeHandling.EscapeHtml) & "}}"
                Else
                    mensaje = "{""d"":{""__error"":" & Utilities.Serialize("Ha ocurrido un problema al enviar su email de confirmación.", StringEscapeHandling.EscapeHtml) & ","
                    mensaje = mensaje & """__message"":""""}}"
                End If
                cmd.Transaction.Commit()
                cmd.Connection.Close()

            Else
                mensaje = strMsg
            End If

        Catch ex As Exception
            If cmd.Transaction IsNot Nothing Then cmd.Transaction.Rollback()
            cmd.Connection.Close()
            mensaje = "{""d"":{""__error"":" & Utilities.Serialize(ex.Message, StringEscapeHandling.EscapeHtml) & ","
            mensaje = mensaje & """__message"":""""}}"
            Return mensaje
        Finally
            If Not sqlDRCiclo Is Nothing Then
                If Not sqlDRCiclo.IsClosed Then
                    sqlDRCiclo.Close()
                    sqlDRCiclo = Nothing
                End If
            End If
        End Try

        Return mensaje
    End Function

    ''' <summary>
    ''' Checks the new password and its confirmation in a fixed order and returns the first error as
    ''' JSON, or "Ok". Each check uses trimmed values, so " abc " counts as 3 characters and fails
    ''' the length rule.
    ''' </summary>
    Public Shared Function ValidaContrasena(ByVal pass As String, ByVal repass As String) As String
        Dim mensaje As String = String.Empty

        If Trim(pass) = "" Then
            mensaje = "{""d"":{""__error"":" & Utilities.Serialize("Debe ingresar una nueva contraseña.", StringEscapeHandling.EscapeHtml) & ","
            mensaje = mensaje & """__message"":""""}}"
        ElseIf Trim(pass).Length < 4 Then
            mensaje = "{""d"":{""__error"":" & Utilities.Serialize("La contraseña debe tener al menos 4 caracteres.", StringEscapeHandling.EscapeHtml) & ","
            mensaje = mensaje & """__message"":""""}}"
        ElseIf Trim(repass) = "" Then
            mensaje = "{""d"":{""__error"":" & Utilities.Serialize("Debe reingresar la nueva contraseña.", StringEscapeHandling.EscapeHtml) & ","
            mensaje = mensaje & """__message"":""""}}"
        ElseIf Trim(pass) <> Trim(repass) Then
            mensaje = "{""d"":{""__error"":" & Utilities.Serialize("Las contraseñas son distintas.", StringEscapeHandling.EscapeHtml) & ","
            mensaje = mensaje & """__message"":""""}}"
        Else
            mensaje = "Ok"
        End If

        Return mensaje
    End Function

    ''' <summary>
    ''' Queues a confirmation email by writing a row to BO_EMAIL rather than sending it directly;
    ''' returns True only if the insert commits.
    ''' </summary>
    Public Shared Function MandarEmail(ByVal correo As String, ByVal nombredocente As String) As Boolean
        Dim cmd As New SqlCommand
        Dim conn As New SqlConnection(System.Configuration.ConfigurationManager.AppSettings("hostname"))

        Dim strSQL As String = String.Empty
        Dim sqlDRCiclo As SqlDataReader = Nothing
        Dim strMsg As String = String.Empty
        Dim Asunto As String = String.Empty
        Dim msgCorreo As String = String.Empty

        Try
            Asunto = "Cambio de contraseña Plataforma Calrotor"

            ' The name is HTML-encoded because it is placed inside an HTML body.
            msgCorreo &= "<p style=""font-size: 10pt; font-family: Arial;"">Estimado/a " & System.Web.HttpUtility.HtmlEncode(nombredocente) & ":</p>"
            msgCorreo &= "<table width=""100%"">"
            msgCorreo &= "<tr><td style=""font-size: 10pt; font-family: Arial;""><b> " & _
                         "Su contraseña fue cambiada exitosamente. Ya puede ingresar a Plataforma Docente con su RUT " & _
                         "y su nueva contraseña. " & _
                         "</b></td></tr>"
            msgCorreo &= "</table>"
            msgCorreo &= "<p style=""font-size: 10pt; font-family: Arial;"">" & _
                         "Si usted <u>no ha solicitado</u> recuperar su  contraseña, le sugerimos modificar su " & _
                         "contraseña a través de ""Recuperación de contraseña"" en Plataforma Docente, y " & _
                         "comunicarse con nosotros a través de la sección de consultas del sitio web " & _
                         "www.portal-consultas.example.</a></p>"

            msgCorreo &= "<p style=""font-size: 10pt; font-family: Arial;"">Le saluda atentamente,</p>"
            msgCorreo &= "<p style=""font-size: 10pt; font-family: Arial;"">Proyecto Calrotor.</p>"

            cmd.Connection = conn
            cmd.CommandType = Data.CommandType.Text

            cmd.Connection.Open()
            cmd.Transaction = conn.BeginTransaction

            ' PROCESADO is 0 and FECHA_ENVIO is the server time, so the row is stored as pending;
            ' CC and OBSERVACION are empty and TIPO is 2.
            strSQL = "INSERT INTO BO_EMAIL (FECHA_ENVIO,DESTINO,CC,ASUNTO,CONTENIDO,PROCESADO,OBSERVACION,TIPO) "
            strSQL &= " VALUES (GETDATE(),@DESTINO,'',@ASUNTO,@CONTENIDO,0,'',2)"
            cmd.CommandText = strSQL
            ' A Nothing address becomes an empty string, so the insert does not fail on a null
            ' parameter.
            cmd.Parameters.AddWithValue("@DESTINO", If(correo, String.Empty))
            cmd.Parameters.AddWithValue("@ASUNTO", Asunto)
            cmd.Parameters.AddWithValue("@CONTENIDO", msgCorreo)
            cmd.ExecuteScalar()
            cmd.Transaction.Commit()
            cmd.Connection.Close()

        Catch ex As Exception
            If cmd.Transaction IsNot Nothing Then cmd.Transaction.Rollback()
            cmd.Connection.Close()
            Return False
        End Try

        Return True
    End Function

End Class
