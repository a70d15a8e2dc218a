' Stand-in for the maker's data-access library (Solex.Base), which cannot be had. Written from what the
' site's code calls: the signed-in user with the session's connection and transaction (BOSession), the
' password hashing (DOLogin) and the stored-procedure parameters (BoParameter, BoType, ARTD). The
' connection string is BOSession.Hostname (appSettings "hostname" when that is empty).
Imports System.Configuration
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Text

Namespace Solex.Base.DataAccess

    Public Enum BoType
        [Integer] = 2
        Int = 2
        Number = 2
        Numeric = 2
        CODE = 2
    End Enum

    Public Enum ARTD
        Ninguna = 0
        Basicas = 1
    End Enum

    ''' <summary>A parameter of a stored procedure run by BOSET.ExecuteSp.</summary>
    Public Class BoParameter
        Public Property Name As String
        Public Property [Type] As BoType
        Public Property Size As Integer
        Public Property Value As Object

        Public Sub New(ByVal name As String, ByVal type As BoType, ByVal Size As Integer, ByVal Value As Object)
            Me.Name = name
            Me.Type = type
            Me.Size = Size
            Me.Value = Value
        End Sub
    End Class

    Public Class DOLogin
        ''' <summary>Base64 of the SHA-256 of the UTF-8 bytes of the text.</summary>
        Public Shared Function EncryptPassword(ByVal text As String) As String
            Using sha As SHA256 = SHA256.Create()
                Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(If(text, ""))))
            End Using
        End Function

        ''' <summary>Base64 of size random bytes.</summary>
        Public Shared Function CreateSalt(ByVal size As Integer) As String
            Dim bytes(size - 1) As Byte
            Using rng As New RNGCryptoServiceProvider()
                rng.GetBytes(bytes)
            End Using
            Return Convert.ToBase64String(bytes)
        End Function
    End Class

    ''' <summary>
    ''' The signed-in user and the database context. Commands run on a pooled connection of their own,
    ''' or on the session's connection while a transaction is open, so every BOSET of the session shares it.
    ''' </summary>
    Public Class BOSession
        Public Shared Property Hostname As String

        Public Property LoginPasswordTable As String
        Public Property Login As String
        Public Property Password As String
        Public Property Testing As Boolean
        Public ReadOnly Property ErrorMessage As String = ""
        Public ReadOnly Property UserID As Integer
        Public ReadOnly Property UserName As String = ""
        Public ReadOnly Property Profile As Integer

        Private conexion As SqlConnection
        Private transaccion As SqlTransaction

        Public ReadOnly Property IsOnTransaction As Boolean
            Get
                Return transaccion IsNot Nothing
            End Get
        End Property

        Friend Shared ReadOnly Property ConnectionString As String
            Get
                If String.IsNullOrEmpty(Hostname) Then Return ConfigurationManager.AppSettings("hostname")
                Return Hostname
            End Get
        End Property

        ''' <summary>Checks Login and the hash of Password and SALT against LoginPasswordTable.</summary>
        Public Function Connect() As Boolean
            _ErrorMessage = ""
            Try
                Dim cmd = NewCommand("SELECT * FROM " & LoginPasswordTable & " WHERE LOGIN = @LOGIN")
                Try
                    cmd.Parameters.AddWithValue("@LOGIN", If(Login, ""))
                    Using rd = cmd.ExecuteReader()
                        If rd.Read() AndAlso Not IsDBNull(rd("ACTIVO")) AndAlso CBool(rd("ACTIVO")) _
                           AndAlso DOLogin.EncryptPassword(Password & rd("SALT").ToString()) = rd("PASSWORD").ToString() Then
                            _UserID = CInt(rd("ID_USUARIO"))
                            _UserName = rd("LOGIN").ToString()
                            _Profile = CInt(rd("ID_PERFIL"))
                            Return True
                        End If
                    End Using
                Finally
                    Release(cmd)
                End Try
                _ErrorMessage = "Usuario o contraseña incorrectos."
            Catch ex As Exception
                _ErrorMessage = ex.Message
            End Try
            Return False
        End Function

        ''' <summary>Forgets the user and ends any open transaction, before a new sign-in.</summary>
        Public Sub ResetBoSession()
            RollbackTransaction()
            _UserID = 0
            _UserName = ""
            _Profile = 0
            _ErrorMessage = ""
            Login = Nothing
            Password = Nothing
        End Sub

        ''' <summary>A new BOSET for the application id, as described by the row of BO_APLICACIONES.</summary>
        Public Function GetBoset(ByVal id As Integer, Optional ByVal flag As Boolean = True) As BOSET
            Dim app As New DataTable()
            Dim cmd = NewCommand("SELECT NOMBRE_TABLA, VISTA, CAMPO_ID, TABLA_EXP, CAMPO_EXP FROM BO_APLICACIONES WHERE ID_APLICACION = @ID_APLICACION")
            Try
                cmd.Parameters.AddWithValue("@ID_APLICACION", id)
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(app)
                End Using
            Finally
                Release(cmd)
            End Try
            If app.Rows.Count = 0 Then Throw New ApplicationException("No existe la aplicación " & id & " en BO_APLICACIONES.")
            Dim r = app.Rows(0)
            Return New BOSET(Me, r("NOMBRE_TABLA").ToString(), r("VISTA").ToString(), r("CAMPO_ID").ToString(),
                             r("TABLA_EXP").ToString(), r("CAMPO_EXP").ToString())
        End Function

        ''' <summary>A command on the transaction's connection, or on a newly opened one (see Release).</summary>
        Friend Function NewCommand(ByVal sql As String) As SqlCommand
            If transaccion IsNot Nothing Then Return New SqlCommand(sql, conexion, transaccion)
            Dim cn As New SqlConnection(ConnectionString)
            cn.Open()
            Return New SqlCommand(sql, cn)
        End Function

        Friend Sub Release(ByVal cmd As SqlCommand)
            If cmd.Connection IsNot conexion Then cmd.Connection.Dispose()
            cmd.Dispose()
        End Sub

        Friend Sub BeginTransaction()
            If transaccion IsNot Nothing Then Return
            conexion = New SqlConnection(ConnectionString)
            conexion.Open()
            transaccion = conexion.BeginTransaction()
        End Sub

        Friend Sub CommitTransaction()
            If transaccion Is Nothing Then Return
            Try
                transaccion.Commit()
            Finally
                Cerrar()
            End Try
        End Sub

        Friend Sub RollbackTransaction()
            If transaccion Is Nothing Then Return
            Try
                ' A transaction the server already ended (e.g. a deadlock victim) has no connection left.
                If transaccion.Connection IsNot Nothing Then transaccion.Rollback()
            Finally
                Cerrar()
            End Try
        End Sub

        Private Sub Cerrar()
            transaccion.Dispose()
            conexion.Dispose()
            transaccion = Nothing
            conexion = Nothing
        End Sub
    End Class

End Namespace
