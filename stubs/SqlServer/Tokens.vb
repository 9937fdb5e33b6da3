' Stand-in for Microsoft SQL Server: T-SQL tokens, the cursor the statement handlers read them with, and
' the way tokens are written back as SQLite SQL.

Friend Enum TK
    Word    ' keyword or bare name
    Ident   ' [bracketed] or "quoted" name, Text holds the name itself
    Str     ' '..' or N'..', Text holds the value
    Num
    Param   ' @name
    Op
End Enum

Friend Class Tok
    Public Kind As TK
    Public Text As String
    Public Space As String = ""   ' white space before the token, kept so SQLite names expressions as written

    Public Sub New(ByVal kind As TK, ByVal text As String, Optional ByVal space As String = " ")
        Me.Kind = kind : Me.Text = text : Me.Space = space
    End Sub

    Public Function IsWord(ByVal word As String) As Boolean
        Return Kind = TK.Word AndAlso String.Equals(Text, word, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function IsOp(ByVal op As String) As Boolean
        Return Kind = TK.Op AndAlso Text = op
    End Function

    Public ReadOnly Property IsName As Boolean
        Get
            Return Kind = TK.Word OrElse Kind = TK.Ident
        End Get
    End Property

    ''' <summary>The token as SQLite SQL: names in double quotes, strings without the N prefix.</summary>
    Public Function Sql() As String
        Select Case Kind
            Case TK.Ident : Return QuoteName(Text)
            Case TK.Str : Return QuoteStr(Text)
            Case Else : Return Text
        End Select
    End Function

    Public Shared Function QuoteName(ByVal name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    Public Shared Function QuoteStr(ByVal value As String) As String
        Return "'" & value.Replace("'", "''") & "'"
    End Function
End Class

Friend Module Lexer

    Private Function IsNameChar(ByVal c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "$"c OrElse c = "#"c OrElse c = "@"c
    End Function

    ''' <summary>Splits T-SQL text into tokens; comments count as white space.</summary>
    Public Function Lex(ByVal sql As String) As List(Of Tok)
        Dim toks As New List(Of Tok)
        Dim i As Integer = 0, n As Integer = sql.Length
        Dim space As New StringBuilder()
        While i < n
            Dim c As Char = sql(i)
            If Char.IsWhiteSpace(c) Then
                space.Append(c) : i += 1 : Continue While
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf : i += 1 : End While
                space.Append(" ") : Continue While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim e As Integer = sql.IndexOf("*/", i + 2)
                i = If(e < 0, n, e + 2)
                space.Append(" ") : Continue While
            End If
            Dim start As Integer = i
            Dim tok As Tok
            If c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                tok = New Tok(TK.Str, ReadQuoted(sql, i, "'"c, "'"c))
            ElseIf c = "["c Then
                tok = New Tok(TK.Ident, ReadQuoted(sql, i, "["c, "]"c))
            ElseIf c = """"c Then
                tok = New Tok(TK.Ident, ReadQuoted(sql, i, """"c, """"c))
            ElseIf c = "@"c Then
                i += 1
                While i < n AndAlso IsNameChar(sql(i)) : i += 1 : End While
                tok = New Tok(TK.Param, sql.Substring(start, i - start))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "."c OrElse
                        ((sql(i) = "+"c OrElse sql(i) = "-"c) AndAlso (sql(i - 1) = "e"c OrElse sql(i - 1) = "E"c)))
                    i += 1
                End While
                tok = New Tok(TK.Num, sql.Substring(start, i - start))
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                While i < n AndAlso IsNameChar(sql(i)) : i += 1 : End While
                tok = New Tok(TK.Word, sql.Substring(start, i - start))
            Else
                Dim two As String = If(i + 1 < n, sql.Substring(i, 2), "")
                If two = "<>" OrElse two = "<=" OrElse two = ">=" OrElse two = "!=" OrElse two = "||" Then
                    i += 2
                Else
                    i += 1
                End If
                tok = New Tok(TK.Op, sql.Substring(start, i - start))
            End If
            tok.Space = space.ToString()
            space.Clear()
            toks.Add(tok)
        End While
        Return toks
    End Function

    ''' <summary>Reads a quoted item from its opening character; a doubled closing character stands for itself.</summary>
    Private Function ReadQuoted(ByVal sql As String, ByRef i As Integer, ByVal open As Char, ByVal close As Char) As String
        Dim sb As New StringBuilder()
        i += 1
        Do
            If i >= sql.Length Then Throw New SqlError(105, "Unclosed quotation mark after the character string '" & sb.ToString() & "'.")
            If sql(i) = close Then
                If i + 1 < sql.Length AndAlso sql(i + 1) = close Then
                    sb.Append(close) : i += 2
                Else
                    i += 1 : Exit Do
                End If
            Else
                sb.Append(sql(i)) : i += 1
            End If
        Loop
        Return sb.ToString()
    End Function

    ''' <summary>Splits a token list into statements at top-level semicolons.</summary>
    Public Function SplitStatements(ByVal toks As List(Of Tok)) As List(Of List(Of Tok))
        Dim result As New List(Of List(Of Tok))
        Dim current As New List(Of Tok)
        For Each t As Tok In toks
            If t.IsOp(";") Then
                If current.Count > 0 Then result.Add(current)
                current = New List(Of Tok)
            Else
                current.Add(t)
            End If
        Next
        If current.Count > 0 Then result.Add(current)
        Return result
    End Function

End Module

''' <summary>Reads a statement's tokens front to back; a wrong token is error 102 as on SQL Server.</summary>
Friend Class Cur
    Public ReadOnly Toks As List(Of Tok)
    Public Pos As Integer

    Public Sub New(ByVal toks As List(Of Tok))
        Me.Toks = toks
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return Pos >= Toks.Count
        End Get
    End Property

    Public Function Peek(Optional ByVal ahead As Integer = 0) As Tok
        If Pos + ahead < Toks.Count Then Return Toks(Pos + ahead)
        Return New Tok(TK.Op, "")
    End Function

    Public Function Take() As Tok
        Dim t As Tok = Peek()
        If AtEnd Then Throw Unexpected()
        Pos += 1
        Return t
    End Function

    Public Function Accept(ByVal word As String) As Boolean
        If Peek().IsWord(word) OrElse Peek().IsOp(word) Then Pos += 1 : Return True
        Return False
    End Function

    Public Sub Expect(ByVal word As String)
        If Not Accept(word) Then Throw Unexpected()
    End Sub

    Public Function Unexpected() As SqlError
        If AtEnd Then Return New SqlError(102, "Incorrect syntax near the end of the statement.")
        Return New SqlError(102, "Incorrect syntax near '" & Peek().Text & "'.")
    End Function

    ''' <summary>A name, possibly written with its database and schema ("db.dbo.name"); only the last part counts.</summary>
    Public Function TakeName() As String
        Dim t As Tok = Take()
        If Not t.IsName Then Pos -= 1 : Throw Unexpected()
        Dim name As String = t.Text
        While Peek().IsOp(".") AndAlso Peek(1).IsName
            Pos += 1
            name = Take().Text
        End While
        Return name
    End Function

    ''' <summary>A name or a string value, as in CREATE LOGIN [x] / WITH PASSWORD = 'y' / = @p.</summary>
    Public Function TakeValue(ByVal pars As Dictionary(Of String, Object)) As Object
        Dim t As Tok = Take()
        Select Case t.Kind
            Case TK.Str, TK.Num : Return t.Text
            Case TK.Param
                Dim v As Object = Nothing
                If pars IsNot Nothing AndAlso pars.TryGetValue(t.Text, v) Then Return v
                Throw New SqlError(137, "Must declare the scalar variable """ & t.Text & """.")
            Case Else
                Pos -= 1 : Return TakeName()
        End Select
    End Function

    ''' <summary>The tokens up to the next top-level comma or the closing parenthesis of the current level.</summary>
    Public Function TakeItem() As List(Of Tok)
        Dim item As New List(Of Tok)
        Dim depth As Integer = 0
        While Not AtEnd
            Dim t As Tok = Peek()
            If depth = 0 AndAlso (t.IsOp(",") OrElse t.IsOp(")")) Then Exit While
            If t.IsOp("(") Then depth += 1
            If t.IsOp(")") Then depth -= 1
            item.Add(Take())
        End While
        Return item
    End Function

    ''' <summary>A parenthesised list of names, e.g. the columns of a key: ([a] ASC, b).</summary>
    Public Function TakeNameList() As List(Of String)
        Dim names As New List(Of String)
        Expect("(")
        Do
            names.Add(TakeName())
            If Not Accept("ASC") Then Accept("DESC")
        Loop While Accept(",")
        Expect(")")
        Return names
    End Function
End Class

''' <summary>An error the client sees as an ERROR token with this number.</summary>
Friend Class SqlError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public ReadOnly Severity As Byte

    Public Sub New(ByVal number As Integer, ByVal message As String, Optional ByVal severity As Byte = 16)
        MyBase.New(message)
        Me.Number = number
        Me.Severity = severity
    End Sub
End Class
