Imports TorriZa.BasicClass2.Common
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports TorriZa.PlugIn.UserBase
Imports Microsoft.Office.Interop

Public Class frmInPutData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Database access object that runs every query and statement on this form. Both parameterised
    ''' constructors set it, and no other member assigns it.
    ''' </summary>
    Dim InDBAccess As DBAccess
    ''' <summary>
    ''' Always reset to "" before use and appended into the IN-clause suffix, so it currently adds
    ''' nothing to the external-source string.
    ''' </summary>
    Dim ConnStr As String
    Dim ioAccess As New OLEDB_IOAccess
    ''' <summary>
    ''' Target table of the import. It names the column-map table read from IOFiles.xml and picks
    ''' the table-specific branch in StartInput.
    ''' </summary>
    Dim DBTableName As String
    Dim path(2) As String
    Dim tmpTableName As String = ""
    ''' <summary>
    ''' Column map handed to frmFilesCompare and read by CheckFields and StartInput. Its columns are
    ''' target column names, and row 0 holds the matching source column names. Choosing a file or
    ''' sheet replaces it with an empty table.
    ''' </summary>
    Public FilesTable As DataTable
    ''' <summary>
    ''' When False, CheckFields and StartInput reload the map from IOFiles.xml. When True,
    ''' StartInput uses FilesTable as it stands. It is Public so code outside this form can set it.
    ''' </summary>
    Public New_Code As Boolean = False
    ''' <summary>
    ''' Set only by the second constructor. It switches the browse filter to .mdb files, and
    ''' InputData then builds a bare-path IN clause without the Excel type string.
    ''' </summary>
    Dim InOtherDataBase As Boolean = False
    ''' <summary>
    ''' Source table inside the external file: the sheet name for Excel, or the file name for DBF.
    ''' InputData sets it only on the Excel path.
    ''' </summary>
    Dim InputTableName As String = ""
    ''' <summary>
    ''' Path of IOFiles.xml, set in the Load handler. CheckFields and StartInput need it, so imports
    ''' run only after the form has loaded.
    ''' </summary>
    Dim FilePath As String
    ''' <summary>
    ''' Per-user staging table named "TempImport_" plus the user code, so users sharing a database
    ''' don't collide. StartInput drops it in its Finally block.
    ''' </summary>
    Dim sTempTableName As String
    ''' <summary>
    ''' Preview tables given to frmShowInputData. Besides the rows, each one's DataSet.DataSetName
    ''' carries the text of a SELECT ... INTO statement that writes the same rows to a dBASE file.
    ''' </summary>
    Dim ReplaceTable As DataTable
    Dim InsertTable As DataTable
    Dim ErrTable As DataTable
    Dim blFirstLoad As Boolean = True
    ''' <summary>
    ''' Bare file name split off by CreateConnStr(True), later used as the dBASE table name.
    ''' </summary>
    Dim DbfFileName As String = ""
    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' gUserInfo is assigned first because the Catch block reports through it. A Nothing DBAccess
    ''' throws, but the Catch handles that error, so the form is still built with InDBAccess left
    ''' unset.
    ''' </summary>
    Public Sub New(ByVal InputDBAccess As DBAccess, ByVal DataBaseTableName As String, ByVal lvUserInfo As UserInfo, ByVal lvFunName As String)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        Try
            gUserInfo = lvUserInfo

            If Not (InputDBAccess Is Nothing) Then
                InDBAccess = InputDBAccess
            Else
                Throw New Exception("系统在初始化时出现异常,请于管理员联系!!")
            End If

            DBTableName = DataBaseTableName
            cFunName = lvFunName

        Catch ex As Exception
            gUserInfo.AppInfo(gUserInfo.ParentForm, ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Imports from another database using the user's own DBAccess. DBTableName is not set here, so
    ''' it stays Nothing unless assigned elsewhere.
    ''' </summary>
    Public Sub New(ByVal lvUserInfo As UserInfo, ByVal lvFunName As String)
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        Try
            gUserInfo = lvUserInfo
            InOtherDataBase = True
            InDBAccess = lvUserInfo.DBAccess
            cFunName = lvFunName
        Catch ex As Exception
            gUserInfo.AppInfo(gUserInfo.ParentForm, ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Excel mode returns the full path. DBF mode returns the folder and stores the file name,
    ''' because the dBASE driver treats the folder as the database and the file as the table.
    ''' Example: "C:\data\stu.dbf" has its last separator at index 7, so Mid(s, 9, 15-7-1=7) gives
    ''' "stu.dbf" and Left(s, 8) gives "C:\data\".
    ''' </summary>
    Private Function CreateConnStr(Optional ByVal blDBF As Boolean = False) As String
        Try
            Dim strPath As String
            strPath = txtPath.Text
            Dim iDex As Integer = 0

            If blDBF = True Then
                iDex = strPath.LastIndexOf(IO.Path.DirectorySeparatorChar)
                DbfFileName = Mid(strPath, iDex + 2, Len(strPath) - iDex - 1)
                Return Microsoft.VisualBasic.Left(strPath, iDex + 1)
            Else
                Return strPath
            End If

        Catch ex As Exception
            ' Every failure is turned into a plain Exception, so a UserException caught here would
            ' not reach the UserException handlers of callers as that type.
            Throw New Exception(ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Opens the workbook through Excel automation and lists every sheet. It then passes the sheets
    ''' and the selected name to RemoveSpace and saves the workbook. Quit runs in Finally, so the
    ''' Excel process is closed even when opening or saving fails.
    ''' </summary>
    Private Sub ShowSheetName(ByVal sPath As String)
        Dim oapp As New Excel.ApplicationClass
        Try
            oapp.Workbooks.Open(sPath)
            cboSheetName.Items.Clear()
            ' Excel collections are 1-based, so the loop runs from 1 to Count inclusive.
            For i As Integer = 1 To oapp.Worksheets.Count
                Dim st As Excel.Worksheet = oapp.Worksheets(i)
                cboSheetName.Items.Add(st.Name)
            Next
            If cboSheetName.Items.Count > 0 Then
                ' Setting SelectedIndex raises SelectedIndexChanged, which resets the map and
                ' enables the OK button.
                cboSheetName.SelectedIndex = 0
            End If
            '若有空格，修改后保存打开
            Dim objExcel As New ExcelAccess
            objExcel.RemoveSpace(oapp.Workbooks(1).Sheets, cboSheetName.Text.Trim)
            ' Setting the attributes to Normal clears read-only, which lets Save write the file.
            ' txtPath.Text is used here; the caller passes the same path trimmed.
            File.SetAttributes(txtPath.Text.Trim, FileAttributes.Normal)
            oapp.Workbooks(1).Save()
            oapp.Workbooks.Close()
        Finally
            oapp.Quit()
        End Try
    End Sub
    ''' <summary>
    ''' Excel import driver. It copies the sheet into the staging table and lets the user confirm
    ''' the column mapping. For the "学生信息" function it also drops rows from other units and
    ''' normalises names, then hands over to StartInput. It returns False when the sheet can't be
    ''' read or the user cancels, and True after StartInput finishes.
    ''' </summary>
    Private Function InputData() As Boolean
        Dim FilesCompare As frmFilesCompare
        Dim TotalExamStudents As Integer
        Dim InputErrorStudents As Integer
        Dim conn, ConnStrOther, ConnStrHide As String
        Dim Sqltmp As String
        Dim InputTable As DataTable
        Try
            gUserInfo.AppInfo(Me, "开始导入数据……", Nothing)

            '创建链接字符串
            conn = CreateConnStr()
            ConnStr = ""
            If InOtherDataBase = False Then

                ' Jet ISAM type string for .xls workbooks.
                ConnStrOther = "EXCEL 8.0;"

                InputTableName = cboSheetName.Text
                ' Jet IN-clause suffix naming the external file and its type, e.g. conn "C:\a.xls"
                ' gives "'C:\a.xls' 'EXCEL 8.0;'".
                ConnStrHide = "'" & conn & "' '" & ConnStrOther & ConnStr & "'"
            Else
                ConnStrOther = ""
                ' Only the quoted path, so Jet opens the file as an Access database.
                ' InputTableName keeps its earlier value here.
                ConnStrHide = "'" & conn & "'"
            End If

            'update 2005-8-6 6:44:12 增加对EXCEL表的检查
            InputTable = CheckTableExist(InDBAccess, InputTableName, ConnStrHide)
            '检查表结构是否正确，一致,以及对话框的选择
            If Not InputTable Is Nothing Then

                ' Cleared before the mapping dialog so values from an earlier run are not reused.
                ' They are read only after the dialog closes.
                Input_Stu_Code = ""
                Input_Stu_Name = ""


                ' Called for its side effect: when New_Code is False, it reloads FilesTable from
                ' IOFiles.xml before the dialog shows it.
                CheckFields(InputTable)

                gUserInfo.AppInfo(Me, "数据表对应字段设置……", Nothing)
                ' The dialog receives the one-row sample, whose columns are the source headers,
                ' together with the map.
                FilesCompare = New frmFilesCompare(Me, InputTable, FilesTable)
                FilesCompare.ShowDialog(Me)
                ' On cancel the staging table is left in place. The next CheckTableExist or
                ' InsertDBF call drops it.
                If FilesCompare.blSure = False Then
                    gUserInfo.AppInfo(Me, "提示：用户取消操作", Nothing)
                    Return False
                End If

                If cFunName = "学生信息" Then
                    Input_Stu_Code = Input_Stu_Code.Trim
                    Input_Stu_Name = Input_Stu_Name.Trim

                    ' Without a mapped student code, the unit check below has no column to test.
                    If Input_Stu_Code = "" Then
                        Throw New Exception("警告：必须存在学号列")
                    End If

                    '考生所在机构判断
                    Sqltmp = _
                        " SELECT " & Input_Stu_Code.Trim & " AS 学号 , " & _
                                "'" & "不属于本机构" & "' AS  错误原因 FROM " & _
                                sTempTableName & " WHERE " & _
                                "MID(" & Input_Stu_Code.Trim & ",2," & gUserInfo.UnitCode.Trim.Length & ") <> '" & Replace(gUserInfo.UnitCode.Trim, "'", "''") & "' "

                    'update 2005-8-16 0:58:04
                    ErrTable = InDBAccess.QueryData(Sqltmp, "").Tables(0)

                    ' The query above lists rows whose code, from its second character for as many
                    ' characters as the unit code has, differs from the unit code. Example: with
                    ' unit "0102", code "X0102345" gives MID(code,2,4) = "0102" and is kept, while
                    ' "X0999345" is listed. Those rows replace ErrTable.
                    InputErrorStudents = ErrTable.Rows.Count
                    'update 2005-8-17 2:33:21 添加检查 Begin
                    Sqltmp = " SELECT COUNT(" & Input_Stu_Code.Trim & ") FROM " & sTempTableName
                    ' The total is counted before the delete below, so the message reports the
                    ' original row count next to the rejected count.
                    TotalExamStudents = CommonFunction.CheckNull(InDBAccess.QueryData(Sqltmp, "").Tables(0).Rows(0).Item(0), False, False)
                    If InputErrorStudents >= 1 Then
                        MsgBox("共有" & TotalExamStudents & "条数据，其中有" & InputErrorStudents & "条学生记录不属于当前机构，这些学生不做导入处理", MsgBoxStyle.Information, "提示")
                        ' Removes the rows listed above from staging, using the same condition, so
                        ' they never reach StartInput.
                        Sqltmp = " DELETE FROM " & sTempTableName & " WHERE  " & _
                                 "MID(" & Input_Stu_Code.Trim & ",2," & gUserInfo.UnitCode.Trim.Length & ") <> '" & Replace(gUserInfo.UnitCode.Trim, "'", "''") & "' "
                        InDBAccess.ExeSQL(Sqltmp)
                    End If


                    If Not Input_Stu_Name.Trim = "" Then
                        ' Trims both ends of every name before the inner-space passes below.
                        Sqltmp = "UPDATE " & sTempTableName & " SET " & Input_Stu_Name.Trim & " = TRIM(" & Input_Stu_Name & ") "
                        InDBAccess.ExeSQL(Sqltmp)
                        ' Removes spaces that follow the first two characters. Example: "AB  C"
                        ' has LEFT 2 "AB" and RIGHT 3 "  C" trimmed to "C", giving "ABC". The
                        ' LEN>=2 guard keeps LEN-2 from going negative.
                        Sqltmp = "UPDATE " & sTempTableName & " SET " & Input_Stu_Name & _
                            " = TRIM(LEFT(" & Input_Stu_Name & ",2)) + " & _
                            "TRIM(RIGHT(" & Input_Stu_Name & ",LEN(" & Input_Stu_Name & ")-2)) " & _
                            " WHERE LEN(" & Input_Stu_Name & ")>=2 "
                        InDBAccess.ExeSQL(Sqltmp)
                        ' Removes spaces that precede the last two characters. Example: "A  BC"
                        ' has LEFT 3 "A  " trimmed to "A" and RIGHT 2 "BC", giving "ABC".
                        Sqltmp = "UPDATE " & sTempTableName & " SET " & Input_Stu_Name & _
                            " = TRIM(LEFT(" & Input_Stu_Name & ",LEN(" & Input_Stu_Name & ")-2)) + " & _
                            "TRIM(RIGHT(" & Input_Stu_Name & ",2)) " & _
                            " WHERE LEN(" & Input_Stu_Name & ")>=2 "
                        InDBAccess.ExeSQL(Sqltmp)

                        ' Runs after the collapsing passes, so every two-character name ends up as
                        ' first char, two spaces, last char. Example: "AB" becomes "A  B".
                        Sqltmp = " UPDATE " & sTempTableName & " SET " & Input_Stu_Name.Trim & _
                            " = LEFT(" & Input_Stu_Name & ",1) + '  '" & _
                            "+ RIGHT(" & Input_Stu_Name & ",1) " & _
                            " WHERE LEN(" & Input_Stu_Name & ") = 2 "
                        InDBAccess.ExeSQL(Sqltmp)
                    End If
                End If

                ' StartInput works on the staging table filled above, not on the external file.
                StartInput(InputTableName, ConnStrHide)
            Else
                Return False
            End If

            Return True
        Catch ex As CommonException.UserException
            ' UserException passes through unchanged so btnSure_Click reports it through AppInfo.
            ' Any other error is rewrapped and ends in that handler's MsgBox branch.
            Throw
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Drops any old staging table, copies the whole sheet into it with Jet SELECT INTO, and
    ''' returns a one-row sample whose columns are the sheet headers. Jet addresses a worksheet as
    ''' "[Name$]", so "Sheet1" becomes "[Sheet1$]".
    ''' </summary>
    Private Function CheckTableExist(ByVal InDBAccess As DBAccess, ByVal TableName As String, ByVal INstrConn As String) As DataTable
        Dim Str As String
        Try
            sTempTableName = "TempImport_" & gUserInfo.UserCode

            'Check 是否存在
            Try
                ' The DROP fails when no staging table exists yet, and that error is deliberately
                ' ignored.
                InDBAccess.ExeSQL("DROP TABLE " & sTempTableName)
            Catch ex As Exception

            End Try

            '创建数据集
            gUserInfo.AppInfo(Me, "检查数据表并构造数据集……", Nothing)
            Try
                Str = " SELECT * INTO " & sTempTableName & " FROM [" & Trim(TableName) & "$]  IN " & INstrConn
                InDBAccess.ExeSQL(Str)
            Catch ex As Exception
                ' Any copy failure is reported as a wrong sheet name, whatever its real cause.
                Throw New CommonException.UserException("表名称[" & TableName & "]不存在,请重新输入Excel工作区名称")
            End Try
            Str = "SELECT TOP 1 * FROM " & sTempTableName
            ' TOP 1 is enough because callers need the column structure. An empty sheet still
            ' yields the columns with no rows.
            Return InDBAccess.QueryData(Str, "").Tables(0)
        Catch ex As CommonException.UserException
            Throw
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns False as soon as a source column named in row 0 of the map is absent from
    ''' SourceTable, and True otherwise. A map with no columns returns True. The map needs at least
    ''' one row, since Rows(0) is read for every column.
    ''' </summary>
    Private Function CheckFields(ByVal SourceTable As DataTable) As Boolean
        Dim ds As New DataSet
        gUserInfo.AppInfo(Me, "检查数据表字段对应是否一致……", Nothing)
        Try

            If Not New_Code Then
                ' IOFiles.xml holds one table per target table, and the table named DBTableName
                ' becomes the map.
                ds.ReadXml(FilePath)
                FilesTable = ds.Tables(DBTableName)
            End If

            For Each dc As DataColumn In FilesTable.Columns
                If Not SourceTable.Columns.Contains(CommonFunction.CheckNull(FilesTable.Rows(0).Item(dc), "字符")) Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            Throw New Exception("错误：系统出现异常错误，请与系统管理员联系" & vbCrLf & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Does the import into DBTableName from the staging table. It builds column lists from the map
    ''' and, when ShowInput is set, moves bad rows into ErrTable and builds the replace and insert
    ''' previews. It then computes pkID, optionally updates matching rows, inserts new ones, fills
    ''' code columns from descriptions and runs table-specific follow-up. The staging table is
    ''' always dropped at the end.
    ''' </summary>
    Private Function StartInput(ByVal SourceTableName As String, ByVal strInConn As String) As Object
        Dim TargetCol As String
        Dim settingFields As String
        Dim objSourceMap As DataTable
        Dim ResultSub As Integer
        Dim Sqltmp, PkidField As String
        Dim dsFields As New DataSet
        Dim SourceCol As String = ""
        Dim UpdateClause As String = ""
        Dim StuCodeField As String = ""
        Dim SelectTargetCol As String = ""
        Dim DescSubject As String = ""
        Dim OnCompare As String = ""
        Dim CodeDescTable As DataTable
        Dim tmpRecord As DataRow
        Dim tmpRow As DataRow

        Try
            ' The XML is read in full because both the column map and the "代码描述对照" code-lookup
            ' table come from it.
            dsFields.ReadXml(FilePath)

            If Not New_Code Then
                objSourceMap = dsFields.Tables(DBTableName)
            Else
                objSourceMap = FilesTable
            End If
            ' Each column of this table is named after a target column, and row 0 holds the lookup
            ' table used to turn that column's description into a code.
            CodeDescTable = dsFields.Tables("代码描述对照")
            Dim blHasRegName As Boolean = False

            ResultSub = 0


            ' Each list below starts every entry with a comma, and Mid(x, 2, ...) later strips the
            ' leading one. Columns mapped to blank or to "PKID" in any letter case are skipped,
            ' because pkID is computed below.
            For Each tmpColumn As DataColumn In objSourceMap.Columns
                If CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符") <> "" And UCase(CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符")) <> "PKID" Then
                    settingFields = DBTableName & "." & tmpColumn.ColumnName & "=TRIM(" & sTempTableName & "." & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符") & ")"
                    UpdateClause = UpdateClause & "," & settingFields
                    ' Counts mapped columns. In the preview queries built from SelectTargetCol,
                    ' columns 0 to ResultSub-1 are the data and column ResultSub is the error
                    ' reason.
                    ResultSub = ResultSub + 1

                    If CommonFunction.CheckNull(tmpColumn.ColumnName, True, True) = "stu_name" Then
                        blHasRegName = True
                    End If
                    ' TargetCol starts as Nothing, which the & operator treats as "". It yields
                    ' e.g. ",stu_code,stu_name" to follow "pkID" in the INSERT column list.
                    TargetCol = TargetCol & "," & tmpColumn.ColumnName
                    ' Trimmed source values aliased to target names, used in QueryTable for the
                    ' INSERT.
                    SourceCol = SourceCol & _
                        ",trim(" & sTempTableName & "." & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符") & ") AS " & tmpColumn.ColumnName
                    ' Same values aliased back to the source header names, so previews show the
                    ' user's own column names. Error rows are later read by those names.
                    SelectTargetCol = SelectTargetCol & _
                        ",trim(" & sTempTableName & "." & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符") & ") AS " & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符")
                    ' The steps below need a stu_code mapping: it supplies the join condition
                    ' OnCompare and StuCodeField.
                    If LCase(tmpColumn.ColumnName) = "stu_code" Then
                        OnCompare = DBTableName & "." & tmpColumn.ColumnName & "=TRIM(" & sTempTableName & "." & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符") & ")"

                        ' Turns the staging code column into a 30-character text column. If the
                        ' ALTER fails, the error is ignored and the column keeps its imported
                        ' type.
                        Sqltmp = "ALTER TABLE " & sTempTableName & " ALTER COLUMN " & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符") & " Char(30) "
                        Try
                            InDBAccess.ExeSQL(Sqltmp)
                        Catch
                        End Try
                        StuCodeField = CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符")
                    End If
                    ' Adds the subject to the join condition. Column order matters: the stu_code
                    ' branch assigns OnCompare rather than appending, so stu_code must come before
                    ' des_subject in the map or the subject part is lost.
                    If LCase(tmpColumn.ColumnName) = "des_subject" Then
                        OnCompare = OnCompare & " AND " & DBTableName & "." & tmpColumn.ColumnName & "=TRIM(" & sTempTableName & "." & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符") & ")"
                        DescSubject = CommonFunction.CheckNull(objSourceMap.Rows(0).Item(tmpColumn), "字符")
                    End If
                End If
            Next

            gUserInfo.AppInfo(Me, "导入基本选定信息……", Nothing)
            ' The whole validation and preview block runs only when ShowInput is set. Without it,
            ' the null, duplicate and subject checks don't remove any staging rows.
            If gUserInfo.ShowInput Then
                Dim oprExplain As String
                If chkReplace.Checked Then
                    oprExplain = "已覆盖数据"
                Else
                    oprExplain = "未覆盖数据"
                End If
                Try
                    '1)查询操作为NULL的情况，存到临时表中
                    Dim InRepeatedStuCode As String = ""
                    ' Step 1 selects rows with a missing or blank code. Later steps append to this
                    ' table, so it fixes the column layout of the error list.
                    Sqltmp = _
                        "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'不存在学号' AS 错误原因 " & _
                                "FROM " & sTempTableName & " WHERE " & StuCodeField & " IS NULL OR TRIM(" & StuCodeField & ")=''"
                    Dim tmpErrTable As DataTable
                    tmpErrTable = InDBAccess.QueryData(Sqltmp, "").Tables(0)
                    If cFunName <> "学生信息" Then
                        ErrTable = tmpErrTable
                    End If
                    Sqltmp = "DELETE FROM " & sTempTableName & " WHERE " & StuCodeField & " IS NULL OR TRIM(" & StuCodeField & ")=''"
                    InDBAccess.ExeSQL(Sqltmp)
                    '2)查询出重复的学号，导入表中
                    Sqltmp = "SELECT COUNT(" & StuCodeField & ") AS ICount," & StuCodeField & " AS StuCode " & _
                        " FROM " & sTempTableName & _
                        " GROUP BY " & StuCodeField & _
                        " HAVING COUNT(" & StuCodeField & ")>1"
                    ' Codes that occur more than once in staging, grouped on the raw column value.
                    Dim RepeatedDt As DataTable
                    RepeatedDt = InDBAccess.QueryData(Sqltmp, "").Tables(0)
                    If RepeatedDt.Rows.Count > 0 Then
                        For Each tmpRecord In RepeatedDt.Rows
                            ' Builds a quoted IN list and doubles embedded quotes. Example: codes
                            ' A1 and O'B give "'A1','O''B'".
                            If InRepeatedStuCode = "" Then
                                InRepeatedStuCode = "'" & Replace(CStr(CommonFunction.CheckNull(tmpRecord("StuCode"), True, True)), "'", "''") & "'"
                            Else
                                InRepeatedStuCode = InRepeatedStuCode & ",'" & Replace(CStr(CommonFunction.CheckNull(tmpRecord("StuCode"), True, True)), "'", "''") & "'"
                            End If
                        Next
                    End If
                    If InRepeatedStuCode <> "" Then
                        Sqltmp = _
                            "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'学号重复' AS 错误原因 " & _
                                    "FROM " & sTempTableName & _
                                    " WHERE TRIM(" & StuCodeField & ") IN (" & InRepeatedStuCode & ")"

                        ' Every row carrying a duplicated code is copied into the error list by
                        ' position: the data columns first, then the reason at index ResultSub.
                        RepeatedDt = InDBAccess.QueryData(Sqltmp, "").Tables(0)
                        For Each tmpRecord In RepeatedDt.Rows
                            tmpRow = tmpErrTable.NewRow
                            For j As Integer = 0 To ResultSub - 1
                                tmpRow.Item(j) = tmpRecord.Item(j)
                            Next
                            tmpRow.Item(ResultSub) = tmpRecord.Item(ResultSub)
                            tmpErrTable.Rows.Add(tmpRow)
                        Next
                        ' Deletes all copies of each duplicated code, so none of them is imported.
                        Sqltmp = "DELETE FROM " & sTempTableName & _
                                   " WHERE TRIM(" & StuCodeField & ") IN (" & InRepeatedStuCode & ")"
                        InDBAccess.ExeSQL(Sqltmp)
                    End If

                    '3) 查询出科目为空的情况，导入表中
                    If DescSubject <> "" Then
                        ' Step 3 runs only when des_subject is mapped and moves rows with a blank
                        ' subject into the error list before deleting them.
                        Sqltmp = _
                            "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'科目为空' AS 错误原因 " & _
                                        "FROM " & sTempTableName & _
                                        " WHERE " & DescSubject & " IS NULL OR TRIM(" & DescSubject & ")=''"
                        RepeatedDt = InDBAccess.QueryData(Sqltmp, "").Tables(0)
                        For Each tmpRecord In RepeatedDt.Rows
                            tmpRow = tmpErrTable.NewRow

                            For j As Integer = 0 To ResultSub - 1
                                tmpRow.Item(j) = tmpRecord.Item(j)
                            Next
                            tmpRow.Item(ResultSub) = tmpRecord.Item(ResultSub)
                            tmpErrTable.Rows.Add(tmpRow)
                        Next
                        Sqltmp = "DELETE FROM " & sTempTableName & _
                                                " WHERE " & DescSubject & " IS NULL OR TRIM(" & DescSubject & ")=''"
                        InDBAccess.ExeSQL(Sqltmp)
                    End If

                    '4) 查询出科目不存在的情况，导入表中
                    Dim InSubjectCode As String = ""
                    If DescSubject <> "" Then
                        ' Step 4 LEFT JOINs the subject description to C_Subject.ms. A NULL S.dm
                        ' means there is no matching subject. The extra dm column sits after the
                        ' reason and is not copied.
                        Sqltmp = _
                            "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'科目不存在' AS 错误原因,S.dm " & _
                                        "FROM " & sTempTableName & " LEFT JOIN C_Subject S ON TRIM(" & sTempTableName & "." & DescSubject & ")=TRIM(S.ms)" & _
                                        " WHERE S.dm IS NULL"
                        RepeatedDt = InDBAccess.QueryData(Sqltmp, "").Tables(0)
                        For Each tmpRecord In RepeatedDt.Rows
                            tmpRow = tmpErrTable.NewRow

                            For j As Integer = 0 To ResultSub - 1
                                tmpRow.Item(j) = tmpRecord.Item(j)
                            Next
                            tmpRow.Item(ResultSub) = tmpRecord.Item(ResultSub)
                            tmpErrTable.Rows.Add(tmpRow)
                        Next
                        If RepeatedDt.Rows.Count > 0 Then

                            For Each tmpRecord In RepeatedDt.Rows
                                If InSubjectCode = "" Then
                                    ' Reads the code by its source header name, because
                                    ' SelectTargetCol aliases columns that way. The delete below
                                    ' works by student code, so it removes every staging row of
                                    ' that student, including rows whose subject did match.
                                    InSubjectCode = "'" & Replace(CStr(CommonFunction.CheckNull(tmpRecord.Item(StuCodeField), True, True)), "'", "''") & "'"
                                Else
                                    InSubjectCode = InSubjectCode & ",'" & Replace(CStr(CommonFunction.CheckNull(tmpRecord.Item(StuCodeField), True, True)), "'", "''") & "'"
                                End If
                            Next

                            Sqltmp = "DELETE FROM " & sTempTableName & _
                                                   " WHERE TRIM(" & StuCodeField & ") IN (" & InSubjectCode & ")"
                            InDBAccess.ExeSQL(Sqltmp)
                        End If
                    End If

                    '5) 查询出不存在学籍的情况
                    Dim InStuCode As String = ""
                    ' Step 5 applies to functions other than "学生信息": the code must already exist
                    ' in Student, otherwise the row goes to the error list and all rows with that
                    ' code are deleted.
                    If cFunName <> "学生信息" Then
                        Sqltmp = _
                            "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'不存在学籍' AS 错误原因,S.stu_code " & _
                                        "FROM " & sTempTableName & " LEFT JOIN Student S ON TRIM(" & sTempTableName & "." & StuCodeField & ")=S.stu_code" & _
                                        " WHERE S.stu_code IS NULL"
                        RepeatedDt = InDBAccess.QueryData(Sqltmp, "").Tables(0)
                        For Each tmpRecord In RepeatedDt.Rows
                            tmpRow = tmpErrTable.NewRow

                            For j As Integer = 0 To ResultSub - 1
                                tmpRow.Item(j) = tmpRecord.Item(j)
                            Next
                            tmpRow.Item(ResultSub) = tmpRecord.Item(ResultSub)
                            tmpErrTable.Rows.Add(tmpRow)
                        Next

                        If RepeatedDt.Rows.Count > 0 Then

                            For Each tmpRecord In RepeatedDt.Rows
                                If InStuCode = "" Then
                                    InStuCode = "'" & Replace(CStr(CommonFunction.CheckNull(tmpRecord.Item(StuCodeField), True, True)), "'", "''") & "'"
                                Else
                                    InStuCode = InStuCode & ",'" & Replace(CStr(CommonFunction.CheckNull(tmpRecord.Item(StuCodeField), True, True)), "'", "''") & "'"
                                End If
                            Next

                            Sqltmp = "DELETE FROM " & sTempTableName & _
                                                   " WHERE TRIM(" & StuCodeField & ") IN (" & InStuCode & ")"
                            InDBAccess.ExeSQL(Sqltmp)
                        End If
                    End If
                    ErrTable = tmpErrTable

                    ' Adds a column holding the subject code looked up from the description. pkID
                    ' includes it for tables other than Student.
                    If DescSubject <> "" Then
                        Sqltmp = "ALTER TABLE " & sTempTableName & " ADD MySubject varchar(30)"
                        InDBAccess.ExeSQL(Sqltmp)
                        Sqltmp = "UPDATE " & sTempTableName & " S,C_Subject C SET S.MySubject=C.dm WHERE TRIM(S." & DescSubject & ")=TRIM(C.ms)"
                        InDBAccess.ExeSQL(Sqltmp)
                    End If


                    '6) 查询筛选后的符合条件的数据
                    Sqltmp = _
                        "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'不存在学号' AS 错误原因,'' AS 备注 " & _
                                "FROM " & sTempTableName & _
                                " WHERE " & StuCodeField & " IS NULL OR TRIM(" & StuCodeField & ")=''"
                    If InRepeatedStuCode <> "" Then
                        Sqltmp = Sqltmp & " UNION " & _
                            " SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'学号重复' AS 错误原因,'' AS 备注 " & _
                                    "FROM " & sTempTableName & _
                                    " WHERE TRIM(" & StuCodeField & ") IN (" & InRepeatedStuCode & ")"
                    End If
                    If DescSubject <> "" Then
                        Sqltmp = Sqltmp & " UNION " & _
                            " SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'科目为空' AS 错误原因,'' AS 备注 " & _
                                        "FROM " & sTempTableName & _
                                        " WHERE " & DescSubject & " IS NULL OR TRIM(" & DescSubject & ")=''"
                        If InSubjectCode <> "" Then
                            Sqltmp = Sqltmp & " UNION " & _
                                " SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'科目不存在' AS 错误原因,'' AS 备注 " & _
                                            "FROM " & sTempTableName & _
                                            " WHERE TRIM(" & StuCodeField & ") IN (" & InSubjectCode & ")"
                        End If
                    End If
                    If cFunName <> "学生信息" And InStuCode <> "" Then
                        Sqltmp = Sqltmp & " UNION " & _
                            " SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'不存在学籍' AS 错误原因,'' AS 备注 " & _
                                        "FROM " & sTempTableName & _
                                        " WHERE TRIM(" & StuCodeField & ") IN (" & InStuCode & ")"
                    End If
                    ' UNION also removes rows that are identical across its parts.
                    Sqltmp = "SELECT *  INTO [Sheet1.DBF] IN 'C:\WINDOWS\Temp' 'dBASE IV;'  FROM (" & Sqltmp & ") A1"
                    ErrTable.DataSet.DataSetName = Sqltmp

                    '7)查询将被替代的数据
                    Sqltmp = "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & _
                        ",'" & oprExplain & "' AS 操作说明 FROM " & sTempTableName & "," & DBTableName & " WHERE " & OnCompare
                    ' Rows already present in the target (an inner join on OnCompare). Their note
                    ' says whether they were overwritten, depending on chkReplace.
                    ReplaceTable = InDBAccess.QueryData(Sqltmp, "").Tables(0)

                    ' Same selection as the export statement, carried in the DataSetName like the
                    ' error one.
                    Sqltmp = "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & _
                        ",'" & oprExplain & "'" & _
                        " AS 操作说明 INTO [Sheet1.DBF] IN 'C:\WINDOWS\Temp' 'dBASE IV;'  FROM " & sTempTableName & "," & DBTableName & " WHERE " & OnCompare
                    ReplaceTable.DataSet.DataSetName = Sqltmp

                    '8)查询新插入数据
                    Sqltmp = "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & _
                        ",'新插入数据' AS 操作说明" & _
                        " FROM " & sTempTableName & " LEFT JOIN " & DBTableName & _
                        " ON " & OnCompare & " WHERE " & DBTableName & ".stu_code IS NULL"
                    ' Rows with no target match (LEFT JOIN with target stu_code NULL), i.e. the
                    ' rows that will be inserted.
                    InsertTable = InDBAccess.QueryData(Sqltmp, "").Tables(0)


                    Sqltmp = "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & _
                        ",'新插入数据' AS 操作说明" & _
                        " INTO [Sheet1.DBF] IN 'C:\WINDOWS\Temp' 'dBASE IV;'" & _
                        "  FROM " & sTempTableName & _
                        " LEFT JOIN " & DBTableName & " ON " & OnCompare & _
                        " WHERE " & DBTableName & ".stu_code IS NULL"
                    InsertTable.DataSet.DataSetName = Sqltmp

                Catch ex As Exception
                    Throw New CommonException.UserException("错误：查询操作数据时失败！" & ex.Message)
                End Try

            End If


            ' pkID is the trimmed code, then its characters 2 to 6, then its last two. Example:
            ' "A123456789" gives "A123456789" + "12345" + "89". For tables other than Student with
            ' a subject, MySubject is appended, e.g. "01".
            Dim strPKID As String = "trim(" & sTempTableName & "." & StuCodeField & ")"
            Select Case LCase(DBTableName)
                Case LCase("Student")
                    PkidField = " ( " & strPKID & " + MID(" & strPKID & ",2,5) + RIGHT(" & strPKID & ",2) ) AS pkID "
                Case Else
                    If DescSubject <> "" Then
                        PkidField = " ( " & strPKID & " + MID(" & strPKID & ",2,5) + RIGHT(" & strPKID & ",2) )+MySubject AS pkID "
                    Else
                        PkidField = " ( " & strPKID & " + MID(" & strPKID & ",2,5) + RIGHT(" & strPKID & ",2) ) AS pkID "
                    End If

            End Select
            '获取没有在数据库中存在的数据
            Dim QueryTable As String
            ' Selects staging rows with no target match, with pkID first so the columns line up
            ' with "(pkID" & TargetCol in the INSERT.
            QueryTable = " SELECT " & PkidField & "," & Mid(SourceCol, 2, Len(SourceCol)) & _
                " FROM " & sTempTableName & " LEFT JOIN " & DBTableName & " ON " & OnCompare & _
                                " WHERE " & DBTableName & ".stu_code IS NULL OR TRIM(" & DBTableName & ".stu_code)=''"

            Dim nameStr As String = "U.stu_name AS Excel中姓名"
            ' Without a mapped stu_name, the conflict report gets an empty name column so its
            ' layout stays fixed.
            If SourceCol.IndexOf("stu_name") < 0 Then
                nameStr = "'' AS Excel中姓名"
            End If

            If chkReplace.Checked Then

                ' Before overwriting, this lists new rows whose computed pkID equals that of an
                ' existing target row. If any exist, they replace ErrTable and the preview dialog
                ' opens.
                Sqltmp = _
                    "SELECT S.stu_code AS 数据库中学号,S.stu_name AS 数据库中姓名,U.stu_code AS Excel中学号," & _
                        nameStr & ",'" & "学号有误" & "' AS 错误原因" & _
                        " FROM " & DBTableName & " S,(" & QueryTable & ") U WHERE S.pkID=U.pkID"
                Dim errTableTmp As DataTable
                errTableTmp = InDBAccess.QueryData(Sqltmp, "").Tables(0)
                If errTableTmp.Rows.Count > 0 Then
                    ErrTable = errTableTmp
                    ShowInputData()
                End If

                ' Jet comma-join UPDATE: every target row matching OnCompare gets the trimmed
                ' staging values from UpdateClause.
                Sqltmp = "UPDATE " & DBTableName & "," & sTempTableName & _
                " SET " & Mid(UpdateClause, 2, Len(UpdateClause)) & _
                " WHERE " & OnCompare
                InDBAccess.ExeSQL(Sqltmp)

            End If

            ' Example: INSERT INTO Student (pkID ,stu_code,stu_name) followed by the QueryTable
            ' SELECT.
            Sqltmp = " INSERT INTO " & DBTableName & " (pkID " & TargetCol & ")" & QueryTable

            InDBAccess.ExeSQL(Sqltmp)
            gUserInfo.AppInfo(Me, "替换代码信息……", Nothing)
            ' For Student, reg_code is code characters 2 to 4 and sch_code characters 2 to 6, e.g.
            ' "A123456789" gives "123" and "12345". Descriptions then come from C_Region and
            ' School. These statements touch every Student row, not just imported ones.
            If LCase(DBTableName) = "student" Then
                Sqltmp = "UPDATE Student SET reg_code= MID(stu_code,2,3) "
                InDBAccess.ExeSQL(Sqltmp)

                Sqltmp = "UPDATE Student SET sch_code= MID(stu_code,2,5) "
                InDBAccess.ExeSQL(Sqltmp)

                Sqltmp = "UPDATE Student S,C_Region C SET des_reg_code=C.ms WHERE S.reg_code=C.dm"
                InDBAccess.ExeSQL(Sqltmp)

                Sqltmp = "UPDATE Student S,School C SET des_sch_code=C.sch_name WHERE S.sch_code=C.sch_code"
                InDBAccess.ExeSQL(Sqltmp)
            End If


            ' For each target column listed in the lookup table, this joins the named table on ms
            ' = column value and writes dm into the column named after dropping the first four
            ' characters. Example: "des_subject" sets "subject". Column names therefore need at
            ' least four characters.
            For Each tmpColumn As DataColumn In objSourceMap.Columns
                If CodeDescTable.Columns.Contains(Trim(tmpColumn.ColumnName)) Then
                    Sqltmp = "UPDATE " & DBTableName & _
                        " INNER JOIN " & CommonFunction.CheckNull(CodeDescTable.Rows(0).Item(Trim(tmpColumn.ColumnName)), "字符") & " ON " & DBTableName & "." & Trim(tmpColumn.ColumnName) & " = " & CommonFunction.CheckNull(CodeDescTable.Rows(0).Item(Trim(tmpColumn.ColumnName)), "字符") & ".ms" & _
                         " SET " & DBTableName & "." & Microsoft.VisualBasic.Right(Trim(tmpColumn.ColumnName), Len(Trim(tmpColumn.ColumnName)) - 4) & " = " & CommonFunction.CheckNull(CodeDescTable.Rows(0).Item(Trim(tmpColumn.ColumnName)), "字符") & ".dm"
                    InDBAccess.ExeSQL(Sqltmp)
                End If
            Next
            '对导入表进行特殊处理
            Select Case LCase(DBTableName)
                Case LCase("Student")
                    'update 2005-8-3 3:18:08
                    Dim tmpStatus As String
                    ' Computes the initial process state and derives the suspended state from it
                    ' through gCreateState.
                    tmpStatus = gUserInfo.InitProcessState("0"c)
                    'update End
                    '在这里设置一下流程状态为休学
                    tmpStatus = gUserInfo.gCreateState(tmpStatus, "学生信息", "休学状态")

                    ' Every Student row first gets the initial state. The next statement then
                    ' gives the derived state to rows whose flow type or graduation tag matches
                    ' the listed values; this order makes the second value win.
                    Sqltmp = "UPDATE " & DBTableName & " SET ProcessState='" & gUserInfo.InitProcessState("0"c) & "'"
                    InDBAccess.ExeSQL(Sqltmp)
                    'update 2005-8-13 11:02:49 ------------------
                    Sqltmp = "UPDATE " & DBTableName & " SET ProcessState='" & tmpStatus & "' WHERE des_flow_type IN ('转出','流失','休学','免考') OR des_Graduate_Tag IN ('毕业','结业','合格','不合格')"
                    InDBAccess.ExeSQL(Sqltmp)

                    ' Keeps ExamAcm linked to Student by code, then creates ExamAcm rows for
                    ' students that have none.
                    Sqltmp = "UPDATE ExamAcm E,Student S SET E.pkID=S.pkID WHERE E.stu_code=S.stu_code"
                    InDBAccess.ExeSQL(Sqltmp)
                    Sqltmp = "INSERT INTO ExamAcm (pkID,stu_code,stu_name) SELECT S.pkID,S.stu_code,S.stu_name FROM "
                    Sqltmp = Sqltmp & "Student S LEFT JOIN ExamAcm E ON S.stu_code=E.stu_code WHERE E.stu_code IS NULL"
                    InDBAccess.ExeSQL(Sqltmp)
                ' Links each row to its student: pkIDstudent is Student.pkID, and pkID is that
                ' value plus the subject. Rows with an unknown code stay unlinked and are deleted
                ' at the end.
                Case LCase("ImpExamAcm")
                    'update 2005-8-6 11:46:35
                    Sqltmp = "UPDATE " & DBTableName & " T,Student S SET T.pkIDstudent=S.pkID,T.pkID=S.pkID + T.subject WHERE T.stu_code=S.stu_code"
                    InDBAccess.ExeSQL(Sqltmp)
                    'update End
                Case LCase("SupExamAcm")
                    'update 2005-8-6 11:46:35
                    Sqltmp = "UPDATE " & DBTableName & " T,Student S SET T.pkIDstudent=S.pkID,T.pkID=S.pkID + T.subject WHERE T.stu_code=S.stu_code"
                    InDBAccess.ExeSQL(Sqltmp)
                    'update End
                    'update 2005-8-13 11:03:24
                    Sqltmp = "UPDATE " & DBTableName & " SET ProcessState='" & gUserInfo.InitProcessState("0"c) & "'"
                    ' Resets ProcessState for every row in the table before the exam seats are
                    ' filled in.
                    InDBAccess.ExeSQL(Sqltmp)
                    ' Both variants copy room and seat from StuOrderSub only for rows missing
                    ' them. The makeup variant also requires an empty room and a matching subject.
                    If gUserInfo.IsMakeup Then
                        Sqltmp = "UPDATE " & DBTableName & " T,StuOrderSub S SET T.s_exam_room=S.room_num,T.sit_num=S.sit_num WHERE T.stu_code=S.stu_code AND (T.s_exam_room=''  AND T.subject=S.subject AND (T.s_exam_room='' OR T.s_exam_room IS NULL OR T.sit_num='' OR T.sit_num IS NULL))"
                    Else
                        Sqltmp = "UPDATE " & DBTableName & " T,StuOrderSub S SET T.s_exam_room=S.room_num,T.sit_num=S.sit_num WHERE T.stu_code=S.stu_code AND (T.s_exam_room='' OR T.s_exam_room IS NULL OR T.sit_num='' OR T.sit_num IS NULL)"
                    End If


                    InDBAccess.ExeSQL(Sqltmp)
                ' These tables need no further processing.
                Case LCase("ExamAcm"), LCase("HisExamAcm")
                Case LCase("StuOrderSub")
                    ' Fills the subject description from its code. record_type is then mapped from
                    ' description to code through ExamType, and any value still not '0' or '1', or
                    ' NULL, becomes '0'. This order keeps the mapped codes.
                    Sqltmp = "UPDATE " & DBTableName & " S,C_Subject C SET S.des_subject=C.ms WHERE S.subject=C.dm"
                    InDBAccess.ExeSQL(Sqltmp)

                    Sqltmp = "UPDATE " & DBTableName & " S,ExamType C SET S.record_type=C.dm WHERE trim(S.record_type)=trim(C.ms)"
                    InDBAccess.ExeSQL(Sqltmp)

                    Sqltmp = "UPDATE " & DBTableName & " SET record_type='0' WHERE (trim(record_type)<>'1' AND trim(record_type)<>'0') OR record_type IS NULL"
                    InDBAccess.ExeSQL(Sqltmp)


                    'update 2005-8-6 11:46:35
                    Sqltmp = "UPDATE " & DBTableName & " T,Student S SET T.pkIDstudent=S.pkID,T.pkID=S.pkID + T.subject WHERE T.stu_code=S.stu_code AND (T.pkIDstudent='' OR T.pkIDstudent IS NULL)"
                    InDBAccess.ExeSQL(Sqltmp)


                    'update 2005-8-6 11:46:45
                    Sqltmp = "UPDATE SupExamAcm S,StuOrderSub O SET S.s_exam_room=O.s_room_num WHERE S.pkIDStudent=O.pkIDStudent AND S.subject=O.subject"
                    InDBAccess.ExeSQL(Sqltmp)

                    '替换专项名单处理
                    Sqltmp = "INSERT INTO SupExamAcm(s_exam_room,sit_num,stu_name,stu_code,subject,pkID,pkIDstudent,des_subject,ProcessState)" & _
                            " SELECT O.s_room_num,O.sit_num,O.stu_name,O.stu_code,O.subject,O.pkID,O.pkIDstudent,O.des_subject,'" & gUserInfo.InitProcessState("0"c) & "'" & _
                            " FROM StuOrderSub O LEFT JOIN SupExamAcm S ON S.pkIDStudent=O.pkIDStudent AND S.subject=O.subject" & _
                            " WHERE S.pkID IS NULL"
                    InDBAccess.ExeSQL(Sqltmp)
                    ' Records in system config and in gUserInfo that the exam list exists and that
                    ' checking must be done again.
                    CommonFunction.WriteToSysConfig(gUserInfo, "IsCreatedExamStudentList", "1")
                    '设置用户的状态
                    gUserInfo.IsCreatedExamStudentList = True
                    CommonFunction.WriteToSysConfig(gUserInfo, "IsExamChecked", "0")
                    gUserInfo.IsExamChecked = False
                Case LCase("StuOrderSub_Input")

                    Sqltmp = "UPDATE " & DBTableName & " S,C_Subject C SET S.des_subject=C.ms WHERE S.subject=C.dm"
                    InDBAccess.ExeSQL(Sqltmp)
                    ' Here record_type values other than the two listed descriptions are set to
                    ' '0' before the ExamType mapping, so only those two descriptions get mapped.
                    Sqltmp = "UPDATE " & DBTableName & " SET record_type='0' WHERE trim(record_type)<>'正考' AND trim(record_type)<>'补考'"
                    InDBAccess.ExeSQL(Sqltmp)

                    Sqltmp = "UPDATE " & DBTableName & " S,ExamType C SET S.record_type=C.dm WHERE trim(S.record_type)=trim(C.ms)"
                    InDBAccess.ExeSQL(Sqltmp)

                    Sqltmp = "UPDATE " & DBTableName & " T,Student S SET T.pkIDstudent=S.pkID,T.pkID=S.pkID + T.subject WHERE T.stu_code=S.stu_code"
                    InDBAccess.ExeSQL(Sqltmp)

            End Select
            If UCase(DBTableName) = UCase("StuOrderSub_Input") Then
                ' pkID is recomputed as trimmed code plus subject, replacing the value from the
                ' INSERT and the Student join.
                Sqltmp = "UPDATE StuOrderSub_Input SET pkID = TRIM(Stu_Code) + TRIM(subject)"
                InDBAccess.ExeSQL(Sqltmp)
                Sqltmp = "SELECT COUNT(stu_Code) as Count_Stu FROM StuOrderSub_Input WHERE NOT subject IS NULL"
                'UPDATE 2006-4-29 22
                If CommonFunction.CheckNull(InDBAccess.QueryData(Sqltmp, "").Tables(0).Rows(0).Item(0), False, False) = 0 Then
                    ' Shown when no row has a subject. The data stays imported.
                    MsgBox("导入的考生名单中科目为空或科目不合法,请重新导入")
                End If
            End If

            ' With ShowInput set, the preview dialog reports success itself after it closes.
            If gUserInfo.ShowInput Then
                ShowInputData()
            Else
                gUserInfo.AppInfo(Me, "数据导入成功！", Nothing)

            End If
            ' Removes target rows left without a key, and for the two exam tables rows that were
            ' never linked to a student.
            Sqltmp = "DELETE FROM " & DBTableName & " WHERE pkID IS NULL OR TRIM(pkID)=''"
            InDBAccess.ExeSQL(Sqltmp)
            If UCase(DBTableName) = UCase("SupExamAcm") Or UCase(DBTableName) = UCase("ImpExamAcm") Then
                Sqltmp = "DELETE FROM " & DBTableName & " WHERE pkIDStudent IS NULL OR TRIM(pkIDStudent)=''"
                InDBAccess.ExeSQL(Sqltmp)
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)

        Finally
            ' The staging table is dropped even when the import failed. A failing DROP is ignored
            ' so it can't hide the original error.
            Try
                Sqltmp = "DROP TABLE " & sTempTableName
                InDBAccess.ExeSQL(Sqltmp)
            Catch exx As Exception
            End Try
        End Try
    End Function
    ''' <summary>
    ''' Shows the three preview tables in a maximised modal dialog. A display error is reported as a
    ''' warning, because the data is already imported by then.
    ''' </summary>
    Private Function ShowInputData() As Boolean
        Dim frmShowInput As frmShowInputData
        Try
            frmShowInput = New frmShowInputData(ReplaceTable, InsertTable, ErrTable, cFunName)
            frmShowInput.ShowInTaskbar = False

            frmShowInput.WindowState = FormWindowState.Maximized
            frmShowInput.ShowDialog(Me)
            gUserInfo.AppInfo(Me, "数据导入成功！", Nothing)
        Catch ex As Exception
            gUserInfo.AppInfo(Me, "警告：导入数据成功，但显示导入数据时出错！", Nothing)
            Return False
        End Try
    End Function
    Private Sub butBrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrow.Click
        Try
            ' DBF mode accepts any chosen path and enables OK at once. Excel mode does so only for
            ' a non-empty path after reading the sheet names.
            If radDBF.Checked Then
                OpenFile.Multiselect = False
                If Not InOtherDataBase Then
                    OpenFile.Filter = "DBF 文件|*.dbf"
                Else
                    OpenFile.Filter = "Access 文件|*.mdb"
                End If
                OpenFile.ShowDialog()
                txtPath.Text = OpenFile.FileName

                ' A new file invalidates any mapping built for the previous one.
                FilesTable = New DataTable
                New_Code = False
                btnSure.Enabled = True
            Else
                OpenFile.Multiselect = False
                If Not InOtherDataBase Then
                    OpenFile.Filter = "Excel 文件|*.xls"
                Else
                    OpenFile.Filter = "Access 文件|*.mdb"
                End If
                OpenFile.ShowDialog()
                txtPath.Text = OpenFile.FileName


                If Trim(txtPath.Text) <> "" Then
                    ' Errors from Excel automation here are reported by the Catch block below, and
                    ' the OK button stays as it was.
                    ShowSheetName(Trim(txtPath.Text))

                    FilesTable = New DataTable
                    New_Code = False
                    btnSure.Enabled = True
                End If
            End If
        Catch ex As Exception
            gUserInfo.AppInfo(Me, ex.Message, Nothing)
        End Try
    End Sub

    Private Sub SendFace(ByVal strMessage As String)
        gUserInfo.AppInfo(Me, strMessage, Nothing)

    End Sub
    ''' <summary>
    ''' Shows a column hint for the two score functions. FilePath must be set before any import,
    ''' because CheckFields and StartInput read it.
    ''' </summary>
    Private Sub frmInPutData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If cFunName = "主观成绩信息" Then
            SendFace("导入普通文件须包含学号、科目、分数三列。")
        ElseIf cFunName = "客观题分管理" Then
            SendFace("导入客观题分文件须包含学号、科目、分数三列")
        End If
        FilePath = gUserInfo.AppPath & "\IOFiles.xml"
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSure.Click
        Try
            ' The path is checked here so both import paths fail early with a user message.
            If txtPath.Text = "" Then
                Throw New CommonException.UserException("请先输入您需要导入的文件路径!")
            Else
                If Not File.Exists(txtPath.Text) Then
                    Throw New CommonException.UserException("找不到您指定需要导入文件的路径")
                End If
                If radDBF.Checked Then
                    InputDataDBF()
                Else
                    InputData()
                End If
                ' Reached whenever the import returns normally, including after the user cancels
                ' the mapping. Choosing a file or sheet enables the button again.
                btnSure.Enabled = False
            End If
        Catch ex As CommonException.UserException
            gUserInfo.AppInfo(Me, ex.Message, Nothing)
        Catch ex As Exception
            ' Errors other than UserException land here with a hint about Excel being open or the
            ' file format.
            MsgBox(ex.Message & vbCrLf & vbCrLf & "可能的错误原因有：Excel文件的格式不正确 或 Excel程序正在运行！", MsgBoxStyle.Exclamation, "提示")
        End Try
    End Sub

    ''' <summary>
    ''' A different sheet can have different headers, so the map is cleared.
    ''' </summary>
    Private Sub cboSheetName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectedIndexChanged
        FilesTable = New DataTable
        New_Code = False
        btnSure.Enabled = True
    End Sub
    ''' <summary>
    ''' DBF counterpart of InputData. It uses the dBASE IV driver, limits the file name length and
    ''' copies through InsertDBF. For the "学生信息" function it requires both code and name to be
    ''' mapped. The unit filter, name normalisation and StartInput call work the same way as in
    ''' InputData.
    ''' </summary>
    Private Function InputDataDBF() As Boolean
        Dim FilesCompare As frmFilesCompare
        Dim TotalExamStudents As Integer
        Dim InputErrorStudents As Integer
        Dim conn, ConnStrOther, ConnStrHide As String
        Dim Sqltmp As String
        Dim InputTable As DataTable
        Try
            gUserInfo.AppInfo(Me, "开始导入数据……", Nothing)

            If txtPath.Text = "" Then
                Throw New CommonException.UserException("请先输入您需要导入的文件路径!")
            Else
                If Not File.Exists(txtPath.Text) Then
                    Throw New CommonException.UserException("找不到您指定需要导入文件的路径")
                End If

            End If
            '创建链接字符串
            conn = CreateConnStr(True)
            ConnStr = ""

            ConnStrOther = "dBASE IV;"


            InputTableName = DbfFileName
            ' Twelve characters is an 8-character base name plus ".dbf", e.g. "abcdefgh.dbf".
            If Len(InputTableName) > 12 Then
                Throw New CommonException.UserException("警告：DBF格式的文件名称最长不能超过8位")
            Else
                ' Example: "'C:\data\' 'dBASE IV;'". The folder is the database and [stu.dbf] is
                ' the table.
                ConnStrHide = "'" & conn & "' '" & ConnStrOther & ConnStr & "'"
            End If

            InputTable = InsertDBF(InDBAccess, InputTableName, ConnStrHide)
            '检查表结构是否正确，一致,以及对话框的选择
            If Not InputTable Is Nothing Then

                Input_Stu_Code = ""
                Input_Stu_Name = ""


                CheckFields(InputTable)

                gUserInfo.AppInfo(Me, "数据表对应字段设置……", Nothing)
                FilesCompare = New frmFilesCompare(Me, InputTable, FilesTable)
                FilesCompare.ShowDialog(Me)
                If FilesCompare.blSure = False Then
                    gUserInfo.AppInfo(Me, "提示：用户取消操作", Nothing)
                    Return False
                End If

                If cFunName = "学生信息" Then
                    Input_Stu_Code = Input_Stu_Code.Trim
                    Input_Stu_Name = Input_Stu_Name.Trim

                    ' Unlike the Excel path, a missing name mapping stops the DBF import.
                    If Input_Stu_Code = "" Or Input_Stu_Name = "" Then
                        Throw New Exception("错误：系统出现异常错误，请与系统管理员联系")
                    End If

                    '考生所在机构判断
                    Sqltmp = _
                        " SELECT " & Input_Stu_Code.Trim & " AS 学号 , " & _
                                "'" & "不属于本机构" & "' AS  错误原因 FROM " & _
                                sTempTableName & " WHERE " & _
                                "MID(" & Input_Stu_Code.Trim & ",2," & gUserInfo.UnitCode.Trim.Length & ") <> '" & Replace(gUserInfo.UnitCode.Trim, "'", "''") & "' "

                    'update 2005-8-16 0:58:04
                    ErrTable = InDBAccess.QueryData(Sqltmp, "").Tables(0)

                    InputErrorStudents = ErrTable.Rows.Count
                    'update 2005-8-17 2:33:21 添加检查 Begin
                    Sqltmp = " SELECT COUNT(" & Input_Stu_Code.Trim & ") FROM " & sTempTableName
                    TotalExamStudents = CommonFunction.CheckNull(InDBAccess.QueryData(Sqltmp, "").Tables(0).Rows(0).Item(0), False, False)
                    If InputErrorStudents >= 1 Then
                        MsgBox("共有" & TotalExamStudents & "条数据，其中有" & InputErrorStudents & "条学生记录不属于当前机构，这些学生不做导入处理", MsgBoxStyle.Information, "提示")
                        Sqltmp = " DELETE FROM " & sTempTableName & " WHERE  " & _
                                 "MID(" & Input_Stu_Code.Trim & ",2," & gUserInfo.UnitCode.Trim.Length & ") <> '" & Replace(gUserInfo.UnitCode.Trim, "'", "''") & "' "
                        InDBAccess.ExeSQL(Sqltmp)
                    End If

                    If Not Input_Stu_Name.Trim = "" Then
                        Sqltmp = "UPDATE " & sTempTableName & " SET " & Input_Stu_Name.Trim & " = TRIM(" & Input_Stu_Name & ") "
                        InDBAccess.ExeSQL(Sqltmp)
                        Sqltmp = "UPDATE " & sTempTableName & " SET " & Input_Stu_Name & _
                            " = TRIM(LEFT(" & Input_Stu_Name & ",2)) + " & _
                            "TRIM(RIGHT(" & Input_Stu_Name & ",LEN(" & Input_Stu_Name & ")-2)) " & _
                            " WHERE LEN(" & Input_Stu_Name & ")>=2 "
                        InDBAccess.ExeSQL(Sqltmp)
                        Sqltmp = "UPDATE " & sTempTableName & " SET " & Input_Stu_Name & _
                            " = TRIM(LEFT(" & Input_Stu_Name & ",LEN(" & Input_Stu_Name & ")-2)) + " & _
                            "TRIM(RIGHT(" & Input_Stu_Name & ",2)) " & _
                            " WHERE LEN(" & Input_Stu_Name & ")>=2 "
                        InDBAccess.ExeSQL(Sqltmp)

                        Sqltmp = " UPDATE " & sTempTableName & " SET " & Input_Stu_Name.Trim & _
                            " = LEFT(" & Input_Stu_Name & ",1) + '  '" & _
                            "+ RIGHT(" & Input_Stu_Name & ",1) " & _
                            " WHERE LEN(" & Input_Stu_Name & ") = 2 "
                        InDBAccess.ExeSQL(Sqltmp)
                    End If
                End If

                StartInput(InputTableName, ConnStrHide)
            Else
                Return False
            End If

            Return True
        Catch ex As CommonException.UserException
            Throw
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same steps as CheckTableExist, but the table is the bare file name without "$", and the
    ''' driver's error text is passed on as a UserException.
    ''' </summary>
    Private Function InsertDBF(ByVal InDBAccess As DBAccess, ByVal TableName As String, ByVal INstrConn As String) As DataTable
        Dim Str As String
        Try
            sTempTableName = "TempImport_" & gUserInfo.UserCode

            'Check 是否存在
            Try
                InDBAccess.ExeSQL("DROP TABLE " & sTempTableName)
            Catch ex As Exception

            End Try

            '创建数据集
            gUserInfo.AppInfo(Me, "检查数据表并构造数据集……", Nothing)
            Try
                Str = " SELECT * INTO " & sTempTableName & " FROM [" & Trim(TableName) & "]  IN " & INstrConn
                InDBAccess.ExeSQL(Str)
            Catch ex As Exception
                Throw New CommonException.UserException(ex.Message)
            End Try
            Str = "SELECT TOP 1 * FROM " & sTempTableName
            Return InDBAccess.QueryData(Str, "").Tables(0)
        Catch ex As CommonException.UserException
            Throw
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function


    Private Sub radExcel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExcel.CheckedChanged
        ' Sheet selection matters only for Excel sources, so the combo is enabled in Excel mode
        ' and disabled in DBF mode.
        cboSheetName.Enabled = True
    End Sub

    Private Sub radDBF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDBF.CheckedChanged
        cboSheetName.Enabled = False
    End Sub
End Class
