' Stand-in for Microsoft SQL Server (part of the TDS listener): turns the T-SQL that the site sends into SQL that
' PostgreSQL runs. Each batch is parsed with ScriptDom (TSql160Parser); the text of a statement is rebuilt from
' its tokens, and the fragments PostgreSQL rejects are rewritten (alias = expr, CONVERT, TOP, UPDATE alias … FROM,
' dbo. names, N'' literals, [names], glued tokens, T-SQL types, IDENTITY, CREATE PROCEDURE/FUNCTION → PL/pgSQL).
Imports System.IO
Imports System.Text
Imports Microsoft.SqlServer.TransactSql.ScriptDom

Public Module TSql
    Public Function Parse(text As String, ByRef errors As IList(Of ParseError)) As TSqlScript
        Dim parser As New TSql160Parser(True)
        Using r As New StringReader(text)
            Return TryCast(parser.Parse(r, errors), TSqlScript)
        End Using
    End Function

    ''' <summary>Name of a schema object without server/database/schema parts, lower case (as PostgreSQL folds it).</summary>
    Public Function ObjName(n As SchemaObjectName) As String
        Return n.BaseIdentifier.Value.ToLowerInvariant()
    End Function

    Public Function VarName(name As String) As String
        Return "v_" & name.TrimStart("@"c).ToLowerInvariant()
    End Function

    Private ReadOnly PgReserved As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "all", "analyse", "analyze", "and", "any", "array", "as", "asc", "asymmetric", "both", "case", "cast", "check",
        "collate", "column", "constraint", "create", "current_catalog", "current_date", "current_role", "current_time",
        "current_timestamp", "current_user", "default", "deferrable", "desc", "distinct", "do", "else", "end", "except",
        "false", "fetch", "for", "foreign", "from", "grant", "group", "having", "in", "initially", "intersect", "into",
        "lateral", "leading", "limit", "localtime", "localtimestamp", "not", "null", "offset", "on", "only", "or", "order",
        "placing", "primary", "references", "returning", "select", "session_user", "some", "symmetric", "table", "then",
        "to", "trailing", "true", "union", "unique", "user", "using", "variadic", "when", "where", "window", "with",
        "authorization", "binary", "collation", "concurrently", "cross", "current_schema", "freeze", "full", "ilike",
        "inner", "is", "join", "left", "like", "natural", "notnull", "outer", "overlaps", "right", "similar",
        "tablesample", "verbose"}

    Public Function QuoteName(name As String) As String
        Return """" & name.ToLowerInvariant().Replace("""", """""") & """"
    End Function

    ''' <summary>PostgreSQL type for a T-SQL type.</summary>
    Public Function MapType(dt As DataTypeReference) As String
        Dim sdt = TryCast(dt, SqlDataTypeReference)
        If sdt Is Nothing Then
            Dim n = If(dt.Name IsNot Nothing, dt.Name.BaseIdentifier.Value.ToLowerInvariant(), "text")
            Select Case n
                Case "sysname" : Return "varchar(128)"
                Case "rowversion", "timestamp" : Return "tsql_rowversion"
                Case Else : Return n
            End Select
        End If
        Dim ps = sdt.Parameters
        Dim p0 = If(ps.Count > 0, ps(0), Nothing)
        Dim isMax = p0 IsNot Nothing AndAlso TypeOf p0 Is MaxLiteral
        Select Case sdt.SqlDataTypeOption
            Case SqlDataTypeOption.Int : Return "integer"
            Case SqlDataTypeOption.BigInt : Return "bigint"
            Case SqlDataTypeOption.SmallInt, SqlDataTypeOption.TinyInt : Return "smallint"
            Case SqlDataTypeOption.Bit : Return "tsql_bit"
            Case SqlDataTypeOption.Decimal, SqlDataTypeOption.Numeric
                If ps.Count = 0 Then Return "numeric(18,0)"
                Return "numeric(" & String.Join(",", ps.Select(Function(x) x.Value)) & ")"
            Case SqlDataTypeOption.Money : Return "numeric(19,4)"
            Case SqlDataTypeOption.SmallMoney : Return "numeric(10,4)"
            Case SqlDataTypeOption.Float
                If p0 IsNot Nothing AndAlso Val(p0.Value) <= 24 Then Return "real"
                Return "double precision"
            Case SqlDataTypeOption.Real : Return "real"
            Case SqlDataTypeOption.Char, SqlDataTypeOption.NChar
                Return "char(" & If(p0 Is Nothing, "1", p0.Value) & ")"
            Case SqlDataTypeOption.VarChar, SqlDataTypeOption.NVarChar
                If isMax Then Return "text"
                If p0 Is Nothing Then Return "varchar"
                Return "varchar(" & p0.Value & ")"
            Case SqlDataTypeOption.Text, SqlDataTypeOption.NText : Return "text"
            Case SqlDataTypeOption.DateTime, SqlDataTypeOption.DateTime2, SqlDataTypeOption.SmallDateTime : Return "timestamp"
            Case SqlDataTypeOption.Date : Return "date"
            Case SqlDataTypeOption.Time : Return "time"
            Case SqlDataTypeOption.DateTimeOffset : Return "timestamptz"
            Case SqlDataTypeOption.Binary, SqlDataTypeOption.VarBinary, SqlDataTypeOption.Image : Return "bytea"
            Case SqlDataTypeOption.Timestamp, SqlDataTypeOption.Rowversion : Return "tsql_rowversion"
            Case SqlDataTypeOption.UniqueIdentifier : Return "uuid"
            Case SqlDataTypeOption.Sql_Variant : Return "text"
            Case Else : Return "text"
        End Select
    End Function

    Public Function IsDateType(dt As DataTypeReference) As Boolean
        Dim s = TryCast(dt, SqlDataTypeReference)
        If s Is Nothing Then Return False
        Select Case s.SqlDataTypeOption
            Case SqlDataTypeOption.DateTime, SqlDataTypeOption.DateTime2, SqlDataTypeOption.SmallDateTime, SqlDataTypeOption.Date
                Return True
        End Select
        Return False
    End Function

    Public Function IsCharType(dt As DataTypeReference) As Boolean
        Dim s = TryCast(dt, SqlDataTypeReference)
        If s Is Nothing Then Return False
        Select Case s.SqlDataTypeOption
            Case SqlDataTypeOption.Char, SqlDataTypeOption.NChar, SqlDataTypeOption.VarChar, SqlDataTypeOption.NVarChar
                Return True
        End Select
        Return False
    End Function

    Friend Function IsReservedPg(word As String) As Boolean
        Return PgReserved.Contains(word)
    End Function
