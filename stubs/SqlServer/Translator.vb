' Stand-in for Microsoft SQL Server (part of the TDS listener): turns the T-SQL that the site sends into SQL that
' PostgreSQL runs. Each batch is parsed with ScriptDom (TSql160Parser); the text of a statement is rebuilt from
' its tokens, and the fragments PostgreSQL rejects are rewritten (alias = expr, CONVERT, UPDATE alias … FROM,
' dbo. names, glued tokens, T-SQL types, IDENTITY, CREATE PROCEDURE/FUNCTION → PL/pgSQL).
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
        Dim sdt = DirectCast(dt, SqlDataTypeReference)
        Dim ps = sdt.Parameters
        Select Case sdt.SqlDataTypeOption
            Case SqlDataTypeOption.Int : Return "integer"
            Case SqlDataTypeOption.BigInt : Return "bigint"
            Case SqlDataTypeOption.Bit : Return "tsql_bit"
            Case SqlDataTypeOption.Decimal : Return "numeric(" & String.Join(",", ps.Select(Function(x) x.Value)) & ")"
            Case SqlDataTypeOption.VarChar, SqlDataTypeOption.NVarChar
                If TypeOf ps(0) Is MaxLiteral Then Return "text"
                Return "varchar(" & ps(0).Value & ")"
            Case SqlDataTypeOption.DateTime : Return "timestamp"
            Case SqlDataTypeOption.Rowversion : Return "tsql_rowversion"
            ' Any type not listed, such as smallint, date or char, becomes text here, whereas SQL
            ' Server keeps the declared type.
            Case Else : Return "text"
        End Select
    End Function

    Public Function IsDateType(dt As DataTypeReference) As Boolean
        Dim s = TryCast(dt, SqlDataTypeReference)
        Return s IsNot Nothing AndAlso s.SqlDataTypeOption = SqlDataTypeOption.DateTime
    End Function

    Friend Function IsReservedPg(word As String) As Boolean
        Return PgReserved.Contains(word)
    End Function
End Module

