' Stand-in for Microsoft SQL Server (part of the TDS listener): answers with SQL Server's types. PostgreSQL result
' columns are described in COLMETADATA as INT/BIGINT, BIT (columns of the tsql_bit domain), DECIMAL, DATETIME,
' NVARCHAR or BINARY(8) (rowversion), with column names in upper case.
Imports System.Numerics
Imports System.Text
Imports Npgsql

''' <summary>
''' Describes PostgreSQL result columns for TDS and writes their values. Describe chooses a ColKind
''' from the PostgreSQL type name and takes a numeric column's scale from the largest scale among
''' the supplied values. It reads identity columns from pg_attribute once per table and keeps them
''' until Invalidate clears the cache. WriteMetadata and WriteValue must receive the same
''' ColumnInfo, since each value's length prefix follows the type announced in COLMETADATA.
''' </summary>
Public Enum ColKind
    Int4
    Int8
    Bit
    Dec
    DateTime
    NVarChar
    NVarCharMax
    RowVersion
End Enum

Public Class ColumnInfo
    Public Name As String
    Public Kind As ColKind
    Public Scale As Integer
    Public Identity As Boolean
End Class

Public Module Types
    Public ConnString As String
    Private ReadOnly _rels As New Dictionary(Of UInteger, HashSet(Of Integer))
    Private ReadOnly _lock As New Object()

    Public Sub Invalidate()
        SyncLock _lock
            _rels.Clear()
        End SyncLock
    End Sub

    ''' <summary>True for an identity column of a table (from pg_attribute, cached).</summary>
    Private Function IsIdentity(relid As UInteger, attnum As Integer) As Boolean
        If relid = 0 Then Return False
        SyncLock _lock
            Dim cols As HashSet(Of Integer) = Nothing
            If Not _rels.TryGetValue(relid, cols) Then
                cols = New HashSet(Of Integer)
                Using c As New NpgsqlConnection(ConnString)
                    c.Open()
                    Using cmd As New NpgsqlCommand("SELECT a.attnum::int FROM pg_attribute a WHERE a.attrelid = $1 AND a.attnum > 0 AND a.attidentity <> ''", c)
                        cmd.Parameters.Add(New NpgsqlParameter() With {.Value = relid, .NpgsqlDbType = NpgsqlTypes.NpgsqlDbType.Oid})
                        Using rd = cmd.ExecuteReader()
                            While rd.Read()
                                cols.Add(rd.GetInt32(0))
                            End While
                        End Using
                    End Using
                End Using
                _rels(relid) = cols
            End If
            Return cols.Contains(attnum)
        End SyncLock
    End Function

    Public Function Describe(name As String, pgType As String, relid As UInteger, attnum As Integer, values As IEnumerable(Of Object)) As ColumnInfo
        Dim c As New ColumnInfo With {.Name = If(name = "?column?", "", name.ToUpperInvariant())}
        Dim t = pgType.ToLowerInvariant()
        c.Identity = IsIdentity(relid, attnum)
        Select Case True
            ' Every smallint column is sent as BIT, where SQL Server would send a SMALLINT column
            ' as SMALLINT.
            Case t = "smallint" : c.Kind = ColKind.Bit
            Case t = "integer" : c.Kind = ColKind.Int4
            Case t = "bigint" : c.Kind = ColKind.Int8
            Case t.StartsWith("numeric")
                c.Kind = ColKind.Dec
                c.Scale = 0
                For Each v In values
                    If TypeOf v Is Decimal Then c.Scale = Math.Max(c.Scale, CInt((Decimal.GetBits(DirectCast(v, Decimal))(3) >> 16) And &HFF))
                Next
            Case t.StartsWith("timestamp") : c.Kind = ColKind.DateTime
            Case t = "bytea" : c.Kind = ColKind.RowVersion
            Case Else
                c.Kind = If(values.Any(Function(v) v IsNot Nothing AndAlso v.ToString().Length > 4000), ColKind.NVarCharMax, ColKind.NVarChar)
        End Select
        Return c
    End Function

    Public Sub WriteMetadata(w As TdsWriter, cols As ColumnInfo())
        w.U8(&H81)
        w.U16(cols.Length)
        For Each c In cols
            w.U32(If(c.Kind = ColKind.RowVersion, 80UI, 0UI))   ' user type 80 = timestamp
            If c.Identity Then
                w.U16(&H11) ' nullable (INTN carries a length byte) + identity
            Else
                w.U16(&H9) ' nullable, updatable unknown
            End If
            Select Case c.Kind
                Case ColKind.Int4 : w.U8(&H26) : w.U8(4)
                Case ColKind.Int8 : w.U8(&H26) : w.U8(8)
                Case ColKind.Bit : w.U8(&H68) : w.U8(1)
                ' Precision is always 38 here, while SQL Server announces the column's declared
                ' precision.
                Case ColKind.Dec : w.U8(&H6A) : w.U8(17) : w.U8(38) : w.U8(CByte(c.Scale))
                Case ColKind.DateTime : w.U8(&H6F) : w.U8(8)
                Case ColKind.NVarChar : w.U8(&HE7) : w.U16(8000) : w.Raw(Collation)
                Case ColKind.NVarCharMax : w.U8(&HE7) : w.U16(&HFFFF) : w.Raw(Collation)
                Case ColKind.RowVersion : w.U8(&HAD) : w.U16(8)
            End Select
            w.BVarChar(c.Name)
        Next
    End Sub

    Public Sub WriteValue(w As TdsWriter, c As ColumnInfo, v As Object)
        Select Case c.Kind
            Case ColKind.Int4, ColKind.Int8
                If v Is Nothing Then w.U8(0) : Return
                Dim l = Convert.ToInt64(v)
                If c.Kind = ColKind.Int4 Then w.U8(4) : w.I32(CInt(l)) Else w.U8(8) : w.I64(l)
            Case ColKind.Bit
                If v Is Nothing Then w.U8(0) : Return
                w.U8(1)
                w.U8(If(Convert.ToInt64(v) <> 0, CByte(1), CByte(0)))
            Case ColKind.Dec
                If v Is Nothing Then w.U8(0) : Return
                Dim d = Convert.ToDecimal(v)
                Dim scaled = Decimal.Round(d * CDec(Math.Pow(10, c.Scale)), 0)
                Dim big = BigInteger.Parse(Decimal.Truncate(Math.Abs(scaled)).ToString(Globalization.CultureInfo.InvariantCulture))
                Dim bytes = big.ToByteArray()
                Dim mag(15) As Byte
                Array.Copy(bytes, mag, Math.Min(16, bytes.Length))
                w.U8(17)
                w.U8(If(d < 0, CByte(0), CByte(1)))
                w.Raw(mag)
            Case ColKind.DateTime
                If v Is Nothing Then w.U8(0) : Return
                Dim dt = DirectCast(v, DateTime)
                Dim days = CInt((dt.Date - New DateTime(1900, 1, 1)).TotalDays)
                Dim ticks = CLng(Math.Round(dt.TimeOfDay.Ticks / 10000000.0 * 300.0))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                w.U8(8) : w.I32(days) : w.U32(CUInt(ticks))
            Case ColKind.NVarChar
                If v Is Nothing Then w.U16(&HFFFF) : Return
                Dim b = Encoding.Unicode.GetBytes(AsText(v))
                w.U16(b.Length) : w.Raw(b)
            Case ColKind.RowVersion
                If v Is Nothing Then w.U16(&HFFFF) : Return
                Dim b = DirectCast(v, Byte())
                If b.Length <> 8 Then
                    Dim p(7) As Byte
                    Array.Copy(b, 0, p, Math.Max(0, 8 - b.Length), Math.Min(8, b.Length))
                    b = p
                End If
                w.U16(b.Length) : w.Raw(b)
            Case ColKind.NVarCharMax
                If v Is Nothing Then w.I64(-1) : Return
                Dim b = Encoding.Unicode.GetBytes(AsText(v))
                w.I64(b.Length)
                If b.Length > 0 Then w.I32(b.Length) : w.Raw(b)
                w.I32(0)
        End Select
    End Sub

    Private Function AsText(v As Object) As String
        If TypeOf v Is String Then Return DirectCast(v, String)
        If TypeOf v Is IFormattable Then Return DirectCast(v, IFormattable).ToString(Nothing, Globalization.CultureInfo.InvariantCulture)
        Return v.ToString()
    End Function
End Module