End Module

''' <summary>Rebuilds the text of fragments of one parsed statement as PostgreSQL SQL.</summary>
Public Class Renderer
    Private ReadOnly _tokens As IList(Of TSqlParserToken)
    Private ReadOnly _rw As New Dictionary(Of Integer, List(Of TSqlFragment))
    Private ReadOnly _tokenText As New Dictionary(Of Integer, String)
    Private ReadOnly _active As New HashSet(Of TSqlFragment)
    Private ReadOnly _selectInto As New Dictionary(Of TSqlFragment, List(Of String))

    ''' <summary>True inside PL/pgSQL bodies: @x becomes v_x. Otherwise @x becomes $n (see Params).</summary>
    Public PlMode As Boolean
    ''' <summary>True inside a function body: RETURN keeps its value.</summary>
    Public InFunction As Boolean
    ''' <summary>Variables met outside PL/pgSQL, in the order of their $n (lower case, with @).</summary>
    Public ReadOnly Params As New List(Of String)
    ''' <summary>Statements to run after the main one (e.g. the rowversion trigger of a new table).</summary>
    Public ReadOnly After As New List(Of String)
    ''' <summary>Value text for @@ROWCOUNT, @@TRANCOUNT…</summary>
    Public GlobalValue As Func(Of String, String) = Function(n) "NULL"

    Public Sub New(root As TSqlFragment)
        _tokens = root.ScriptTokenStream
        root.Accept(New Collector(Me))
    End Sub

    Private Sub Register(f As TSqlFragment)
        If f Is Nothing OrElse f.FirstTokenIndex < 0 Then Return
        Dim l As List(Of TSqlFragment) = Nothing
        If Not _rw.TryGetValue(f.FirstTokenIndex, l) Then
            l = New List(Of TSqlFragment)
            _rw(f.FirstTokenIndex) = l
        End If
        l.Add(f)
    End Sub

    Private Function NextToken(i As Integer) As Integer
        Dim j = i + 1
        While j < _tokens.Count
            Select Case _tokens(j).TokenType
                Case TSqlTokenType.WhiteSpace, TSqlTokenType.SingleLineComment, TSqlTokenType.MultilineComment
                    j += 1
                Case Else
                    Return j
            End Select
        End While
        Return -1
    End Function

    ''' <summary>Marks the fragments that need a rewrite.</summary>
    Private Class Collector
        Inherits TSqlFragmentVisitor
        Private ReadOnly R As Renderer
        Public Sub New(r As Renderer)
            Me.R = r
        End Sub

        Public Overrides Sub Visit(node As TSqlFragment)
            Select Case True
                Case TypeOf node Is SelectScalarExpression
                    ' named columns get "AS name"; unnamed expressions get no name, as in SQL Server
                    Dim se = DirectCast(node, SelectScalarExpression)
                    If se.ColumnName IsNot Nothing OrElse Not TypeOf se.Expression Is ColumnReferenceExpression Then R.Register(node)
                Case TypeOf node Is SelectSetVariable, TypeOf node Is ConvertCall, TypeOf node Is TryConvertCall,
                     TypeOf node Is DataTypeReference, TypeOf node Is IIfCall, TypeOf node Is TopRowFilter,
                     TypeOf node Is IdentityOptions, TypeOf node Is UniqueConstraintDefinition,
                     TypeOf node Is CreateTableStatement, TypeOf node Is GlobalVariableExpression
                    R.Register(node)
                Case TypeOf node Is QuerySpecification
                    Dim q = DirectCast(node, QuerySpecification)
                    If q.TopRowFilter IsNot Nothing Then R.Register(node)
                    If q.SelectElements.Count > 0 AndAlso q.SelectElements.All(Function(e) TypeOf e Is SelectSetVariable) Then
                        R._selectInto(q.SelectElements.Last()) = q.SelectElements.Select(Function(e) DirectCast(e, SelectSetVariable).Variable.Name).ToList()
                    End If
                Case TypeOf node Is UpdateSpecification
                    If DirectCast(node, UpdateSpecification).FromClause IsNot Nothing Then R.Register(node)
                Case TypeOf node Is AssignmentSetClause
                    Dim a = DirectCast(node, AssignmentSetClause)
                    If a.Column IsNot Nothing AndAlso a.Column.MultiPartIdentifier IsNot Nothing AndAlso a.Column.MultiPartIdentifier.Count > 1 Then R.Register(node)
                Case TypeOf node Is FunctionCall
                    Select Case DirectCast(node, FunctionCall).FunctionName.Value.ToUpperInvariant()
                        Case "LEN", "DATALENGTH", "CHARINDEX", "YEAR", "MONTH", "DAY", "DATEADD", "DATEDIFF"
                            R.Register(node)
                        Case "ISNULL"
                            ' an untyped first argument (NULL, a parameter) must not pick isnull(timestamp, integer)
                            Dim a0 = DirectCast(node, FunctionCall).Parameters(0)
                            If TypeOf a0 Is NullLiteral OrElse TypeOf a0 Is VariableReference Then R.Register(node)
                    End Select
                Case TypeOf node Is NamedTableReference
                    If DirectCast(node, NamedTableReference).TableHints.Count > 0 Then R.Register(node)
                Case TypeOf node Is InsertSpecification
                    Dim i = node.FirstTokenIndex
                    If R._tokens(i).TokenType = TSqlTokenType.Insert Then
                        Dim j = R.NextToken(i)
                        If j > 0 AndAlso R._tokens(j).TokenType <> TSqlTokenType.Into Then R._tokenText(i) = "INSERT INTO"
                    End If
                Case TypeOf node Is DeleteSpecification
                    Dim i = node.FirstTokenIndex
                    If R._tokens(i).TokenType = TSqlTokenType.Delete Then
                        Dim j = R.NextToken(i)
                        If j > 0 AndAlso R._tokens(j).TokenType <> TSqlTokenType.From Then R._tokenText(i) = "DELETE FROM"
                    End If
            End Select
        End Sub
    End Class

    ' ---------------- rendering ----------------

    Public Function Render(f As TSqlFragment) As String
        If f Is Nothing Then Return ""
        Dim sb As New StringBuilder()
        RenderRange(sb, f.FirstTokenIndex, f.LastTokenIndex)
        Return sb.ToString().Trim()
    End Function

    Private Shared Sub Append(sb As StringBuilder, s As String)
        If s.Length = 0 Then Return
        If sb.Length > 0 Then
            Dim a = sb(sb.Length - 1)
            Dim b = s(0)
            If (Char.IsLetterOrDigit(a) OrElse a = "_"c) AndAlso (Char.IsLetterOrDigit(b) OrElse b = "_"c OrElse b = "$"c) Then sb.Append(" "c)
        End If
        sb.Append(s)
    End Sub

    Private Sub RenderRange(sb As StringBuilder, first As Integer, last As Integer)
        Dim i = first
        While i <= last
            Dim cands As List(Of TSqlFragment) = Nothing
            Dim pick As TSqlFragment = Nothing
            If _rw.TryGetValue(i, cands) Then
                For Each c In cands
                    If c.LastTokenIndex <= last AndAlso Not _active.Contains(c) AndAlso (pick Is Nothing OrElse c.LastTokenIndex > pick.LastTokenIndex) Then pick = c
                Next
            End If
            If pick IsNot Nothing Then
                _active.Add(pick)
                Try
                    Append(sb, Rewrite(pick))
                Finally
                    _active.Remove(pick)
                End Try
                i = pick.LastTokenIndex + 1
                Continue While
            End If
            i = EmitToken(sb, i, last)
        End While
    End Sub

    ''' <summary>Writes token i; returns the index of the next token to write.</summary>
    Private Function EmitToken(sb As StringBuilder, i As Integer, last As Integer) As Integer
        Dim t = _tokens(i)
        Dim replaced As String = Nothing
        If _tokenText.TryGetValue(i, replaced) Then
            Append(sb, replaced)
            Return i + 1
        End If
        Select Case t.TokenType
            Case TSqlTokenType.WhiteSpace, TSqlTokenType.SingleLineComment, TSqlTokenType.MultilineComment
                If sb.Length > 0 AndAlso sb(sb.Length - 1) <> " "c Then sb.Append(" "c)
            Case TSqlTokenType.Semicolon, TSqlTokenType.EndOfFile
            Case TSqlTokenType.Clustered, TSqlTokenType.NonClustered
            Case TSqlTokenType.Identifier, TSqlTokenType.QuotedIdentifier, TSqlTokenType.AsciiStringOrQuotedIdentifier
                Dim name = t.Text
                Dim quoted = t.TokenType <> TSqlTokenType.Identifier
                If quoted Then name = name.Substring(1, name.Length - 2).Replace("]]", "]").Replace("""""", """")
                If name.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then
                    Dim j = NextToken(i)
                    If j > 0 AndAlso j <= last AndAlso _tokens(j).TokenType = TSqlTokenType.Dot Then Return j + 1
                End If
                Dim nx = NextToken(i)
                Dim isCall = nx > 0 AndAlso _tokens(nx).TokenType = TSqlTokenType.LeftParenthesis
                If quoted OrElse (IsReservedPg(name) AndAlso Not isCall) Then
                    Append(sb, QuoteName(name))
                Else
                    Append(sb, name)
                End If
            Case TSqlTokenType.Variable
                Append(sb, MapVariable(t.Text))
            Case TSqlTokenType.UnicodeStringLiteral
                Append(sb, t.Text.Substring(1))
            Case Else
                Append(sb, t.Text)
        End Select
        Return i + 1
    End Function

    Private Function MapVariable(name As String) As String
        If name.StartsWith("@@") Then Return MapGlobal(name)
        If PlMode Then Return VarName(name)
        Dim key = name.ToLowerInvariant()
        Dim idx = Params.IndexOf(key)
        If idx < 0 Then
            Params.Add(key)
            idx = Params.Count - 1
        End If
        Return "$" & (idx + 1).ToString()
    End Function

    Private Function MapGlobal(name As String) As String
        Select Case name.ToUpperInvariant()
            Case "@@IDENTITY" : Return "scope_identity()"
            Case "@@SPID" : Return "pg_backend_pid()"
            Case "@@VERSION" : Return "'Microsoft SQL Server stand-in on ' || version()"
            Case Else : Return GlobalValue(name.ToUpperInvariant())
        End Select
    End Function

    ' ---------------- rewrites ----------------

    Private Function Rewrite(f As TSqlFragment) As String
        Select Case True
            Case TypeOf f Is SelectScalarExpression
                Dim s = DirectCast(f, SelectScalarExpression)
                Return Render(s.Expression) & " AS " & If(s.ColumnName Is Nothing, QuoteName("?column?"), QuoteName(s.ColumnName.Value))

            Case TypeOf f Is SelectSetVariable
                Dim s = DirectCast(f, SelectSetVariable)
                Dim txt = Render(s.Expression)
                Dim vars As List(Of String) = Nothing
                If PlMode AndAlso _selectInto.TryGetValue(f, vars) Then txt &= " INTO " & String.Join(", ", vars.Select(AddressOf VarName))
                Return txt

            Case TypeOf f Is GlobalVariableExpression
                Return MapGlobal(DirectCast(f, GlobalVariableExpression).Name)

            Case TypeOf f Is ConvertCall
                Dim c = DirectCast(f, ConvertCall)
                Return ConvertText(c.DataType, c.Parameter, c.Style)
            Case TypeOf f Is TryConvertCall
                Dim c = DirectCast(f, TryConvertCall)
                Return ConvertText(c.DataType, c.Parameter, c.Style)

            Case TypeOf f Is DataTypeReference
                Return MapType(DirectCast(f, DataTypeReference))

            Case TypeOf f Is IIfCall
                Dim c = DirectCast(f, IIfCall)
                Return "(CASE WHEN " & Render(c.Predicate) & " THEN " & Render(c.ThenExpression) & " ELSE " & Render(c.ElseExpression) & " END)"

            Case TypeOf f Is TopRowFilter
                Return ""

            Case TypeOf f Is QuerySpecification
                Dim q = DirectCast(f, QuerySpecification)
                Dim sb As New StringBuilder()
                RenderRange(sb, q.FirstTokenIndex, q.LastTokenIndex)
                Dim lim = Render(q.TopRowFilter.Expression)
                If q.TopRowFilter.Percent Then Return sb.ToString()
                Return sb.ToString().TrimEnd() & " LIMIT " & lim

            Case TypeOf f Is UpdateSpecification
                Return RewriteUpdate(DirectCast(f, UpdateSpecification))

            Case TypeOf f Is AssignmentSetClause
                Dim a = DirectCast(f, AssignmentSetClause)
                Dim ids = a.Column.MultiPartIdentifier.Identifiers
                Dim col = ids(ids.Count - 1).Value
                Return If(IsReservedPg(col), QuoteName(col), col) & " = " & Render(a.NewValue)

            Case TypeOf f Is FunctionCall
                Return RewriteFunction(DirectCast(f, FunctionCall))

            Case TypeOf f Is NamedTableReference
                Dim n = DirectCast(f, NamedTableReference)
                Return Render(n.SchemaObject) & If(n.Alias IsNot Nothing, " " & Render(n.Alias), "")

            Case TypeOf f Is IdentityOptions
                Dim o = DirectCast(f, IdentityOptions)
                Dim seed = If(o.IdentitySeed IsNot Nothing, Render(o.IdentitySeed), "1")
                Dim inc = If(o.IdentityIncrement IsNot Nothing, Render(o.IdentityIncrement), "1")
                Return "GENERATED BY DEFAULT AS IDENTITY (START WITH " & seed & " INCREMENT BY " & inc & ")"

            Case TypeOf f Is UniqueConstraintDefinition
                Dim u = DirectCast(f, UniqueConstraintDefinition)
                Dim sb As New StringBuilder()
                If u.ConstraintIdentifier IsNot Nothing Then sb.Append("CONSTRAINT " & QuoteName(u.ConstraintIdentifier.Value) & " ")
                sb.Append(If(u.IsPrimaryKey, "PRIMARY KEY", "UNIQUE"))
                If u.Columns.Count > 0 Then sb.Append(" (" & String.Join(", ", u.Columns.Select(Function(c) Render(c.Column))) & ")")
                Return sb.ToString()

            Case TypeOf f Is CreateTableStatement
                Return RewriteCreateTable(DirectCast(f, CreateTableStatement))
        End Select
        Dim sb2 As New StringBuilder()
        RenderRange(sb2, f.FirstTokenIndex, f.LastTokenIndex)
        Return sb2.ToString()
    End Function

    Private Function ConvertText(dt As DataTypeReference, p As ScalarExpression, style As ScalarExpression) As String
        Dim arg = Render(p)
        Dim st = If(style IsNot Nothing, Render(style).Trim("("c, ")"c, " "c), "")
        If IsDateType(dt) AndAlso st <> "" Then
            Dim fmt As String = Nothing
            Select Case st
                Case "103", "3" : fmt = "DD/MM/YYYY"
                Case "101", "1" : fmt = "MM/DD/YYYY"
                Case "104", "4" : fmt = "DD.MM.YYYY"
                Case "105", "5" : fmt = "DD-MM-YYYY"
                Case "112" : fmt = "YYYYMMDD"
            End Select
            If fmt IsNot Nothing Then Return "CAST(to_date(" & arg & ", '" & fmt & "') AS " & MapType(dt) & ")"
        ElseIf IsCharType(dt) AndAlso st <> "" Then
            Dim fmt As String = Nothing
            Select Case st
                Case "103", "3" : fmt = "DD/MM/YYYY"
                Case "101", "1" : fmt = "MM/DD/YYYY"
                Case "104", "4" : fmt = "DD.MM.YYYY"
                Case "105", "5" : fmt = "DD-MM-YYYY"
                Case "108", "8" : fmt = "HH24:MI:SS"
                Case "112" : fmt = "YYYYMMDD"
                Case "120", "20" : fmt = "YYYY-MM-DD HH24:MI:SS"
                Case "121", "21", "126" : fmt = "YYYY-MM-DD HH24:MI:SS.MS"
            End Select
            If fmt IsNot Nothing Then Return "CAST(to_char(" & arg & ", '" & fmt & "') AS " & MapType(dt) & ")"
        End If
        Return "CAST(" & arg & " AS " & MapType(dt) & ")"
    End Function

    Private Function RewriteFunction(fc As FunctionCall) As String
        Dim a = fc.Parameters.Select(Function(x) Render(x)).ToList()
        Select Case fc.FunctionName.Value.ToUpperInvariant()
            Case "ISNULL" : Return "coalesce(" & a(0) & ", " & a(1) & ")"
            Case "LEN" : Return "length(rtrim(" & a(0) & "))"
            Case "DATALENGTH" : Return "octet_length(" & a(0) & ")"
            Case "CHARINDEX" : Return "strpos(" & a(1) & ", " & a(0) & ")"
            Case "YEAR", "MONTH", "DAY"
                Return "CAST(EXTRACT(" & fc.FunctionName.Value.ToUpperInvariant() & " FROM " & a(0) & ") AS integer)"
            Case "DATEADD"
                Return "(" & a(2) & " + (" & a(1) & ") * interval '1 " & DatePart(a(0)) & "')"
            Case "DATEDIFF"
                Dim part = DatePart(a(0))
                Select Case part
                    Case "day" : Return "(CAST(" & a(2) & " AS date) - CAST(" & a(1) & " AS date))"
                    Case "year" : Return "CAST(EXTRACT(YEAR FROM " & a(2) & ") - EXTRACT(YEAR FROM " & a(1) & ") AS integer)"
                    Case "month"
                        Return "CAST((EXTRACT(YEAR FROM " & a(2) & ") - EXTRACT(YEAR FROM " & a(1) & ")) * 12 + EXTRACT(MONTH FROM " & a(2) & ") - EXTRACT(MONTH FROM " & a(1) & ") AS integer)"
                    Case Else
                        Dim secs = If(part = "hour", 3600, If(part = "minute", 60, If(part = "week", 604800, 1)))
                        Return "CAST(floor(EXTRACT(EPOCH FROM (CAST(" & a(2) & " AS timestamp) - CAST(" & a(1) & " AS timestamp))) / " & secs & ") AS integer)"
                End Select
        End Select
        Dim sb As New StringBuilder()
        RenderRange(sb, fc.FirstTokenIndex, fc.LastTokenIndex)
        Return sb.ToString()
    End Function

    Private Shared Function DatePart(p As String) As String
        Select Case p.Trim(""""c).ToLowerInvariant()
            Case "yy", "yyyy", "year" : Return "year"
            Case "mm", "m", "month" : Return "month"
            Case "dd", "d", "day", "dy", "y", "dayofyear" : Return "day"
            Case "wk", "ww", "week" : Return "week"
            Case "hh", "hour" : Return "hour"
            Case "mi", "n", "minute" : Return "minute"
            Case Else : Return "second"
        End Select
    End Function

    ''' <summary>UPDATE a SET a.col = … FROM table a [, other] WHERE … → UPDATE table a SET col = … [FROM other] WHERE …</summary>
    Private Function RewriteUpdate(u As UpdateSpecification) As String
        Dim target = TryCast(u.Target, NamedTableReference)
        Dim refs = u.FromClause.TableReferences
        Dim match As NamedTableReference = Nothing
        If target IsNot Nothing Then
            Dim tname = target.SchemaObject.BaseIdentifier.Value
            For Each r In refs
                Dim n = TryCast(r, NamedTableReference)
                If n IsNot Nothing AndAlso ((n.Alias IsNot Nothing AndAlso n.Alias.Value.Equals(tname, StringComparison.OrdinalIgnoreCase)) OrElse
                                            (n.Alias Is Nothing AndAlso n.SchemaObject.BaseIdentifier.Value.Equals(tname, StringComparison.OrdinalIgnoreCase))) Then
                    match = n
                End If
            Next
        End If
        If match Is Nothing Then
            ' plain UPDATE t SET … FROM other WHERE … is PostgreSQL syntax already
            Dim sb0 As New StringBuilder()
            RenderRange(sb0, u.FirstTokenIndex, u.LastTokenIndex)
            Return sb0.ToString()
        End If
        Dim sb As New StringBuilder("UPDATE ")
        sb.Append(Render(match.SchemaObject))
        If match.Alias IsNot Nothing Then sb.Append(" " & Render(match.Alias))
        sb.Append(" SET ")
        sb.Append(String.Join(", ", u.SetClauses.Select(Function(c) SetClauseText(c))))
        Dim others = refs.Where(Function(r) r IsNot match).ToList()
        If others.Count > 0 Then sb.Append(" FROM " & String.Join(", ", others.Select(Function(r) Render(r))))
        If u.WhereClause IsNot Nothing Then sb.Append(" " & Render(u.WhereClause))
        Return sb.ToString()
    End Function

    Private Function SetClauseText(c As SetClause) As String
        Dim a = TryCast(c, AssignmentSetClause)
        If a IsNot Nothing AndAlso a.Column IsNot Nothing Then
            Dim ids = a.Column.MultiPartIdentifier.Identifiers
            Dim col = ids(ids.Count - 1).Value
            Return If(IsReservedPg(col), QuoteName(col), col) & " = " & Render(a.NewValue)
        End If
        Return Render(c)
    End Function

    Private Function RewriteCreateTable(ct As CreateTableStatement) As String
        Dim table = ObjName(ct.SchemaObjectName)
        Dim parts As New List(Of String)
        For Each c In ct.Definition.ColumnDefinitions
            parts.Add(Render(c))
            If c.DataType IsNot Nothing AndAlso MapType(c.DataType) = "tsql_rowversion" Then
                After.Add("CREATE TRIGGER " & QuoteName(table & "_" & c.ColumnIdentifier.Value & "_rv") & " BEFORE INSERT OR UPDATE ON " & QuoteName(table) &
                          " FOR EACH ROW EXECUTE FUNCTION tsql_rowversion_trg('" & c.ColumnIdentifier.Value.ToLowerInvariant() & "')")
            End If
        Next
        For Each k In ct.Definition.TableConstraints
            parts.Add(Render(k))
        Next
        For Each ix In ct.Definition.Indexes
            After.Add("CREATE INDEX " & QuoteName(table & "_" & ix.Name.Value) & " ON " & QuoteName(table) & " (" & String.Join(", ", ix.Columns.Select(Function(x) Render(x.Column))) & ")")
        Next
        Return "CREATE TABLE " & Render(ct.SchemaObjectName) & " (" & String.Join(", ", parts) & ")"
    End Function

    ' ---------------- PL/pgSQL (procedures and functions) ----------------

    Public Function ProcedureText(p As ProcedureStatementBody) As String
        PlMode = True
        Dim name = ObjName(p.ProcedureReference.Name)
        Dim declares As New List(Of String)
        Dim body = PlBlock(p.StatementList, declares)
        Dim args = String.Join(", ", p.Parameters.Select(Function(x) ParamText(x)))
        Return "CREATE OR REPLACE PROCEDURE " & QuoteName(name) & "(" & args & ") LANGUAGE plpgsql AS $tsql$" & vbLf &
               If(declares.Count > 0, "DECLARE " & String.Join(vbLf, declares) & vbLf, "") &
               "BEGIN" & vbLf & body & vbLf & "END $tsql$"
    End Function

    Public Function FunctionText(f As FunctionStatementBody) As String
        PlMode = True
        InFunction = True
        Dim name = ObjName(f.Name)
        Dim ret = TryCast(f.ReturnType, ScalarFunctionReturnType)
        If ret Is Nothing Then Throw New NotSupportedException("Only scalar functions are supported by the stand-in.")
        Dim declares As New List(Of String)
        Dim body = PlBlock(f.StatementList, declares)
        Dim args = String.Join(", ", f.Parameters.Select(Function(x) ParamText(x)))
        Return "CREATE OR REPLACE FUNCTION " & QuoteName(name) & "(" & args & ") RETURNS " & MapType(ret.DataType) & " LANGUAGE plpgsql AS $tsql$" & vbLf &
               If(declares.Count > 0, "DECLARE " & String.Join(vbLf, declares) & vbLf, "") &
               "BEGIN" & vbLf & body & vbLf & "END $tsql$"
    End Function

    Private Function ParamText(p As ProcedureParameter) As String
        Dim s = If(p.Modifier = ParameterModifier.Output, "INOUT ", "") & VarName(p.VariableName.Value) & " " & MapType(p.DataType)
        If p.Value IsNot Nothing Then s &= " DEFAULT " & Render(p.Value)
        Return s
    End Function

    Private Function PlBlock(list As StatementList, declares As List(Of String)) As String
        If list Is Nothing Then Return "NULL;"
        Dim parts = list.Statements.Select(Function(s) PlStatement(s, declares)).Where(Function(s) s <> "").ToList()
        If parts.Count = 0 Then Return "NULL;"
        Return String.Join(vbLf, parts)
    End Function

    Private Function PlStatement(s As TSqlStatement, declares As List(Of String)) As String
        Select Case True
            Case TypeOf s Is DeclareVariableStatement
                Dim sb As New StringBuilder()
                For Each d In DirectCast(s, DeclareVariableStatement).Declarations
                    declares.Add(VarName(d.VariableName.Value) & " " & MapType(d.DataType) & ";")
                    If d.Value IsNot Nothing Then sb.Append(VarName(d.VariableName.Value) & " := " & Render(d.Value) & ";")
                Next
                Return sb.ToString()
            Case TypeOf s Is SetVariableStatement
                Dim v = DirectCast(s, SetVariableStatement)
                Dim name = VarName(v.Variable.Name)
                Dim e = Render(v.Expression)
                Select Case v.AssignmentKind
                    Case AssignmentKind.AddEquals : e = name & " + " & e
                    Case AssignmentKind.SubtractEquals : e = name & " - " & e
                End Select
                Return name & " := " & e & ";"
            Case TypeOf s Is IfStatement
                Dim i = DirectCast(s, IfStatement)
                Dim txt = "IF " & Render(i.Predicate) & " THEN" & vbLf & PlStatementOrNull(i.ThenStatement, declares)
                If i.ElseStatement IsNot Nothing Then txt &= vbLf & "ELSE" & vbLf & PlStatementOrNull(i.ElseStatement, declares)
                Return txt & vbLf & "END IF;"
            Case TypeOf s Is WhileStatement
                Dim w = DirectCast(s, WhileStatement)
                Return "WHILE " & Render(w.Predicate) & " LOOP" & vbLf & PlStatementOrNull(w.Statement, declares) & vbLf & "END LOOP;"
            Case TypeOf s Is BeginEndBlockStatement
                Return PlBlock(DirectCast(s, BeginEndBlockStatement).StatementList, declares)
            Case TypeOf s Is BreakStatement
                Return "EXIT;"
            Case TypeOf s Is ContinueStatement
                Return "CONTINUE;"
            Case TypeOf s Is ReturnStatement
                Dim r = DirectCast(s, ReturnStatement)
                If InFunction AndAlso r.Expression IsNot Nothing Then Return "RETURN " & Render(r.Expression) & ";"
                Return "RETURN;"
            Case TypeOf s Is PredicateSetStatement, TypeOf s Is SetCommandStatement,
                 TypeOf s Is BeginTransactionStatement, TypeOf s Is CommitTransactionStatement, TypeOf s Is RollbackTransactionStatement
                Return ""
            Case TypeOf s Is PrintStatement
                Return "RAISE NOTICE '%', " & Render(DirectCast(s, PrintStatement).Expression) & ";"
            Case TypeOf s Is ExecuteStatement
                Return CallText(DirectCast(s, ExecuteStatement)) & ";"
            Case TypeOf s Is SelectStatement
                Dim sel = DirectCast(s, SelectStatement)
                Dim q = TryCast(sel.QueryExpression, QuerySpecification)
                Dim txt = Render(s)
                If q IsNot Nothing AndAlso q.SelectElements.All(Function(e) TypeOf e Is SelectSetVariable) Then Return txt & ";"
                ' a bare SELECT cannot send rows from PL/pgSQL: evaluate it only
                Return "PERFORM " & txt.Substring(txt.IndexOf(" "c) + 1) & ";"
            Case Else
                Return Render(s) & ";"
        End Select
    End Function

    Private Function PlStatementOrNull(s As TSqlStatement, declares As List(Of String)) As String
        Dim t = PlStatement(s, declares)
        Return If(t = "", "NULL;", t)
    End Function

    ''' <summary>EXEC proc @a = x, y → CALL proc(v_a => x, y)</summary>
    Public Function CallText(e As ExecuteStatement) As String
        Dim ent = TryCast(e.ExecuteSpecification.ExecutableEntity, ExecutableProcedureReference)
        If ent Is Nothing OrElse ent.ProcedureReference.ProcedureReference Is Nothing Then Throw New NotSupportedException("EXEC of this kind is not supported by the stand-in.")
        Dim name = ObjName(ent.ProcedureReference.ProcedureReference.Name)
        Dim args = ent.Parameters.Select(Function(p) If(p.Variable IsNot Nothing, VarName(p.Variable.Name) & " => ", "") & Render(p.ParameterValue))
        Return "CALL " & QuoteName(name) & "(" & String.Join(", ", args) & ")"
    End Function
End Class