''' <summary>Rebuilds the text of fragments of one parsed statement as PostgreSQL SQL.</summary>
Public Class Renderer
    Private ReadOnly _tokens As IList(Of TSqlParserToken)
    Private ReadOnly _rw As New Dictionary(Of Integer, List(Of TSqlFragment))
    Private ReadOnly _active As New HashSet(Of TSqlFragment)

    ''' <summary>True inside PL/pgSQL bodies: @x becomes v_x. Otherwise @x becomes $n (see Params).</summary>
    Public PlMode As Boolean
    ''' <summary>Variables met outside PL/pgSQL, in the order of their $n (lower case, with @).</summary>
    Public ReadOnly Params As New List(Of String)
    ''' <summary>Statements to run after the main one (e.g. the rowversion trigger of a new table).</summary>
    Public ReadOnly After As New List(Of String)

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
                Case TypeOf node Is ConvertCall, TypeOf node Is DataTypeReference, TypeOf node Is IdentityOptions,
                     TypeOf node Is CreateTableStatement
                    R.Register(node)
                Case TypeOf node Is UpdateSpecification
                    If DirectCast(node, UpdateSpecification).FromClause IsNot Nothing Then R.Register(node)
                Case TypeOf node Is AssignmentSetClause
                    Dim a = DirectCast(node, AssignmentSetClause)
                    If a.Column IsNot Nothing AndAlso a.Column.MultiPartIdentifier IsNot Nothing AndAlso a.Column.MultiPartIdentifier.Count > 1 Then R.Register(node)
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
        Select Case t.TokenType
            Case TSqlTokenType.WhiteSpace, TSqlTokenType.SingleLineComment, TSqlTokenType.MultilineComment
                If sb.Length > 0 AndAlso sb(sb.Length - 1) <> " "c Then sb.Append(" "c)
            Case TSqlTokenType.Semicolon, TSqlTokenType.EndOfFile
            Case TSqlTokenType.Identifier
                Dim name = t.Text
                If name.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then
                    Dim j = NextToken(i)
                    If j > 0 AndAlso j <= last AndAlso _tokens(j).TokenType = TSqlTokenType.Dot Then Return j + 1
                End If
                Dim nx = NextToken(i)
                Dim isCall = nx > 0 AndAlso _tokens(nx).TokenType = TSqlTokenType.LeftParenthesis
                If IsReservedPg(name) AndAlso Not isCall Then
                    Append(sb, QuoteName(name))
                Else
                    Append(sb, name)
                End If
            Case TSqlTokenType.Variable
                Append(sb, MapVariable(t.Text))
            Case Else
                Append(sb, t.Text)
        End Select
        Return i + 1
    End Function

    Private Function MapVariable(name As String) As String
        If PlMode Then Return VarName(name)
        Dim key = name.ToLowerInvariant()
        Dim idx = Params.IndexOf(key)
        If idx < 0 Then
            Params.Add(key)
            idx = Params.Count - 1
        End If
        Return "$" & (idx + 1).ToString()
    End Function

    ' ---------------- rewrites ----------------

    Private Function Rewrite(f As TSqlFragment) As String
        Select Case True
            Case TypeOf f Is SelectScalarExpression
                Dim s = DirectCast(f, SelectScalarExpression)
                Return Render(s.Expression) & " AS " & If(s.ColumnName Is Nothing, QuoteName("?column?"), QuoteName(s.ColumnName.Value))

            Case TypeOf f Is ConvertCall
                Dim c = DirectCast(f, ConvertCall)
                Return ConvertText(c.DataType, c.Parameter, c.Style)

            Case TypeOf f Is DataTypeReference
                Return MapType(DirectCast(f, DataTypeReference))

            Case TypeOf f Is UpdateSpecification
                Return RewriteUpdate(DirectCast(f, UpdateSpecification))

            Case TypeOf f Is AssignmentSetClause
                Return SetClauseText(DirectCast(f, AssignmentSetClause))

            Case TypeOf f Is IdentityOptions
                Dim o = DirectCast(f, IdentityOptions)
                Dim seed = If(o.IdentitySeed IsNot Nothing, Render(o.IdentitySeed), "1")
                Dim inc = If(o.IdentityIncrement IsNot Nothing, Render(o.IdentityIncrement), "1")
                Return "GENERATED BY DEFAULT AS IDENTITY (START WITH " & seed & " INCREMENT BY " & inc & ")"

            Case TypeOf f Is CreateTableStatement
                Return RewriteCreateTable(DirectCast(f, CreateTableStatement))
        End Select
        Dim sb As New StringBuilder()
        RenderRange(sb, f.FirstTokenIndex, f.LastTokenIndex)
        Return sb.ToString()
    End Function

    ''' <summary>CONVERT(datetime, x, 103) reads x as dd/mm/yyyy; without a style it is a CAST.</summary>
    Private Function ConvertText(dt As DataTypeReference, p As ScalarExpression, style As ScalarExpression) As String
        Dim arg = Render(p)
        ' Only style 103 on a datetime target changes how the value is read; any other style is
        ' ignored and a plain CAST is used, while SQL Server's CONVERT applies each style it
        ' supports.
        If IsDateType(dt) AndAlso style IsNot Nothing AndAlso Render(style).Trim("("c, ")"c, " "c) = "103" Then
            Return "CAST(to_date(" & arg & ", 'DD/MM/YYYY') AS " & MapType(dt) & ")"
        End If
        Return "CAST(" & arg & " AS " & MapType(dt) & ")"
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
        Return "CREATE TABLE " & Render(ct.SchemaObjectName) & " (" & String.Join(", ", parts) & ")"
    End Function

    ' ---------------- PL/pgSQL (procedures and functions) ----------------

    Public Function ProcedureText(p As ProcedureStatementBody) As String
        PlMode = True
        Dim args = String.Join(", ", p.Parameters.Select(Function(x) ParamText(x)))
        Return "CREATE OR REPLACE PROCEDURE " & QuoteName(ObjName(p.ProcedureReference.Name)) & "(" & args & ") LANGUAGE plpgsql AS $tsql$" & vbLf &
               "BEGIN" & vbLf & PlBlock(p.StatementList) & vbLf & "END $tsql$"
    End Function

    Public Function FunctionText(f As FunctionStatementBody) As String
        PlMode = True
        Dim ret = DirectCast(f.ReturnType, ScalarFunctionReturnType)
        Dim args = String.Join(", ", f.Parameters.Select(Function(x) ParamText(x)))
        Return "CREATE OR REPLACE FUNCTION " & QuoteName(ObjName(f.Name)) & "(" & args & ") RETURNS " & MapType(ret.DataType) & " LANGUAGE plpgsql AS $tsql$" & vbLf &
               "BEGIN" & vbLf & PlBlock(f.StatementList) & vbLf & "END $tsql$"
    End Function

    Private Function ParamText(p As ProcedureParameter) As String
        Return VarName(p.VariableName.Value) & " " & MapType(p.DataType)
    End Function

    Private Function PlBlock(list As StatementList) As String
        Return String.Join(vbLf, list.Statements.Select(Function(s) PlStatement(s)).Where(Function(s) s <> ""))
    End Function

    ''' <summary>The statements the schema's procedures and function use; SET NOCOUNT has no meaning there.</summary>
    Private Function PlStatement(s As TSqlStatement) As String
        Select Case True
            Case TypeOf s Is IfStatement
                Dim i = DirectCast(s, IfStatement)
                ' The ELSE branch is not rendered, so in a translated procedure or function it
                ' never runs, while in SQL Server it runs whenever the predicate is not true.
                Return "IF " & Render(i.Predicate) & " THEN" & vbLf & PlStatement(i.ThenStatement) & vbLf & "END IF;"
            Case TypeOf s Is BeginEndBlockStatement
                Return PlBlock(DirectCast(s, BeginEndBlockStatement).StatementList)
            Case TypeOf s Is ReturnStatement
                Return "RETURN " & Render(DirectCast(s, ReturnStatement).Expression) & ";"
            Case TypeOf s Is PredicateSetStatement
                Return ""
            Case Else
                Return Render(s) & ";"
        End Select
    End Function
End Class
