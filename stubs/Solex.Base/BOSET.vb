' Stand-in for the maker's BOSET (Solex.Base), which cannot be had. Written from what the site's code
' calls: a DataSet holding one table of an application of BO_APLICACIONES, read with SearchFilter and
' SqlOrderBy, a row cursor with typed getters and setters, Save writing the changed rows back with
' parameterized statements, and raw SQL and stored procedures run on the session's connection.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq

Namespace Solex.Base.DataAccess

    Public Class BOSET
        Inherits DataSet

        Private ReadOnly nombreTabla, origen, campoId, tablaExp, campoExp As String
        Private ReadOnly filtros As New List(Of String)
        Private cursor As Integer
        ' Columns of NOMBRE_TABLA and TABLA_EXP, each True when Save may write it.
        Private columnasTabla, columnasExp As Dictionary(Of String, Boolean)

        Public ReadOnly Property BOSession As BOSession
        Public ReadOnly Property ErrorMessage As String = ""
        Public ReadOnly Property SelectedIDs As New ArrayList()
        Public Property ApplyFilter As Boolean
        Public Property ApplyTop As Boolean
        Public Property PageSize As Integer
        Public Property SqlOrderBy As String = ""
        Public Property CurrentTable As String

        Friend Sub New(ByVal session As BOSession, ByVal nombreTabla As String, ByVal vista As String,
                       ByVal campoId As String, ByVal tablaExp As String, ByVal campoExp As String)
            _BOSession = session
            Me.nombreTabla = nombreTabla
            origen = If(vista = "", nombreTabla, vista)
            Me.campoId = campoId
            Me.tablaExp = tablaExp
            Me.campoExp = campoExp
            CurrentTable = nombreTabla
            Llenar(Tables.Add(nombreTabla), "SELECT * FROM " & origen & " WHERE 1=0")
        End Sub

        ''' <summary>Setting "" clears the filter; any other value adds a condition joined with AND.</summary>
        Public Property SearchFilter As String
            Get
                Return String.Join(" AND ", filtros.Select(Function(f) "(" & f & ")"))
            End Get
            Set(ByVal value As String)
                If String.IsNullOrWhiteSpace(value) Then filtros.Clear() Else filtros.Add(value)
            End Set
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return Filas().Count
            End Get
        End Property

        Public ReadOnly Property CurrRow As Integer
            Get
                Return cursor
            End Get
        End Property

        ''' <summary>Clears the filter, the rows and the cursor; the table and its columns stay.</summary>
        Public Overrides Sub Reset()
            filtros.Clear()
            For Each t As DataTable In Tables
                t.Clear()
            Next
            cursor = 0
        End Sub

        ''' <summary>Reads the rows that the filter selects, replacing the ones held, and returns how many.</summary>
        Public Function FillBoset(Optional ByVal mode As Integer = 4) As Integer
            Dim sql = "SELECT * FROM " & origen
            If filtros.Count > 0 Then sql &= " WHERE " & SearchFilter
            If Not String.IsNullOrWhiteSpace(SqlOrderBy) Then sql &= " ORDER BY " & SqlOrderBy
            Dim t = Tabla()
            t.Clear()
            cursor = 0
            Llenar(t, sql)
            Return RowCount
        End Function

        Public Sub NextRow()
            If cursor < RowCount Then cursor += 1
        End Sub

        Public Function GetString(ByVal col As String) As String
            Dim v = Valor(col)
            Return If(IsDBNull(v), "", v.ToString())
        End Function

        Public Function GetInteger(ByVal col As String) As Integer
            Dim v = Valor(col)
            Return If(IsDBNull(v), 0, Convert.ToInt32(v))
        End Function

        Public Function GetBoolean(ByVal col As String) As Boolean
            Dim v = Valor(col)
            Return If(IsDBNull(v), False, Convert.ToBoolean(v))
        End Function

        Public Function GetObject(ByVal col As String) As Object
            Return Valor(col)
        End Function

        ''' <summary>The value the current row had when it was read or last saved.</summary>
        Public Function GetOldInteger(ByVal col As String) As Integer
            Dim r = FilaActual()
            If r Is Nothing Then Return 0
            Dim v = If(r.HasVersion(DataRowVersion.Original), r(col, DataRowVersion.Original), r(col))
            Return If(IsDBNull(v), 0, Convert.ToInt32(v))
        End Function

        Public Sub SetString(ByVal col As String, ByVal value As String)
            Asignar(col, value)
        End Sub

        Public Sub SetInteger(ByVal col As String, ByVal value As Object)
            Asignar(col, value)
        End Sub

        Public Sub SetBoolean(ByVal col As String, ByVal value As Boolean)
            Asignar(col, value)
        End Sub

        Public Sub SetDateTime(ByVal col As String, ByVal value As Object)
            Asignar(col, value)
        End Sub

        ''' <summary>A new row of the current table, not yet added.</summary>
        Public Function NewRow() As DataRow
            Return Tabla().NewRow()
        End Function

        ''' <summary>Sets a column of the row; Nothing, and "" in a column that is not text, become NULL.</summary>
        Public Sub SetNewRow(ByVal row As DataRow, ByVal col As String, ByVal value As Object)
            Dim c = row.Table.Columns(col)
            If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value) = "" AndAlso c IsNot Nothing AndAlso c.DataType IsNot GetType(String)) Then
                value = DBNull.Value
            End If
            row(col) = value
        End Sub

        ''' <summary>Adds the row to the current table and makes it the current row.</summary>
        Public Function AddRowToDataset(ByVal row As DataRow, Optional ByVal artd As ARTD = ARTD.Ninguna, Optional ByVal x As Object = Nothing) As Boolean
            Try
                Tabla().Rows.Add(row)
                cursor = Filas().IndexOf(row)
                Return True
            Catch ex As Exception
                _ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>Marks the row for deletion; Save deletes it.</summary>
        Public Function DeleteRow(ByVal index As Integer) As Boolean
            Try
                Filas()(index).Delete()
                Return True
            Catch ex As Exception
                _ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes the added, changed and deleted rows to NOMBRE_TABLA (EXP_ columns to TABLA_EXP), reads
        ''' them back so identity and ROWSTAMP are fresh, and accepts the changes. On an error, or when a
        ''' row was saved by another session since it was read, it returns False with ErrorMessage set
        ''' and leaves the changes pending.
        ''' </summary>
        Public Function Save(Optional ByVal mode As Integer = 1, Optional ByVal flag As Boolean = True, Optional ByVal ARTD As ARTD = ARTD.Ninguna) As Boolean
            _ErrorMessage = ""
            Dim t = Tabla()
            Dim cambios = t.Rows.Cast(Of DataRow)().Where(Function(r) r.RowState <> DataRowState.Unchanged).ToList()
            Dim actual = FilaActual()
            Dim propia = Not BOSession.IsOnTransaction
            Try
                If propia Then BOSession.BeginTransaction()
                If columnasTabla Is Nothing Then columnasTabla = Columnas(nombreTabla)
                If tablaExp <> "" AndAlso columnasExp Is Nothing Then columnasExp = Columnas(tablaExp)
                For Each r In cambios
                    If r.RowState = DataRowState.Deleted Then
                        Ejecutar("DELETE FROM " & nombreTabla & " WHERE " & campoId & " = @ID", False, New SqlParameter("@ID", r(campoId, DataRowVersion.Original)))
                    Else
                        Escribir(r)
                    End If
                Next
                For Each r In cambios.Where(Function(f) f.RowState <> DataRowState.Deleted)
                    Releer(r)
                Next
                If propia Then BOSession.CommitTransaction()
                t.AcceptChanges()
                If actual IsNot Nothing AndAlso actual.RowState <> DataRowState.Detached Then cursor = Filas().IndexOf(actual)
                Return True
            Catch ex As Exception
                If propia Then BOSession.RollbackTransaction()
                _ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        Public Sub BeginTransaction()
            BOSession.BeginTransaction()
        End Sub

        Public Sub CommitTransaction()
            BOSession.CommitTransaction()
        End Sub

        Public Sub RollbackTransaction(ByVal flag As Boolean)
            BOSession.RollbackTransaction()
        End Sub

        Public Function ExecuteScalar(ByVal sql As String) As Object
            Return Ejecutar(sql, True)
        End Function

        Public Function ExecuteNonQuery(ByVal sql As String) As Integer
            Return Ejecutar(sql, False)
        End Function

        ''' <summary>A reader the caller closes; outside a transaction closing it also closes its connection.</summary>
        Public Function ExecuteReader(ByVal sql As String) As SqlDataReader
            Dim cmd = BOSession.NewCommand(sql)
            Try
                If BOSession.IsOnTransaction Then Return cmd.ExecuteReader()
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                BOSession.Release(cmd)
                Throw
            End Try
        End Function

        Public Sub ExecuteSp(ByVal name As String, ByVal params() As BoParameter)
            Dim lista As New List(Of SqlParameter)
            For Each p In params
                Dim parametro As New SqlParameter(p.Name, SqlDbType.Int)
                If p.Value Is Nothing OrElse IsDBNull(p.Value) OrElse p.Value.ToString() = "" Then
                    parametro.Value = DBNull.Value
                Else
                    parametro.Value = CInt(p.Value)
                End If
                lista.Add(parametro)
            Next
            Dim cmd = BOSession.NewCommand(name)
            Try
                cmd.CommandType = CommandType.StoredProcedure
                cmd.Parameters.AddRange(lista.ToArray())
                cmd.ExecuteNonQuery()
            Finally
                BOSession.Release(cmd)
            End Try
        End Sub

        Public Function GetDBDate() As DateTime
            Return CDate(ExecuteScalar("SELECT GETDATE()"))
        End Function

        ''' <summary>Doubles the quotes of a value that the caller puts between quotes in SQL.</summary>
        Public Function CleanSqlInyection(ByVal s As String) As String
            Return If(s, "").Replace("'", "''")
        End Function

        Private Function Tabla() As DataTable
            Dim t = If(String.IsNullOrEmpty(CurrentTable), Nothing, Tables(CurrentTable))
            Return If(t, Tables(0))
        End Function

        Private Function Filas() As List(Of DataRow)
            Return Tabla().Rows.Cast(Of DataRow)().Where(Function(r) r.RowState <> DataRowState.Deleted).ToList()
        End Function

        Private Function FilaActual() As DataRow
            Dim f = Filas()
            Return If(cursor >= 0 AndAlso cursor < f.Count, f(cursor), Nothing)
        End Function

        Private Function Valor(ByVal col As String) As Object
            Dim r = FilaActual()
            If r Is Nothing Then Return DBNull.Value
            Return r(col)
        End Function

        Private Sub Asignar(ByVal col As String, ByVal value As Object)
            Dim r = FilaActual()
            If r Is Nothing Then Throw New InvalidOperationException("No hay un registro actual.")
            SetNewRow(r, col, value)
        End Sub

        Private Sub Llenar(ByVal t As DataTable, ByVal sql As String, ByVal ParamArray params() As SqlParameter)
            Dim cmd = BOSession.NewCommand(sql)
            Try
                cmd.Parameters.AddRange(params)
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(t)
                End Using
            Finally
                BOSession.Release(cmd)
            End Try
        End Sub

        Private Function Ejecutar(ByVal sql As String, ByVal escalar As Boolean, ByVal ParamArray params() As SqlParameter) As Object
            Dim cmd = BOSession.NewCommand(sql)
            Try
                cmd.Parameters.AddRange(params)
                If escalar Then Return cmd.ExecuteScalar()
                Return cmd.ExecuteNonQuery()
            Finally
                BOSession.Release(cmd)
            End Try
        End Function

        ''' <summary>The columns of a database table, each True unless it is an identity or a rowversion.</summary>
        Private Function Columnas(ByVal nombre As String) As Dictionary(Of String, Boolean)
            Dim d As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
            Dim cmd = BOSession.NewCommand("SELECT * FROM " & nombre & " WHERE 1=0")
            Try
                Using rd = cmd.ExecuteReader()
                    For Each s As DataRow In rd.GetSchemaTable().Rows
                        Dim tipo = s("DataTypeName").ToString().ToLowerInvariant()
                        d(s("ColumnName").ToString()) = Not (Si(s("IsIdentity")) OrElse Si(s("IsAutoIncrement")) OrElse
                            tipo = "timestamp" OrElse tipo = "rowversion" OrElse s("ColumnName").ToString().ToUpperInvariant() = "ROWSTAMP")
                    Next
                End Using
            Finally
                BOSession.Release(cmd)
            End Try
            Return d
        End Function

        Private Shared Function Si(ByVal v As Object) As Boolean
            Return Not IsDBNull(v) AndAlso CBool(v)
        End Function

        ''' <summary>True when Save writes the column: set on a new row, or changed on a read one.</summary>
        Private Shared Function Cambio(ByVal r As DataRow, ByVal c As DataColumn) As Boolean
            If r.RowState = DataRowState.Added Then Return Not IsDBNull(r(c))
            Return Not Object.Equals(r(c, DataRowVersion.Original), r(c))
        End Function

        Private Shared Function EsExp(ByVal c As DataColumn) As Boolean
            Return c.ColumnName.StartsWith("EXP_", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Sub Escribir(ByVal r As DataRow)
            Dim columnas = r.Table.Columns.Cast(Of DataColumn)()
            Dim propias = columnas.Where(Function(c) Not EsExp(c) AndAlso Escribible(columnasTabla, c.ColumnName) AndAlso Cambio(r, c)).ToList()
            If r.RowState = DataRowState.Added Then
                Dim sql = "INSERT INTO " & nombreTabla & " (" & String.Join(", ", propias.Select(Function(c) c.ColumnName)) &
                          ") VALUES (" & String.Join(", ", propias.Select(Function(c, i) "@p" & i)) & ")"
                Dim sinId = IsDBNull(r(campoId))
                If sinId Then sql &= "; SELECT SCOPE_IDENTITY()"
                Dim id = Ejecutar(sql, sinId, Parametros(r, propias))
                If sinId Then r(campoId) = id
            Else
                propias.RemoveAll(Function(c) String.Equals(c.ColumnName, campoId, StringComparison.OrdinalIgnoreCase))
                If propias.Count > 0 Then
                    Actualizar(nombreTabla, campoId, r(campoId, DataRowVersion.Original), r, propias, "")
                End If
            End If
            If tablaExp <> "" AndAlso r.Table.Columns.Contains(campoExp) AndAlso Not IsDBNull(r(campoExp)) Then
                Dim exp = columnas.Where(Function(c) EsExp(c) AndAlso Escribible(columnasExp, c.ColumnName.Substring(4)) AndAlso Cambio(r, c)).ToList()
                If exp.Count > 0 Then Actualizar(tablaExp, campoExp, r(campoExp), r, exp, "EXP_")
            End If
        End Sub

        Private Shared Function Escribible(ByVal d As Dictionary(Of String, Boolean), ByVal col As String) As Boolean
            Dim ok As Boolean
            Return d.TryGetValue(col, ok) AndAlso ok
        End Function

        Private Sub Actualizar(ByVal destino As String, ByVal clave As String, ByVal valorClave As Object,
                               ByVal r As DataRow, ByVal cols As List(Of DataColumn), ByVal prefijo As String)
            Dim sets = cols.Select(Function(c, i) c.ColumnName.Substring(prefijo.Length) & " = @p" & i)
            Dim ps = Parametros(r, cols).ToList()
            ps.Add(New SqlParameter("@ID", valorClave))
            Dim sql = "UPDATE " & destino & " SET " & String.Join(", ", sets) & " WHERE " & clave & " = @ID"
            ' A row of a table with ROWSTAMP is written only while its ROWSTAMP is still the one read.
            Dim conRowstamp = prefijo = "" AndAlso columnasTabla.ContainsKey("ROWSTAMP") AndAlso r.Table.Columns.Contains("ROWSTAMP")
            If conRowstamp Then
                sql &= " AND ROWSTAMP = @ROWSTAMP"
                ps.Add(New SqlParameter("@ROWSTAMP", SqlDbType.Binary, 8) With {.Value = r("ROWSTAMP", DataRowVersion.Original)})
            End If
            If CInt(Ejecutar(sql, False, ps.ToArray())) = 0 AndAlso conRowstamp Then
                Throw New DBConcurrencyException("Los datos fueron modificados por otra sesión. Vuelva a cargar la página.")
            End If
        End Sub

        Private Shared Function Parametros(ByVal r As DataRow, ByVal cols As List(Of DataColumn)) As SqlParameter()
            Return cols.Select(Function(c, i) New SqlParameter("@p" & i, TipoSql(c.DataType)) With {.Value = r(c)}).ToArray()
        End Function

        Private Shared Function TipoSql(ByVal t As Type) As SqlDbType
            Select Case Type.GetTypeCode(t)
                Case TypeCode.Int32 : Return SqlDbType.Int
                Case TypeCode.Boolean : Return SqlDbType.Bit
                Case TypeCode.DateTime : Return SqlDbType.DateTime
            End Select
            Return SqlDbType.NVarChar
        End Function

        ''' <summary>Reads the saved row again from the SELECT source, so identity, ROWSTAMP and EXP_ values are fresh.</summary>
        Private Sub Releer(ByVal r As DataRow)
            Dim releida As New DataTable()
            Llenar(releida, "SELECT * FROM " & origen & " WHERE " & campoId & " = @ID", New SqlParameter("@ID", r(campoId)))
            If releida.Rows.Count = 0 Then Return
            For Each c As DataColumn In r.Table.Columns
                If releida.Columns.Contains(c.ColumnName) Then r(c) = releida.Rows(0)(c.ColumnName)
            Next
        End Sub

    End Class

End Namespace
