' Stand-in for Microsoft SQL Server: SQL Server data types, how they are stored in SQLite and how stored
' values become the .NET values the TDS stream carries back.

Friend Enum ColKind
    NVarChar
    Int
    BigInt
    SmallInt
    TinyInt
    Bit
    Float
    Real
    [Decimal]
    Money
    DateTime
    Guid
    VarBinary
End Enum

''' <summary>One result column: its name and the SQL Server type it is sent as.</summary>
Friend Class Col
    Public Name As String
    Public Kind As ColKind
    Public Size As Integer = -1     ' characters (NVarChar) or bytes (VarBinary); -1 = MAX
    Public Prec As Byte = 18
    Public Scale As Byte = 0
End Class

''' <summary>What one statement gives back: rows (when Cols is set) and a row count for DONE.</summary>
Friend Class Result
    Public Cols As List(Of Col)
    Public Rows As New List(Of Object())
    Public Count As Long = -1       ' -1: no count in DONE
    Public CurCmd As Integer        ' 0xC1 SELECT, 0xC3 INSERT, 0xC4 DELETE, 0xC5 UPDATE
End Class

Friend Module SqlTypes

    Public ReadOnly BaseDate As New DateTime(1900, 1, 1)
    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    Private ReadOnly StoredDate As New Regex("^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}(\.\d{1,7})?$")
    Private ReadOnly TypePattern As New Regex("^(\w+)(?:\((\w+)(?:,(\d+))?\))?$")

    ''' <summary>The column a declared type such as "NVARCHAR(63)", "DECIMAL(18,2)" or "VARBINARY(MAX)" stands for; Nothing when unknown.</summary>
    Public Function ColFromType(ByVal declared As String) As Col
        Dim m As Match = TypePattern.Match(declared)
        If Not m.Success Then Return Nothing
        Dim arg As String = m.Groups(2).Value
        Dim size As Integer = -1
        If arg <> "" AndAlso arg <> "MAX" Then Integer.TryParse(arg, size)
        Dim c As New Col
        Select Case m.Groups(1).Value
            Case "NVARCHAR", "NCHAR", "VARCHAR", "CHAR"
                ' VARCHAR and CHAR are treated here as Unicode NVARCHAR, and a length above 4000
                ' silently becomes MAX, whereas SQL Server keeps VARCHAR non-Unicode and rejects
                ' NVARCHAR lengths over 4000.
                c.Kind = ColKind.NVarChar : c.Size = If(size > 4000 OrElse arg = "", If(arg = "", 1, -1), size)
            Case "SYSNAME" : c.Kind = ColKind.NVarChar : c.Size = 128
            Case "NTEXT", "TEXT", "XML" : c.Kind = ColKind.NVarChar
            Case "INT", "INTEGER" : c.Kind = ColKind.Int
            Case "BIGINT" : c.Kind = ColKind.BigInt
            Case "SMALLINT" : c.Kind = ColKind.SmallInt
            Case "TINYINT" : c.Kind = ColKind.TinyInt
            Case "BIT" : c.Kind = ColKind.Bit
            Case "FLOAT" : c.Kind = If(size > 0 AndAlso size <= 24, ColKind.Real, ColKind.Float)
            Case "REAL" : c.Kind = ColKind.Real
            Case "DECIMAL", "NUMERIC"
                c.Kind = ColKind.Decimal
                ' Precision above 38 is clamped to 38 and scale is clamped to precision here,
                ' whereas SQL Server rejects both declarations with an error.
                c.Prec = CByte(If(size > 0, Math.Min(size, 38), 18))
                c.Scale = CByte(If(m.Groups(3).Value = "", 0, Math.Min(CInt(m.Groups(3).Value), c.Prec)))
            Case "MONEY", "SMALLMONEY" : c.Kind = ColKind.Money
            ' DATE, SMALLDATETIME and DATETIME2 all collapse to DATETIME in this stub, unlike SQL
            ' Server, where each keeps its own range and precision.
            Case "DATETIME", "SMALLDATETIME", "DATETIME2", "DATE" : c.Kind = ColKind.DateTime
            Case "UNIQUEIDENTIFIER" : c.Kind = ColKind.Guid
            Case "IMAGE" : c.Kind = ColKind.VarBinary
            ' A length above 8000 becomes MAX here, whereas SQL Server rejects VARBINARY and
            ' BINARY lengths over 8000.
            Case "VARBINARY", "BINARY" : c.Kind = ColKind.VarBinary : c.Size = If(arg = "", 1, If(size > 8000, -1, size))
            Case "TIMESTAMP", "ROWVERSION" : c.Kind = ColKind.VarBinary : c.Size = 8
            Case Else : Return Nothing
        End Select
        Return c
    End Function

    ''' <summary>The SQLite column type a SQL Server type is kept in.</summary>
    Public Function StorageOf(ByVal c As Col) As String
        Select Case c.Kind
            Case ColKind.NVarChar, ColKind.DateTime, ColKind.Guid : Return "TEXT"
            ' DECIMAL and MONEY are kept as SQLite REAL (a double), so values are not exact as
            ' they are in SQL Server.
            Case ColKind.Float, ColKind.Real, ColKind.Decimal, ColKind.Money : Return "REAL"
            Case ColKind.VarBinary : Return "BLOB"
            Case Else : Return "INTEGER"
        End Select
    End Function

    ''' <summary>The type of a column that has no declared type (an expression), from the values it holds.</summary>
    Public Function ColFromValues(ByVal rows As List(Of Object()), ByVal i As Integer) As Col
        Dim anyText, allDates, anyBlob, anyReal, anyInt, anyLong As Boolean
        allDates = True
        For Each row As Object() In rows
            Dim v As Object = row(i)
            If TypeOf v Is String Then
                anyText = True
                If Not StoredDate.IsMatch(CStr(v)) Then allDates = False
            ElseIf TypeOf v Is Byte() Then
                anyBlob = True
            ElseIf TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                anyReal = True
            ElseIf TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Boolean Then
                anyInt = True
                Dim l As Long = Convert.ToInt64(v)
                If l > Integer.MaxValue OrElse l < Integer.MinValue Then anyLong = True
            End If
        Next
        Dim c As New Col
        If anyText Then
            c.Kind = If(allDates, ColKind.DateTime, ColKind.NVarChar)
        ElseIf anyBlob Then
            c.Kind = ColKind.VarBinary
        ElseIf anyReal Then
            c.Kind = ColKind.Float
        ElseIf anyLong Then
            c.Kind = ColKind.BigInt
        Else
            c.Kind = ColKind.Int
        End If
        Return c
    End Function

    ''' <summary>A stored value as the .NET value of the column's type; error 245 when it does not convert.</summary>
    Public Function ToClr(ByVal v As Object, ByVal c As Col) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return DBNull.Value
        Try
            Select Case c.Kind
                Case ColKind.NVarChar
                    If TypeOf v Is Byte() Then Return Encoding.Unicode.GetString(CType(v, Byte()))
                    If TypeOf v Is Double Then Return CDbl(v).ToString("R", CultureInfo.InvariantCulture)
                    Return Convert.ToString(v, CultureInfo.InvariantCulture)
                Case ColKind.Int : Return CInt(ToLong(v))
                Case ColKind.BigInt : Return ToLong(v)
                Case ColKind.SmallInt : Return CShort(ToLong(v))
                Case ColKind.TinyInt : Return CByte(ToLong(v))
                Case ColKind.Bit
                    If TypeOf v Is String AndAlso Boolean.TryParse(CStr(v), Nothing) Then Return Boolean.Parse(CStr(v))
                    Return ToLong(v) <> 0
                Case ColKind.Float : Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
                Case ColKind.Real : Return Convert.ToSingle(v, CultureInfo.InvariantCulture)
                Case ColKind.Decimal : Return Math.Round(Convert.ToDecimal(v, CultureInfo.InvariantCulture), c.Scale)
                Case ColKind.Money : Return Math.Round(Convert.ToDecimal(v, CultureInfo.InvariantCulture), 4)
                Case ColKind.DateTime : Return ToDate(v)
                Case ColKind.Guid
                    If TypeOf v Is Byte() Then Return New Guid(CType(v, Byte()))
                    Return New Guid(CStr(v))
                Case Else
                    If TypeOf v Is Byte() Then Return v
                    Return Encoding.Unicode.GetBytes(Convert.ToString(v, CultureInfo.InvariantCulture))
            End Select
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            Throw New SqlError(245, "Conversion failed when converting the value '" & Convert.ToString(v, CultureInfo.InvariantCulture) &
                               "' to data type " & c.Kind.ToString().ToLowerInvariant() & ".")
        End Try
    End Function

    Private Function ToLong(ByVal v As Object) As Long
        If TypeOf v Is String Then
            Dim s As String = CStr(v).Trim()
            Dim l As Long
            If Long.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, l) Then Return l
            ' A string with a fraction, such as "1.5", is truncated to 1 here, whereas SQL
            ' Server's conversion of such a string to an integer type fails with error 245.
            Return CLng(Math.Truncate(Double.Parse(s, CultureInfo.InvariantCulture)))
        End If
        If TypeOf v Is Double OrElse TypeOf v Is Single Then Return CLng(Math.Truncate(CDbl(v)))
        If TypeOf v Is Decimal Then Return CLng(Decimal.Truncate(CDec(v)))
        Return Convert.ToInt64(v)
    End Function

    Private Function ToDate(ByVal v As Object) As DateTime
        If TypeOf v Is DateTime Then Return CDate(v)
        Dim s As String = Convert.ToString(v, CultureInfo.InvariantCulture).Trim()
        Dim d As DateTime
        If DateTime.TryParseExact(s, {DateFormat, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyyMMdd"},
                                  CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        If DateTime.TryParse(s, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
        Return DateTime.Parse(s, CultureInfo.CurrentCulture)
    End Function

    ''' <summary>A parameter value as SQLite keeps it: text for dates and GUIDs, 0/1 for bits, Double for decimals.</summary>
    Public Function ToStored(ByVal v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFormat, CultureInfo.InvariantCulture)
        If TypeOf v Is Guid Then Return CType(v, Guid).ToString("D").ToUpperInvariant()
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Decimal Then Return CDbl(CDec(v))
        Return v
    End Function

    ''' <summary>SQL Server DATETIME on the wire: days since 1900-01-01 and 1/300 seconds since midnight.</summary>
    Public Sub ToSqlDateTime(ByVal d As DateTime, ByRef days As Integer, ByRef ticks As Integer)
        days = CInt((d.Date - BaseDate).TotalDays)
        ticks = CInt(Math.Round(d.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
        If ticks >= 300 * 86400 Then days += 1 : ticks = 0
    End Sub

    Public Function FromSqlDateTime(ByVal days As Integer, ByVal ticks As Long) As DateTime
        Return BaseDate.AddDays(days).AddTicks(CLng(Math.Round(ticks * TimeSpan.TicksPerSecond / 300.0)))
    End Function

End Module
