Imports C1.Win.C1FlexGrid
Imports NPOI.HSSF.UserModel
Imports TorriZa.BasicClass2.Common
Imports TorriZa.EduExamManage.InputOuputData
Imports TorriZa.PlugIn.UserBase

' frmOutPutData (a grid or a table to dBASE or Excel) and frmOutPutXML (one encrypted package per school), as
' the host opens them.
Public Class ExportTests
    Implements IDisposable

    Private ReadOnly User As UserInfo = NewUser()
    ' frmOutPutXML keeps its dates in Config.xml beside the program (here the test host's folder).
    Private ReadOnly Config As String = Path.Combine(Application.StartupPath, "Config.xml")

    ''' <summary>
    ''' xUnit builds this class once per test, so every test starts from the Config.xml shipped with
    ''' the tests, copied over whatever an earlier test left beside the program; Dispose deletes the
    ''' copy again.
    ''' </summary>
    Public Sub New()
        IO.File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config.xml"), Config, True)
    End Sub

    ''' <summary>
    ''' Wraps a table in the C1FlexGrid that the export forms take, filled through
    ''' CommonFunction.FillGridData.
    ''' </summary>
    Private Shared Function Grid(ByVal table As DataTable) As C1FlexGrid
        Dim result As New C1FlexGrid
        CommonFunction.FillGridData(result, table, True, True)
        Return result
    End Function

    ''' <summary>
    ''' Two students under 学号 and 姓名, the rows every frmOutPutData test expects to read back in this
    ''' order.
    ''' </summary>
    Private Shared Function Students() As DataTable
        Dim table As New DataTable
        table.Columns.Add("学号")
        table.Columns.Add("姓名")
        table.Rows.Add("0001", "张三")
        table.Rows.Add("0002", "李小明")
        Return table
    End Function

    ' The header row and the rows of a dBASE file (character fields, code page 936) or of an .xls file's sheet.
    Private Shared Function ReadBack(ByVal file As String) As String()()
        ' For .xls, each row from 0 to LastRowNum is read as text cells, so the sheet must have no
        ' missing rows and no numeric cells.
        If file.EndsWith(".xls") Then
            Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
                Dim sheet = New HSSFWorkbook(stream).GetSheetAt(0)
                Return Enumerable.Range(0, sheet.LastRowNum + 1).Select(Function(r) sheet.GetRow(r).Cells.Select(Function(c) c.StringCellValue).ToArray()).ToArray()
            End Using
        End If
        ' For dBASE, the file format puts the record count in bytes 4–7, the header length in
        ' bytes 8–9 and the record length in bytes 10–11.
        Dim b() As Byte = IO.File.ReadAllBytes(file), gbk As Text.Encoding = Text.Encoding.GetEncoding(936)
        Dim headLen As Integer = BitConverter.ToInt16(b, 8), recLen As Integer = BitConverter.ToInt16(b, 10)
        ' Field descriptors are 32 bytes each and follow the 32-byte file header, and the header
        ' ends in one terminator byte; two fields give headLen 32 + 64 + 1 = 97, so (97 − 33) \ 32
        ' = 2 descriptors, at offsets 32 and 64.
        Dim fields As Integer() = Enumerable.Range(0, (headLen - 33) \ 32).Select(Function(f) 32 + 32 * f).ToArray()
        ' The first row returned is the field names: 11 bytes per descriptor, padded with zero
        ' bytes that TrimEnd(ChrW(0)) drops.
        Dim rows As New List(Of String()) From {fields.Select(Function(p) gbk.GetString(b, p, 11).TrimEnd(ChrW(0))).ToArray()}
        For r As Integer = 0 To BitConverter.ToInt32(b, 4) - 1
            ' Each record starts with a one-byte deletion flag, hence the + 1; byte 16 of a
            ' descriptor is that field's width, and values are space-padded, hence TrimEnd.
            Dim at As Integer = headLen + r * recLen + 1, row As New List(Of String)
            For Each p As Integer In fields
                row.Add(gbk.GetString(b, at, b(p + 16)).TrimEnd())
                at += b(p + 16)
            Next
            rows.Add(row.ToArray())
        Next
        Return rows.ToArray()
    End Function

    ''' <summary>
    ''' The three cases are a grid to dBASE, a grid to Excel and a DataTable to dBASE.
    ''' </summary>
    <Theory>
    <InlineData(".dbf", False)>
    <InlineData(".xls", False)>
    <InlineData(".dbf", True)>
    Public Sub GridOrTableToTheChosenFile(ByVal kind As String, ByVal asTable As Boolean)
        Dim form As frmOutPutData = If(asTable, New frmOutPutData(Students(), User, "学生信息"), New frmOutPutData(Grid(Students()), User, "学生信息"))
        form.Show()
        ' Both radio buttons are set, so exactly one is checked whatever the form's default.
        form.radDBF.Checked = kind = ".dbf"
        form.radExcel.Checked = kind = ".xls"
        Dim file As String = Path.Combine(NewFolder(), "学生" & kind)
        ' The target path is given through what butBrow opens, not typed into the form.
        Answering(Sub(d) PickFile(d, file), Sub() form.butBrow.PerformClick())
        form.btnSure.PerformClick()

        ' A successful export names the chosen path in the status and disables btnSure.
        Assert.Equal("已成功导出到:[" & file & "]", Status(form))
        Assert.False(form.btnSure.Enabled)
        ' Both formats must hold the header and the two rows as text, in grid order.
        Assert.Equal({({"学号", "姓名"}), ({"0001", "张三"}), ({"0002", "李小明"})}, ReadBack(file))
    End Sub

    <Fact>
    Public Sub NoFileChosen()
        Dim form As New frmOutPutData(Grid(Students()), User, "学生信息")
        form.Show()
        form.btnSure.PerformClick()
        ' When no path is chosen, the status begins with this message and btnSure stays enabled,
        ' unlike after an export.
        Assert.StartsWith("Argument 'Length' must be greater or equal to zero.", Status(form))
        Assert.True(form.btnSure.Enabled)
    End Sub

    ''' <summary>
    ''' The graduation grid's items, in the column order every package must keep ahead of the three
    ''' date columns that the export appends.
    ''' </summary>
    Private Shared ReadOnly Items As String() = {"姓名", "性别", "毕业证号", "学号", "出生日期", "政治等级", "语文等级", "数学等级", "物理等级", "化学等级",
        "外语等级", "历史等级", "地理等级", "生物等级", "信息技术等级", "化学实验", "生物实验", "物理实验", "体育", "劳动技术", "学校"}

    ' The graduation grid, one student a row (学号, 学校, the items left empty), every other item filled.
    Private Function OpenPackages(ByVal ParamArray students As String()()) As frmOutPutXML
        Dim table As New DataTable
        For Each item As String In Items
            table.Columns.Add(item)
        Next
        For Each student As String() In students
            ' Each student is {学号, 学校, items to leave empty…}: any item named from the third entry
            ' on is empty, 学号 and 学校 come from the first two entries, and every other item is its
            ' name plus 学号, so 体育 for "002" becomes 体育002.
            table.Rows.Add(Items.Select(Function(i) If(student.Skip(2).Contains(i), "", If(i = "学号", student(0), If(i = "学校", student(1), i & student(0))))).ToArray())
        Next
        Dim form As New frmOutPutXML(Grid(table), User, "毕业生")
        form.Show()
        Return form
    End Function

    ' The rows of a package, decrypted with the form's key.
    Private Shared Function Package(ByVal file As String) As DataTable
        ' The package is decrypted beside itself into file & ".txt"; the XML must carry its inline
        ' schema so that ReadXml rebuilds the columns, and it must hold exactly one table.
        Dim xml As String = file & ".txt"
        Call New AddEncrypt().DecryptFile(file, xml, frmOutPutXML.STR_KEY)
        Assert.Contains("<xs:schema", IO.File.ReadAllText(xml))
        Dim data As New DataSet
        data.ReadXml(xml)
        Return data.Tables.Cast(Of DataTable).Single()
    End Function

    <Fact>
    Public Sub OnePackagePerSchoolAndTheDatesKept()
        ' Three students in two schools; in the grid, 003 comes before 002 for 一中.
        Dim form As frmOutPutXML = OpenPackages({"003", "一中"}, {"001", "二中"}, {"002", "一中"})
        Dim folder As String = NewFolder()
        form.dtpEntrance.Value = New Date(2023, 9, 1)
        form.dtpGraduate.Value = New Date(2026, 6, 30)
        form.dtpExtend.Value = New Date(2026, 7, 10)
        ' The folder is preset on FolderDialog, and the dialog that butBrow opens is answered with
        ' OK, which takes that folder.
        form.FolderDialog.SelectedPath = folder
        Answering(Sub(d) Click(d, "OK"), Sub() form.butBrow.PerformClick())
        form.btnSure.PerformClick()

        Assert.Equal("ETOP文件导出成功！", Status(form))
        ' One file per school, named after the school with the .ETOP extension.
        Assert.Equal({"一中.ETOP", "二中.ETOP"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f))
        Dim first As DataTable = Package(Path.Combine(folder, "一中.ETOP"))
        Assert.Equal("学生信息", first.TableName)
        Assert.Equal(Items.Concat({"入学日期", "毕业日期", "发证日期"}), first.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        ' The package lists 002 before 003, although the grid has them the other way round.
        Assert.Equal({"002", "003"}, first.Rows.Cast(Of DataRow).Select(Function(r) r("学号")))
        ' The first row of 一中 keeps a filled item and its 学校, and the three dates are written as
        ' yyyy-MM-dd.
        Assert.Equal({"体育002", "一中", "2023-09-01", "2026-06-30", "2026-07-10"}, {"体育", "学校", "入学日期", "毕业日期", "发证日期"}.Select(Function(c) first.Rows(0)(c)))
        Assert.Equal({"001"}, Package(Path.Combine(folder, "二中.ETOP")).Rows.Cast(Of DataRow).Select(Function(r) r("学号")))

        ' The picker texts are saved as the first ExportInfo row of Config.xml, and a new form
        ' opened with no students loads the same dates back into its pickers.
        Dim kept As New DataSet
        kept.ReadXml(Config)
        Assert.Equal({form.dtpEntrance.Text, form.dtpGraduate.Text, form.dtpExtend.Text}, kept.Tables("ExportInfo").Rows(0).ItemArray)
        Dim again As frmOutPutXML = OpenPackages()
        Assert.Equal({New Date(2023, 9, 1), New Date(2026, 6, 30), New Date(2026, 7, 10)}, {again.dtpEntrance, again.dtpGraduate, again.dtpExtend}.Select(Function(d) d.Value.Date))
    End Sub

    <Fact>
    Public Sub AnEmptyItemOpensTheReviewAndWritesNothing()
        ' A row for each item the check names, with that item empty, and one row complete.
        Dim form As frmOutPutXML = OpenPackages(Items.Where(Function(i) i <> "学校").Select(Function(i) {"1", "一中", i}).Concat({({"2", "一中"})}).ToArray())
        ' txtPath is typed directly; the review opens before any file is written.
        form.txtPath.Text = NewFolder()
        Dim review As String = Nothing
        ' The review's caption is captured and the review closed, which hands control back to the
        ' export.
        Answering(Sub(d)
                      review = CType(d, frmShowInputData).labCaption.Text
                      d.Close()
                  End Sub, Sub() form.btnSure.PerformClick())
        ' Of the 21 rows, 20 have one empty item each and are counted; the complete row is not.
        Assert.Equal("不合法数据存在[20]条", review)
        Assert.Equal("警告：数据项不完整，请验证后再导出！", Status(form))
        ' One refused row is enough to stop the export, so even the complete row's school gets no
        ' file.
        Assert.Empty(Directory.GetFiles(form.txtPath.Text))
    End Sub

    <Fact>
    Public Sub NoFolderChosen()
        Dim form As frmOutPutXML = OpenPackages({"001", "一中"})
        form.btnSure.PerformClick()
        Assert.Equal("警告：请选择文件保存的路径！", Status(form))
    End Sub

    ''' <summary>
    ''' Deleting the Config.xml copy lets the next test's constructor start from the shipped file.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.Delete(Config)
    End Sub
End Class
