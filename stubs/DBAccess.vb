' Stand-in for the host library's database access (TorriZa.BasicClass2.Common.DBAccess): keeps the host database
' in a SQLite file and runs the plug-in's Jet (Access) SQL there, translating the Jet constructs the plug-in sends.
Imports System.Globalization
Imports System.Linq
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace TorriZa.BasicClass2.Common
    Public Class DBAccess
        Private Const Opts As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Private Shared registered As Boolean
        Private ReadOnly conn As SqliteConnection

        ' Opens the SQLite file; a new file is created from the schema script when one is given.
        Public Sub New(ByVal dbFile As String, Optional ByVal schemaFile As String = Nothing)
            If Not registered Then
                For Each fn As Type In {GetType(JetMID), GetType(JetJLEFT), GetType(JetJRIGHT), GetType(JetLEN), GetType(JetTRIM), GetType(JetCSTR), GetType(JetCINT)}
                    SqliteFunction.RegisterFunction(fn)
                Next
                registered = True
            End If
            Dim create As Boolean = schemaFile IsNot Nothing AndAlso Not File.Exists(dbFile)
            conn = New SqliteConnection(New SqliteConnectionStringBuilder With {.DataSource = dbFile}.ConnectionString)
            conn.Open()
            If create Then ExeSQLWithParameters(File.ReadAllText(schemaFile))
        End Sub

        Public Function QueryData(ByVal sql As String, ByVal tableName As String) As DataSet
            Dim ds As New DataSet
            Dim table As DataTable = ds.Tables.Add(If(tableName = "", "Table", tableName))
            Dim files As New Dictionary(Of String, String)
            sql = Translate(sql, files)
            Attach(files)
            Try
                Using cmd As SqliteCommand = conn.CreateCommand()
                    cmd.CommandText = sql
                    Using reader As SqliteDataReader = cmd.ExecuteReader()
                        For i As Integer = 0 To reader.FieldCount - 1
                            Dim name As String = reader.GetName(i), unique As String = name
                            While table.Columns.Contains(unique)
                                unique = name & table.Columns.Count
                            End While
                            table.Columns.Add(unique, GetType(Object))
                        Next
                        While reader.Read()
                            Dim values(reader.FieldCount - 1) As Object
                            reader.GetValues(values)
                            table.Rows.Add(values)
                        End While
                    End Using
                End Using
            Finally
                Detach(files)
            End Try
            Return ds
        End Function

        ' Runs one statement and returns the number of rows it touched.
        Public Function ExeSQL(ByVal sql As String, Optional ByVal returnCount As Boolean = False) As Integer
            Dim lits As New List(Of String)
            Dim m As Match = Regex.Match(Mask(sql, lits), "^\s*SELECT\s+\*\s+INTO\s+(\S+)\s+FROM\s+\[([^\]]+)\]\s+IN\s+\x01(\d+)\x01\s*\x01(\d+)\x01\s*$", Opts)
            If m.Success Then Return Import(m.Groups(1).Value, m.Groups(2).Value, Unquote(lits(m.Groups(3).Value)), Unquote(lits(m.Groups(4).Value)))
            Dim files As New Dictionary(Of String, String)
            sql = Translate(sql, files)
            Attach(files)
            Try
                Return ExeSQLWithParameters(sql)
            Finally
                Detach(files)
            End Try
        End Function

        ' Runs the statements in one transaction: all or none.
        Public Sub TransactionProcess(ByVal sqls As ArrayList)
            Dim files As New Dictionary(Of String, String)
            Dim list As New List(Of String)
            For Each sql As String In sqls
                list.Add(Translate(sql, files))
            Next
            Attach(files)
            Try
                Using tx As SqliteTransaction = conn.BeginTransaction()
                    For Each sql As String In list
                        ExeSQLWithParameters(sql)
                    Next
                    tx.Commit()
                End Using
            Finally
                Detach(files)
            End Try
        End Sub

        ' Runs SQLite SQL as is, the values bound to @p0, @p1, ...
        Public Function ExeSQLWithParameters(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            Using cmd As SqliteCommand = conn.CreateCommand()
                cmd.CommandText = sql
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

#Region "Jet SQL to SQLite"
        ' The SQL with each string literal replaced by a numbered marker (chr 1, number, chr 1); [names] stay.
        Private Shared Function Mask(ByVal sql As String, ByVal lits As List(Of String)) As String
            Return Regex.Replace(sql, "'(?:[^']|'')*'|\[[^\]]*\]",
                Function(m As Match)
                    If m.Value.StartsWith("[") Then Return m.Value
                    lits.Add(m.Value)
                    Return ChrW(1) & (lits.Count - 1) & ChrW(1)
                End Function)
        End Function

        Private Shared Function Unquote(ByVal literal As String) As String
            Return literal.Substring(1, literal.Length - 2).Replace("''", "'")
        End Function

        ' SQLite SQL for one Jet statement; the database files it names are added to files (path -> alias).
        Private Shared Function Translate(ByVal sql As String, ByVal files As Dictionary(Of String, String)) As String
            Dim lits As New List(Of String)
            Dim s As String = Mask(sql, lits)
            ' A table of another database file: Student IN 'file'.
            s = Regex.Replace(s, "(\w+)\s+IN\s+\x01(\d+)\x01(?!\s*\x01)",
                Function(m As Match)
                    Dim file As String = Unquote(lits(m.Groups(2).Value))
                    If Not files.ContainsKey(file) Then files(file) = "jetfile" & files.Count
                    Return files(file) & "." & m.Groups(1).Value
                End Function, Opts)
            ' TOP n becomes LIMIT n, which stops at exactly n rows; Jet's TOP also returns every
            ' row tied with the last one on the ORDER BY.
            s = Regex.Replace(s, "^\s*SELECT\s+TOP\s+(\d+)\s+(.*)$", "SELECT $2 LIMIT $1", Opts)
            s = Regex.Replace(s, "^\s*SELECT\s+(.+?)\s+INTO\s+(\S+)\s+(FROM\s.*)$", "CREATE TABLE $2 AS SELECT $1 $3", Opts)
            ' The new type in the statement is dropped: the column keeps its declared type and its
            ' values are only rewritten through CSTR, whereas Jet's ALTER COLUMN changes the
            ' column's type.
            s = Regex.Replace(s, "^\s*ALTER\s+TABLE\s+(\S+)\s+ALTER\s+COLUMN\s+(\S+)\s.*$", "UPDATE $1 SET $2 = CSTR($2)", Opts)
            ' Jet's + joins text (NULL + x is NULL, as with ||); LEFT and RIGHT are SQLite keywords.
            s = s.Replace("+", "||")
            ' Every + outside a string literal became || just above, so 2 + 3 gives the text 23
            ' here, where Jet would add the numbers to get 5.
            s = Regex.Replace(s, "\b(LEFT|RIGHT)\s*\(", "J$1(", RegexOptions.IgnoreCase)
            ' CINT gets INTEGER affinity, so comparing it with text compares by value, as Jet does.
            Dim cintCall As New Regex("\bCINT\s*\(", RegexOptions.IgnoreCase)
            Dim c As Match = cintCall.Match(s)
            While c.Success
                Dim close As Integer = CloseParen(s, c.Index + c.Length - 1)
                s = s.Substring(0, c.Index) & "CAST(" & s.Substring(c.Index, close - c.Index + 1) & " AS INTEGER)" & s.Substring(close + 1)
                c = cintCall.Match(s, c.Index + 6)
            End While
            Return Regex.Replace(MultiTableUpdate(s), "\x01(\d+)\x01", Function(m As Match) lits(m.Groups(1).Value))
        End Function

        ' UPDATE A T, B S SET T.x=... WHERE ... and UPDATE A INNER JOIN B ON ... SET A.x=... become
        ' UPDATE A AS T SET x=... FROM B S WHERE ...
        Private Shared Function MultiTableUpdate(ByVal s As String) As String
            Dim m As Match = Regex.Match(s, "^\s*UPDATE\s+(.+?)\s+SET\s+(.*)$", Opts)
            If Not m.Success Then Return s
            Dim target As String = m.Groups(1).Value, others As String, cond As String = ""
            Dim j As Match = Regex.Match(target, "^(.+?)\s+INNER\s+JOIN\s+(.+?)\s+ON\s+(.+)$", Opts)
            If j.Success Then
                target = j.Groups(1).Value
                others = j.Groups(2).Value
                cond = j.Groups(3).Value
            ElseIf target.Contains(",") Then
                others = target.Substring(target.IndexOf(","c) + 1)
                target = target.Substring(0, target.IndexOf(","c))
            Else
                Return s
            End If
            Dim assigns As String = m.Groups(2).Value, where As String = ""
            For Each w As Match In Regex.Matches(assigns, "\bWHERE\b", RegexOptions.IgnoreCase)
                If Depth(assigns, w.Index) = 0 Then
                    where = assigns.Substring(w.Index + 5)
                    assigns = assigns.Substring(0, w.Index)
                    Exit For
                End If
            Next
            If cond <> "" Then where = If(where = "", cond, "(" & cond & ") AND (" & where & ")")
            ' SET targets lose their table prefix; the list splits on top-level commas only.
            Dim sets As New List(Of String)
            Dim start As Integer = 0
            For i As Integer = 0 To assigns.Length
                If i = assigns.Length OrElse (assigns(i) = ","c AndAlso Depth(assigns, i) = 0) Then
                    Dim a As String = assigns.Substring(start, i - start)
                    Dim column As String = a.Substring(0, a.IndexOf("="c)).Trim()
                    sets.Add(column.Substring(column.LastIndexOf("."c) + 1) & " = " & a.Substring(a.IndexOf("="c) + 1).Trim())
                    start = i + 1
                End If
            Next
            Return "UPDATE " & Regex.Replace(target.Trim(), "^(\S+)\s+(\S+)$", "$1 AS $2") & " SET " & String.Join(", ", sets) &
                " FROM " & others & If(where = "", "", " WHERE " & where)
        End Function

        Private Shared Function Depth(ByVal s As String, ByVal index As Integer) As Integer
            Dim head As String = s.Substring(0, index)
            Return head.Count(Function(ch) ch = "("c) - head.Count(Function(ch) ch = ")"c)
        End Function

        Private Shared Function CloseParen(ByVal s As String, ByVal open As Integer) As Integer
            Dim level As Integer = 0
            For i As Integer = open To s.Length - 1
                If s(i) = "("c Then level += 1
                If s(i) = ")"c Then level -= 1
                If level = 0 Then Return i
            Next
            Return s.Length - 1
        End Function

        ' ATTACH cannot run inside a transaction, so the files are attached before and detached after.
        Private Sub Attach(ByVal files As Dictionary(Of String, String))
            For Each f As KeyValuePair(Of String, String) In files
                ExeSQLWithParameters("ATTACH DATABASE @p0 AS " & f.Value, f.Key)
            Next
        End Sub

        Private Sub Detach(ByVal files As Dictionary(Of String, String))
            For Each name As String In files.Values
                Try
                    ExeSQLWithParameters("DETACH DATABASE " & name)
                Catch
                End Try
            Next
        End Sub
#End Region

#Region "Jet functions"
        ' Text of a value as Jet converts it: whole numbers without ".0"; NULL stays DBNull.
        Private Shared Function ToText(ByVal value As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
            If TypeOf value Is Double AndAlso value = Math.Floor(value) AndAlso Math.Abs(value) < 1.0E+15 Then Return CLng(value).ToString()
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

        ' MID, LEFT, RIGHT, LEN, TRIM, CSTR and CINT as Jet computes them; NULL gives NULL.
        Private Shared Function Jet(ByVal name As String, ByVal args() As Object) As Object
            If IsDBNull(ToText(args(0))) Then Return DBNull.Value
            Dim s As String = ToText(args(0))
            Select Case name
                Case "MID" : Return If(args.Length > 2, Mid(s, CInt(args(1)), CInt(args(2))), Mid(s, CInt(args(1))))
                Case "JLEFT" : Return Left(s, CInt(args(1)))
                Case "JRIGHT" : Return Right(s, CInt(args(1)))
                Case "LEN" : Return Len(s)
                Case "TRIM" : Return Trim(s)
                Case "CSTR" : Return s
                Case Else : Return CInt(args(0))
            End Select
        End Function

        Friend MustInherit Class JetFunction
            Inherits SqliteFunction
            Public Overrides Function Invoke(ByVal args() As Object) As Object
                ' A conversion that fails, such as CINT of text that is not a number, gives NULL
                ' here instead of Jet's type-mismatch error; so does any other error raised inside
                ' these functions.
                Try
                    Return Jet(Me.GetType().Name.Substring(3), args)
                Catch
                    Return DBNull.Value ' an exception must not cross into SQLite
                End Try
            End Function
        End Class

        <SqliteFunction(Name:="MID", Arguments:=-1, FuncType:=FunctionType.Scalar)> Friend Class JetMID : Inherits JetFunction : End Class
        <SqliteFunction(Name:="JLEFT", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class JetJLEFT : Inherits JetFunction : End Class
        <SqliteFunction(Name:="JRIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)> Friend Class JetJRIGHT : Inherits JetFunction : End Class
        <SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetLEN : Inherits JetFunction : End Class
        <SqliteFunction(Name:="TRIM", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetTRIM : Inherits JetFunction : End Class
        <SqliteFunction(Name:="CSTR", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetCSTR : Inherits JetFunction : End Class
        <SqliteFunction(Name:="CINT", Arguments:=1, FuncType:=FunctionType.Scalar)> Friend Class JetCINT : Inherits JetFunction : End Class
#End Region

#Region "External files"
        ' SELECT * INTO table FROM [source] IN 'path' 'kind': a new table from an .xls worksheet or a dBASE file.
        Private Function Import(ByVal table As String, ByVal source As String, ByVal path As String, ByVal kind As String) As Integer
            Dim cols As New List(Of String), rows As New List(Of Object())
            If kind.ToUpper().StartsWith("EXCEL") Then ReadSheet(path, source.TrimEnd("$"c), cols, rows) Else ReadDbf(FindFile(path, source), cols, rows)
            Using tx As SqliteTransaction = conn.BeginTransaction()
                ExeSQLWithParameters("CREATE TABLE " & table & " (" & String.Join(", ", cols.Select(Function(c) """" & c.Replace("""", """""") & """")) & ")")
                Dim insert As String = "INSERT INTO " & table & " VALUES (" & String.Join(", ", Enumerable.Range(0, cols.Count).Select(Function(i) "@p" & i)) & ")"
                For Each row As Object() In rows
                    ExeSQLWithParameters(insert, row)
                Next
                tx.Commit()
            End Using
            Return rows.Count
        End Function

        ' The first row names the columns (F1, F2, ... when blank); blank rows are left out.
        Private Shared Sub ReadSheet(ByVal path As String, ByVal sheetName As String, ByVal cols As List(Of String), ByVal rows As List(Of Object()))
            Dim sheet As ISheet
            Using fs As FileStream = File.OpenRead(path)
                sheet = New HSSFWorkbook(fs).GetSheet(sheetName)
            End Using
            If sheet Is Nothing OrElse sheet.GetRow(sheet.FirstRowNum) Is Nothing Then Throw New Exception("Could not find the object '" & sheetName & "$' in '" & path & "'.")
            Dim head As IRow = sheet.GetRow(sheet.FirstRowNum)
            Dim first As Integer = head.FirstCellNum, last As Integer = head.LastCellNum - 1
            For c As Integer = first To last
                Dim name As Object = ToText(CellValue(head.GetCell(c)))
                cols.Add(If(IsDBNull(name), "F" & (c - first + 1), name))
            Next
            ' Each cell keeps its own type, so one column can mix numbers and text. Jet's Excel
            ' driver picks one type per column from its first rows and gives NULL for cells that
            ' do not fit it.
            For r As Integer = sheet.FirstRowNum + 1 To sheet.LastRowNum
                If sheet.GetRow(r) Is Nothing Then Continue For
                Dim values(last - first) As Object
                For c As Integer = first To last
                    values(c - first) = CellValue(sheet.GetRow(r).GetCell(c))
                Next
                If values.Any(Function(v) Not IsDBNull(v)) Then rows.Add(values)
            Next
        End Sub

        Private Shared Function CellValue(ByVal cell As ICell) As Object
            If cell Is Nothing Then Return DBNull.Value
            Dim kind As CellType = If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            Select Case kind
                Case CellType.Numeric : Return Number(cell.NumericCellValue)
                Case CellType.String : Return If(cell.StringCellValue = "", DBNull.Value, cell.StringCellValue)
                Case CellType.Boolean : Return cell.BooleanCellValue
                Case Else : Return DBNull.Value
            End Select
        End Function

        ' Whole numbers as integers, others as doubles.
        Private Shared Function Number(ByVal d As Double) As Object
            If d = Math.Floor(d) AndAlso Math.Abs(d) < 1.0E+15 Then Return CLng(d)
            Return d
        End Function

        ' The file of that name in the folder, whatever the case of its name.
        Private Shared Function FindFile(ByVal folder As String, ByVal name As String) As String
            Dim full As String = Path.Combine(folder, name).Replace("\"c, Path.DirectorySeparatorChar)
            Dim dir As String = Path.GetDirectoryName(full)
            If Directory.Exists(If(dir = "", ".", dir)) Then
                For Each f As String In Directory.GetFiles(If(dir = "", ".", dir))
                    If String.Equals(Path.GetFileName(f), Path.GetFileName(full), StringComparison.OrdinalIgnoreCase) Then Return f
                Next
            End If
            Throw New FileNotFoundException("Could not find file '" & full & "'.")
        End Function

        ' A dBASE III/IV table: header, field descriptors up to 0x0D, then fixed-length records (flag byte "*" = deleted).
        Private Shared Sub ReadDbf(ByVal path As String, ByVal cols As List(Of String), ByVal rows As List(Of Object()))
            Dim b() As Byte = File.ReadAllBytes(path)
            Dim gbk As Encoding = Encoding.GetEncoding(936)
            Dim count As Integer = BitConverter.ToInt32(b, 4), headLen As Integer = BitConverter.ToInt16(b, 8), recLen As Integer = BitConverter.ToInt16(b, 10)
            Dim types As New List(Of Char), offsets As New List(Of Integer), lengths As New List(Of Integer)
            Dim offset As Integer = 1
            For p As Integer = 32 To headLen - 32 Step 32
                If b(p) = &HD Then Exit For
                cols.Add(gbk.GetString(b, p, 11).Split(ChrW(0))(0))
                types.Add(ChrW(b(p + 11)))
                offsets.Add(offset)
                lengths.Add(b(p + 16))
                offset += b(p + 16)
            Next
            For r As Integer = 0 To count - 1
                Dim p As Integer = headLen + r * recLen
                If p + recLen > b.Length Then Exit For
                If b(p) = AscW("*"c) Then Continue For
                Dim values(cols.Count - 1) As Object
                For f As Integer = 0 To cols.Count - 1
                    Dim text As String = gbk.GetString(b, p + offsets(f), lengths(f)).TrimEnd(" "c, ChrW(0))
                    Dim d As Double
                    Select Case types(f)
                        Case "N"c, "F"c
                            values(f) = If(Double.TryParse(text.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, d), Number(d), DBNull.Value)
                        Case "L"c
                            Dim t As String = text.Trim().ToUpper()
                            values(f) = If(t = "T" OrElse t = "Y", CObj(True), If(t = "F" OrElse t = "N", CObj(False), DBNull.Value))
                        ' Any other field type stays as its raw text: a D field gives its eight
                        ' digits and an M field gives the memo block reference. Jet's dBASE driver
                        ' returns a date for the first and the memo's text for the second.
                        Case Else
                            values(f) = If(text = "", DBNull.Value, CObj(text))
                    End Select
                Next
                rows.Add(values)
            Next
        End Sub
#End Region
    End Class
End Namespace
