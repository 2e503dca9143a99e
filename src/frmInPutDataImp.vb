Imports TorriZa.BasicClass2
Imports TorriZa.BasicClass2.Common.CommonException
Imports TorriZa.BasicClass2.Common
Imports TorriZa.PlugIn.UserBase
Imports System.Data.OleDb
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel


Public Class frmInPutDataImp

    ''' <summary>
    ''' Target database connection that receives the temporary import table and the final rows;
    ''' stays Nothing if the first parameterised constructor was given no connection.
    ''' </summary>
    Private InDBAccess As Common.DBAccess
    Private ConnStr As String
    Private ioAccess As New OLEDB_IOAccess
    Private DBTableName As String
    ''' <summary>
    ''' Holds the dBASE file name cut from the chosen path by CreateConnStr(True); InputDataDBF uses
    ''' it as the source table name.
    ''' </summary>
    Private path(2) As String
    Private tmpTableName As String = ""
    ''' <summary>
    ''' Field mapping: each column is a target field and row 0 holds the source column name mapped
    ''' to it. It is loaded from IOFiles.xml unless New_Code is True.
    ''' </summary>
    Public FilesTable As DataTable
    ''' <summary>
    ''' When False, CheckFields and StartInput reload the mapping from the XML file. Browsing for a
    ''' file or changing the sheet resets it to False.
    ''' </summary>
    Public New_Code As Boolean = False
    ''' <summary>
    ''' Set only by the two-argument constructor. Both browse filters then switch to .mdb files, and
    ''' InputData passes a bare quoted path instead of an Excel connection clause.
    ''' </summary>
    Private InOtherDataBase As Boolean = False
    Private InputTableName As String = ""
    Private FilePath As String
    ''' <summary>
    ''' Per-user staging table name, "TempImport_" plus the user code, so concurrent users do not
    ''' share a staging table. It is dropped before each copy and again when StartInput ends.
    ''' </summary>
    Private sTempTableName As String
    ''' <summary>
    ''' Preview results handed to frmShowInputData: rows that matched existing records, rows that
    ''' will be inserted, and rows rejected before import.
    ''' </summary>
    Private ReplaceTable As DataTable
    Private InsertTable As DataTable
    Private ErrTable As DataTable
    Private blFirstLoad As Boolean = True
    Private DbfFileName As String = ""

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#Region "==="
    ''' <summary>
    ''' Stores the user info and function name in modPublic before anything else, because the Catch
    ''' reports through modPublic.gUserInfo. A missing connection is reported there instead of
    ''' thrown to the caller.
    ''' </summary>
    Public Sub New(ByVal InputDBAccess As Common.DBAccess, ByVal DataBaseTableName As String, ByVal lvUserInfo As UserInfo, ByVal lvFunName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            modPublic.gUserInfo = lvUserInfo
            If InputDBAccess Is Nothing Then
                Throw New System.Exception("系统在初始化时出现异常,请于管理员联系!!")
            Else
                InDBAccess = InputDBAccess
                DBTableName = DataBaseTableName
                modPublic.cFunName = lvFunName
            End If
        Catch ex As Exception
            modPublic.gUserInfo.AppInfo(modPublic.gUserInfo.ParentForm, ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Other-database mode: the target connection comes from the user info, and DBTableName is left
    ''' unset by this constructor.
    ''' </summary>
    Public Sub New(ByVal lvUserInfo As UserInfo, ByVal lvFunName As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            modPublic.gUserInfo = lvUserInfo
            InOtherDataBase = True
            InDBAccess = lvUserInfo.DBAccess
            modPublic.cFunName = lvFunName
        Catch ex As Exception
            modPublic.gUserInfo.AppInfo(modPublic.gUserInfo.ParentForm, ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' For DBF sources, splits the path into folder and file name. For "C:\data\score.dbf" the last
    ''' separator is at zero-based index 7, so Mid takes 9 characters from position 9 ("score.dbf"
    ''' into DbfFileName) and Left returns "C:\data\". Otherwise the path is returned unchanged.
    ''' </summary>
    Private Function CreateConnStr(Optional ByVal blDBF As Boolean = False) As String
        Try
            Dim strPath As String
            strPath = txtPath.Text

            If blDBF Then
                Dim iSetpos As Integer = 0
                iSetpos = strPath.LastIndexOf(IO.Path.DirectorySeparatorChar)
                ' Without any separator iSetpos is -1, so the whole path becomes the file name and
                ' the returned folder is empty.
                DbfFileName = Mid(strPath, iSetpos + 2, Len(strPath) - iSetpos - 1)
                Return Strings.Left(strPath, iSetpos + 1)
            Else
                Return strPath
            End If
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    '获取Excel文件中所有Sheet名称函数
    Private Sub ShowSheetName(ByVal sPath As String)

        ' Excel is started through COM automation; the Finally block quits it even when opening or
        ' saving fails.
        Dim app As New Excel.Application
        Try
            app.Workbooks.Open(sPath)

            cboSheetName.Items.Clear()

            ' Excel worksheet collections are 1-based, so the loop runs from 1 to Count inclusive.
            For i As Integer = 1 To app.Worksheets.Count

                Dim sheet As Excel.Worksheet = app.Worksheets(i)
                cboSheetName.Items.Add(sheet.Name)

            Next
            If cboSheetName.Items.Count > 0 Then cboSheetName.SelectedIndex = 0
            '整理文件sheet中单元格内的符号
            Dim objExcelAccess As New Common.ExcelAccess
            ' Rewrites the selected sheet's cell contents through ExcelAccess. Because the
            ' workbook is saved below, the source file on disk is modified.
            objExcelAccess.RemoveSpace(app.Workbooks.Item(1).Sheets, cboSheetName.Text.Trim)

            ' Resets the file's attributes to Normal so a read-only source file can still be
            ' saved.
            System.IO.File.SetAttributes(txtPath.Text.Trim, IO.FileAttributes.Normal)

            app.Workbooks.Item(1).Save()
            app.Workbooks.Close()
        Finally
            app.Quit()
        End Try

    End Sub

    ''' <summary>
    ''' Excel/Access import flow: copy the sheet into the staging table, let the user confirm the
    ''' field mapping, apply student-specific filtering and name clean-up, then hand over to
    ''' StartInput.
    ''' </summary>
    Private Function InputData() As Boolean

        Dim strSql As String

        '准备Excel导入数据
        Try
            modPublic.gUserInfo.AppInfo(Me, "开始导入数据……", Nothing)
            Dim ExcelPath As String = CreateConnStr(False)
            ConnStr = ""
            Dim ExcelStr As String
            If Not InOtherDataBase Then
                ExcelStr = "EXCEL 8.0;"
                InputTableName = Me.cboSheetName.Text
                ' Builds the external-database part of a Jet IN clause, for example 'C:\a.xls'
                ' 'EXCEL 8.0;'. ConnStr was just cleared, so it adds nothing.
                ExcelStr = "'" & ExcelPath & "' '" & ExcelStr & ConnStr & "'"
            Else
                ' In other-database mode InputTableName is not taken from the sheet combo, so it
                ' keeps whatever value it already had.
                ExcelStr = "'" & ExcelPath & "'"
            End If

            Dim objSourceTable As DataTable = CheckTableExist(InDBAccess, InputTableName, ExcelStr)
            If objSourceTable Is Nothing Then Exit Function

            ' Cleared before the mapping dialog so the student check below can tell whether the
            ' key columns were chosen.
            modPublic.Input_Stu_Code = ""
            modPublic.Input_Stu_Name = ""
            CheckFields(objSourceTable)

            modPublic.gUserInfo.AppInfo(Me, "数据表对应字段设置……", Nothing)
            ' Modal mapping dialog; blSure False means the user cancelled, and the function then
            ' exits without importing. The staging table is left in place until the next import
            ' drops it.
            Dim objCompareForm As New frmFilesCompare(Me, objSourceTable, Me.FilesTable)
            objCompareForm.ShowDialog(Me)
            If objCompareForm.blSure = False Then
                modPublic.gUserInfo.AppInfo(Me, "提示：用户取消操作", Nothing)
                Exit Function
            End If
            ' Only the student-information function checks unit ownership and normalises names.
            If modPublic.cFunName = "学生信息" Then
                modPublic.Input_Stu_Code = modPublic.Input_Stu_Code.Trim
                modPublic.Input_Stu_Name = modPublic.Input_Stu_Name.Trim
                If modPublic.Input_Stu_Code = "" Or modPublic.Input_Stu_Name = "" Then Throw New System.Exception("错误：系统出现异常错误，请与系统管理员联系")


                ' Lists staging rows whose code, from position 2 for the length of UnitCode,
                ' differs from UnitCode. With UnitCode "0101", the code "X0101023" gives MID =
                ' "0101" and is kept.
                strSql = " SELECT " & modPublic.Input_Stu_Code.Trim & " AS 学号 , '不属于本机构' AS  错误原因 FROM " & Me.sTempTableName & " WHERE MID(" & modPublic.Input_Stu_Code.Trim & ",2," & modPublic.gUserInfo.UnitCode.Trim.Length & ") <> '" & Replace(modPublic.gUserInfo.UnitCode.Trim, "'", "''") & "' "
                Me.ErrTable = Me.InDBAccess.QueryData(strSql, "").Tables(0)
                Dim iErrCount As Integer = Me.ErrTable.Rows.Count

                strSql = " SELECT COUNT(" & modPublic.Input_Stu_Code.Trim & ") FROM " & Me.sTempTableName
                ' The total count is used only in the message shown to the user.
                Dim iTotalCount As Integer = CommonFunction.CheckNull(Me.InDBAccess.QueryData(strSql, "").Tables(0).Rows(0).Item(0), False, False)

                If iErrCount >= 1 Then
                    MsgBox("共有" & iTotalCount & "条数据，其中有" & iErrCount & "条学生记录不属于当前机构，这些学生不做导入处理", MsgBoxStyle.Information, "提示")
                    ' Deletes the same rows that were listed, so those rows never reach
                    ' StartInput; ErrTable still lists them for the preview.
                    strSql = " DELETE FROM " & Me.sTempTableName & " WHERE  MID(" & modPublic.Input_Stu_Code.Trim & ",2," & modPublic.gUserInfo.UnitCode.Trim.Length & ") <> '" & Replace(modPublic.gUserInfo.UnitCode.Trim, "'", "''") & "' "
                    Me.InDBAccess.ExeSQL(strSql)
                End If

                strSql = "UPDATE " & Me.sTempTableName & " SET " & modPublic.Input_Stu_Name.Trim & " = TRIM(" & modPublic.Input_Stu_Name & ") "
                Me.InDBAccess.ExeSQL(strSql)

                ' Trims spaces inside the first two characters and around the remainder. "A B"
                ' becomes TRIM("A ") + TRIM("B") = "AB".
                strSql = "UPDATE " & Me.sTempTableName & " SET " & modPublic.Input_Stu_Name & " = TRIM(LEFT(" & modPublic.Input_Stu_Name & ",2)) + TRIM(RIGHT(" & modPublic.Input_Stu_Name & ",LEN(" & modPublic.Input_Stu_Name & ")-2)) " & " WHERE LEN(" & modPublic.Input_Stu_Name & ")>=2 "
                Me.InDBAccess.ExeSQL(strSql)
                ' Same clean-up from the end: the last two characters and the rest are trimmed
                ' separately. A two-character name has an empty left part and is unchanged.
                strSql = "UPDATE " & Me.sTempTableName & " SET " & modPublic.Input_Stu_Name & " = TRIM(LEFT(" & modPublic.Input_Stu_Name & ",LEN(" & modPublic.Input_Stu_Name & ")-2)) + TRIM(RIGHT(" & modPublic.Input_Stu_Name & ",2)) " & " WHERE LEN(" & modPublic.Input_Stu_Name & ")>=2 "
                Me.InDBAccess.ExeSQL(strSql)

                ' Two-character names are padded to the first character, two spaces, then the
                ' last: "AB" becomes "A  B". This runs last, so the two updates above do not strip
                ' the padding.
                strSql = " UPDATE " & Me.sTempTableName & " SET " & modPublic.Input_Stu_Name.Trim & " = LEFT(" & modPublic.Input_Stu_Name & ",1) + '  '+ RIGHT(" & modPublic.Input_Stu_Name & ",1) " & " WHERE LEN(" & modPublic.Input_Stu_Name & ") = 2 "
                Me.InDBAccess.ExeSQL(strSql)
            End If
            Call StartInput(Me.InputTableName, ExcelStr)
            Return True
        Catch ex As UserException
            ' UserException is rethrown as is, so btnSure_Click shows it in the status area
            ' instead of a message box.
            Throw
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Copies the Excel sheet into the per-user staging table and adds a subject column. It returns
    ''' a one-row table that the mapping dialog uses only for its column schema.
    ''' </summary>
    Private Function CheckTableExist(ByVal InDBAccess As Common.DBAccess, ByVal TableName As String, ByVal INstrConn As String) As DataTable
        Try
            sTempTableName = "TempImport_" & modPublic.gUserInfo.UserCode

            Try
                ' Drops any staging table left from an earlier run; a failure, such as the table
                ' not existing, is ignored.
                InDBAccess.ExeSQL("DROP TABLE " & sTempTableName)
            Catch ex As Exception
            End Try

            Dim strSql As String
            modPublic.gUserInfo.AppInfo(Me, "检查数据表并构造数据集……", Nothing)

            Try
                ' Jet addresses a worksheet as [SheetName$]; SELECT INTO creates the staging table
                ' with the sheet's columns.
                strSql = " SELECT * INTO " & sTempTableName & " FROM [" & Trim(TableName) & "$]  IN " & INstrConn
                InDBAccess.ExeSQL(strSql)

                strSql = "ALTER TABLE " & sTempTableName & " ADD 科目 char(30)"
                Me.InDBAccess.ExeSQL(strSql)

                ' Every staging row gets the subject's display text (the ms value bound to
                ' cboSubject), not its code.
                strSql = "UPDATE " & Me.sTempTableName & " SET 科目='" & Replace(Me.cboSubject.Text, "'", "''") & "'"
                Me.InDBAccess.ExeSQL(strSql)

            Catch ex As Exception
                ' Any failure in the copy, the ALTER or the UPDATE is reported as an unknown sheet
                ' name.
                Throw New UserException("表名称[" & TableName & "]不存在,请重新输入Excel工作区名称")
            End Try

            strSql = "SELECT TOP 1 * FROM " & sTempTableName

            Return Me.InDBAccess.QueryData(strSql, "").Tables(0)
        Catch ex As UserException
            Throw
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns False as soon as a target field's mapped source column is missing from the source
    ''' table, and True when every mapped column exists.
    ''' </summary>
    Private Function CheckFields(ByVal SourceTable As DataTable) As Boolean
        Dim dsFields As New DataSet
        modPublic.gUserInfo.AppInfo(Me, "检查数据表字段对应是否一致……", Nothing)
        Try
            If Me.New_Code = False Then
                ' Reads the table named after DBTableName from IOFiles.xml, so that table must
                ' exist in the file.
                dsFields.ReadXml(Me.FilePath)
                Me.FilesTable = dsFields.Tables(Me.DBTableName)
            End If

            For Each objColumn As DataColumn In Me.FilesTable.Columns
                If Not SourceTable.Columns.Contains(CommonFunction.CheckNull(Me.FilesTable.Rows(0).Item(objColumn), "字符")) Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            Throw New System.Exception("错误：系统出现异常错误，请与系统管理员联系" & vbCrLf & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds column lists from the mapping, optionally collects preview tables, updates and
    ''' inserts into DBTableName, translates description columns to codes, links rows to Student,
    ''' and always drops the staging table in Finally.
    ''' </summary>
    Private Function StartInput(ByVal SourceTableName As String, ByVal strInConn As String)

        Dim dsFields As New DataSet
        ' TargetCol and SourceCol start as Nothing; concatenating Nothing in VB yields "", so the
        ' lists build normally.
        Dim SourceCol, TargetCol, SelectTargetCol, StuCodeField, OnCompare, PkidField, TmpPkID As String
        Dim strSql As String
        Dim objColumn As DataColumn

        StuCodeField = ""

        Dim objSourceMap As DataTable
        Dim updateClause_fm As String
        updateClause_fm = ""
        OnCompare = ""
        SelectTargetCol = ""

        Try
            dsFields.ReadXml(Me.FilePath)


            If Me.New_Code = False Then
                objSourceMap = dsFields.Tables(Me.DBTableName)
            Else
                objSourceMap = FilesTable
            End If

            ' Code-description table: each column names a target field, and row 0 holds the lookup
            ' table used to turn its description into a code.
            Dim CodeDescTable As DataTable = dsFields.Tables("代码描述对照")
            For Each objColumn In objSourceMap.Columns
                ' Unmapped targets (empty value) and a mapping to PKID are skipped. Each list
                ' entry starts with a comma, which Mid(x, 2, ...) strips later.
                If CommonFunction.CheckNull(objSourceMap.Rows(0).Item(objColumn), "字符") <> "" And UCase(CommonFunction.CheckNull(objSourceMap.Rows(0).Item(objColumn), "字符")) <> "PKID" Then
                    updateClause_fm = updateClause_fm & "," & Me.DBTableName & "." & objColumn.ColumnName & "=TRIM(" & Me.sTempTableName & "." & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(objColumn), "字符") & ")"
                    TargetCol = TargetCol & "," & objColumn.ColumnName
                    ' Staging values are trimmed and aliased to target names for the INSERT, while
                    ' the preview list keeps the source names.
                    SourceCol = SourceCol & ",trim(" & Me.sTempTableName & "." & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(objColumn), "字符") & ") AS " & objColumn.ColumnName
                    SelectTargetCol = SelectTargetCol & ",trim(" & Me.sTempTableName & "." & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(objColumn), "字符") & ") AS " & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(objColumn), "字符")
                    If LCase(objColumn.ColumnName) = "stu_code" Then
                        ' The join condition starts from stu_code, so stu_code must be mapped and
                        ' must be met before des_subject in the column order; otherwise OnCompare
                        ' would begin with " AND".
                        OnCompare = Me.DBTableName & "." & objColumn.ColumnName & "=" & Me.sTempTableName & "." & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(objColumn), "字符")

                        ' Widens the student-code column to Char(30), so codes read from the file
                        ' as numbers become text and can be compared with stu_code; a failed ALTER
                        ' is ignored.
                        strSql = "ALTER TABLE " & sTempTableName & " ALTER COLUMN " & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(objColumn), "字符") & " Char(30) "
                        Try
                            InDBAccess.ExeSQL(strSql)
                        Catch
                        End Try

                        StuCodeField = CommonFunction.CheckNull(objSourceMap.Rows(0).Item(objColumn), "字符")
                    End If
                    If LCase(objColumn.ColumnName) = "des_subject" Then
                        OnCompare = OnCompare & " AND " & Me.DBTableName & "." & objColumn.ColumnName & "=" & Me.sTempTableName & "." & CommonFunction.CheckNull(objSourceMap.Rows(0).Item(objColumn), "字符")
                    End If
                End If
            Next
            modPublic.gUserInfo.AppInfo(Me, "导入基本选定信息……", Nothing)
            If modPublic.gUserInfo.ShowInput Then
                Dim ShowTitle As String
                If Me.chkReplace.Checked Then
                    ShowTitle = "已覆盖数据"
                Else
                    ShowTitle = "未覆盖数据"
                End If
                Try '创建操作信息集数据
                    ' Rows with a null or blank student code are collected as errors and then
                    ' deleted so they are neither updated nor inserted.
                    strSql = "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'不存在学号' AS 错误原因 FROM " & sTempTableName & " WHERE " & StuCodeField & " IS NULL OR TRIM(" & StuCodeField & ")=''"
                    Dim objErrTable As DataTable = Me.InDBAccess.QueryData(strSql, "").Tables(0)
                    If objErrTable.Rows.Count > 0 Then
                        strSql = "DELETE FROM " & sTempTableName & " WHERE " & StuCodeField & " IS NULL OR TRIM(" & StuCodeField & ")=''"
                        Me.InDBAccess.ExeSQL(strSql)
                        Me.ErrTable = objErrTable
                    Else
                        ' With no blank codes, the empty result replaces ErrTable, except for
                        ' student information, where the unit-check rows from InputData are kept.
                        If modPublic.cFunName <> "学生信息" Then Me.ErrTable = objErrTable
                    End If

                    ' Rows that already exist in the target by code (and subject, if mapped); the
                    ' label says whether they will be overwritten.
                    strSql = "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'" & ShowTitle & "' AS 操作说明 FROM " & sTempTableName & "," & Me.DBTableName & " WHERE " & OnCompare
                    Me.ReplaceTable = Me.InDBAccess.QueryData(strSql, "").Tables(0)

                    ' The LEFT JOIN keeps staging rows with no match, so these are the rows the
                    ' INSERT below will add.
                    strSql = "SELECT " & Mid(SelectTargetCol, 2, Len(SelectTargetCol)) & ",'新插入数据' AS 操作说明 FROM " & Me.sTempTableName & " LEFT JOIN " & Me.DBTableName & " ON " & OnCompare & " WHERE " & Me.DBTableName & ".stu_code IS NULL"
                    Me.InsertTable = Me.InDBAccess.QueryData(strSql, "").Tables(0)
                Catch ex As Exception
                    Throw New UserException("错误：查询操作数据时失败！" & ex.Message)
                End Try

            End If

            Dim SourceInsertSQL As String
            TmpPkID = "trim(" & Me.sTempTableName & "." & StuCodeField & ")"
            ' Provisional key made from the trimmed code, its characters 2 to 6, its last 4
            ' characters and the raw code. For "12345678" it is "12345678" + "23456" + "5678" +
            ' "12345678".
            PkidField = " ( " & TmpPkID & " + MID(" & TmpPkID & ",2,5) + RIGHT(" & TmpPkID & ",4)+" & StuCodeField & " ) AS pkID "

            ' Inserts only staging rows with no matching target row, so existing rows are never
            ' duplicated whether or not overwrite is checked.
            SourceInsertSQL = " SELECT " & PkidField & "," & Mid(SourceCol, 2, Len(SourceCol)) & " FROM " & Me.sTempTableName & " LEFT JOIN " & Me.DBTableName & " ON " & OnCompare & " WHERE " & Me.DBTableName & ".stu_code IS NULL OR TRIM(" & Me.DBTableName & ".stu_code)=''"

            '更新操作
            If Me.chkReplace.Checked Then
                ' Jet multi-table UPDATE joined through the WHERE clause; it overwrites every
                ' mapped column of matching rows with the trimmed staging value.
                strSql = "UPDATE " & Me.DBTableName & "," & Me.sTempTableName & " SET " & Mid(updateClause_fm, 2, Len(updateClause_fm)) & " WHERE " & OnCompare

                Me.InDBAccess.ExeSQL(strSql)
            End If

            '插入操作
            strSql = "INSERT INTO " & Me.DBTableName & " (pkID " & TargetCol & ")" & SourceInsertSQL
            Me.InDBAccess.ExeSQL(strSql)

            modPublic.gUserInfo.AppInfo(Me, "替换代码信息……", Nothing)
            ' For a mapped column listed in the code table, rows are joined to the lookup table on
            ' its ms column, and dm is written into the column named without the first four
            ' characters. For "des_subject" (11 characters) the right 7 give "subject".
            For Each objColumn In objSourceMap.Columns
                If CodeDescTable.Columns.Contains(Trim(objColumn.ColumnName)) Then
                    strSql = "UPDATE " & Me.DBTableName & " INNER JOIN " & CommonFunction.CheckNull(CodeDescTable.Rows(0).Item(Trim(objColumn.ColumnName)), "字符") & " ON " & Me.DBTableName & "." & Trim(objColumn.ColumnName) & " = " & CommonFunction.CheckNull(CodeDescTable.Rows(0).Item(Trim(objColumn.ColumnName)), "字符") & ".ms" & " SET " & Me.DBTableName & "." & Microsoft.VisualBasic.Right(Trim(objColumn.ColumnName), Len(Trim(objColumn.ColumnName)) - 4) & " = " & CommonFunction.CheckNull(CodeDescTable.Rows(0).Item(Trim(objColumn.ColumnName)), "字符") & ".dm"
                    Me.InDBAccess.ExeSQL(strSql)
                End If
            Next


            ' Rows whose code exists in Student take the student's name and key, and their pkID is
            ' rebuilt as the student key plus subject, replacing the provisional key.
            strSql = "UPDATE " & Me.DBTableName & " T,Student S SET T.stu_name=S.stu_name,T.pkIDstudent=S.pkID,T.pkID=S.pkID + T.subject WHERE T.stu_code=S.stu_code"
            Me.InDBAccess.ExeSQL(strSql)

            ' The preview dialog runs before the deletes below, so it shows the tables gathered
            ' earlier.
            If modPublic.gUserInfo.ShowInput Then
                Call ShowInputData()
            Else
                modPublic.gUserInfo.AppInfo(Me, "数据导入成功！", Nothing)
            End If

            ' These deletes cover the whole target table, not just this import's rows. Rows that
            ' never matched Student keep an empty pkIDStudent unless it was mapped, and are
            ' removed here.
            strSql = "DELETE FROM " & Me.DBTableName & " WHERE pkID IS NULL OR TRIM(pkID)=''"
            Me.InDBAccess.ExeSQL(strSql)
            strSql = "DELETE FROM " & Me.DBTableName & " WHERE pkIDStudent IS NULL OR TRIM(pkIDStudent)=''"
            Me.InDBAccess.ExeSQL(strSql)

        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        Finally
            Try
                ' The staging table is dropped on both success and failure; an error while
                ' dropping is ignored.
                strSql = "DROP TABLE " & Me.sTempTableName
                Me.InDBAccess.ExeSQL(strSql)
            Catch ex As Exception
            End Try
        End Try
    End Function

    Private Function ShowInputData() As Boolean
        Try
            ' Modal, maximised and hidden from the taskbar. A failure here only produces a
            ' warning, because the data has already been written.
            Dim objInfoForm As New frmShowInputData(Me.ReplaceTable, Me.InsertTable, Me.ErrTable, modPublic.cFunName)
            objInfoForm.ShowInTaskbar = False
            objInfoForm.WindowState = FormWindowState.Maximized
            objInfoForm.ShowDialog(Me)

            modPublic.gUserInfo.AppInfo(Me, "数据导入成功！", Nothing)
        Catch ex As Exception
            modPublic.gUserInfo.AppInfo(Me, "警告：导入数据成功，但显示导入数据时出错！", Nothing)
            Return False
        End Try
    End Function

    Private Sub butBrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrow.Click
        Try

            ' In other-database mode both radio choices browse for .mdb files.
            If radDBF.Checked Then
                Me.OpenFile.Multiselect = False
                If Not Me.InOtherDataBase Then Me.OpenFile.Filter = "DBF 文件|*.dbf" Else Me.OpenFile.Filter = "Access 文件|*.mdb"
                Me.OpenFile.ShowDialog()

                ' The selected path is copied even if the dialog was cancelled; btnSure_Click then
                ' rejects the empty path.
                Me.txtPath.Text = OpenFile.FileName
                ' A new file discards any mapping built earlier, so the next import reloads it
                ' from IOFiles.xml.
                Me.FilesTable = New DataTable
                Me.New_Code = False
                btnSure.Enabled = True
            Else
                Me.OpenFile.Multiselect = False
                If Not Me.InOtherDataBase Then Me.OpenFile.Filter = "Excel 文件|*.xls" Else Me.OpenFile.Filter = "Access 文件|*.mdb"
                Me.OpenFile.ShowDialog()
                Me.txtPath.Text = OpenFile.FileName
                ' Sheet names are loaded only when a file was chosen; loading them opens and
                ' resaves the workbook.
                If Trim(Me.txtPath.Text) <> "" Then
                    ShowSheetName(Trim(Me.txtPath.Text))
                    Me.FilesTable = New DataTable
                    Me.New_Code = False
                    btnSure.Enabled = True
                End If
            End If
        Catch ex As Exception
            modPublic.gUserInfo.AppInfo(Me, ex.Message, Nothing)
        End Try
    End Sub

    Private Sub SendFace(ByVal strMessage As String)
        modPublic.gUserInfo.AppInfo(Me, strMessage, Nothing)
    End Sub

    Private Sub frmInPutDataImp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SendFace("导入客观题分文件须包含学号、分数两列")
        ' Mapping file shared by CheckFields and StartInput; it must hold the table named by
        ' DBTableName and the code-description table.
        Me.FilePath = modPublic.gUserInfo.AppPath & "\" & "IOFiles.xml"

        ' Subjects for the current exam: dm is the code used as the value, and ms is the
        ' description shown and written into the staging table.
        Dim strSql As String = "SELECT subject AS dm,des_subject AS ms FROM ExamSub WHERE hk_id='" & Replace(modPublic.gUserInfo.ExamID, "'", "''") & "'"

        With cboSubject
            .DataSource = Me.InDBAccess.QueryData(strSql, "").Tables(0)
            .ValueMember = "dm"
            .DisplayMember = "ms"
        End With
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        '取消操作
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the path and subject, then dispatches on the format radio button. The button is
    ''' disabled after a successful run, so a repeat import needs a new browse or sheet change.
    ''' </summary>
    Private Sub btnSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSure.Click
        Try
            '开始操作
            If txtPath.Text = "" Then Throw New UserException("请先输入您需要导入的文件路径!")
            If Not File.Exists(txtPath.Text) Then Throw New UserException("找不到您指定需要导入文件的路径")
            If Trim(cboSubject.Text) = "" Then Throw New UserException("警告：请选择对应的科目")

            If radDBF.Checked Then
                Call InputDataDBF()
            Else
                Call InputData()
            End If
            btnSure.Enabled = False

        Catch ex As UserException
            modPublic.gUserInfo.AppInfo(Me, ex.Message, Nothing)
        Catch ex As Exception
            ' Any error other than UserException is shown in a message box that suggests a bad
            ' Excel format or Excel still running.
            MsgBox(ex.Message & vbCrLf & vbCrLf & "可能的错误原因有：Excel文件的格式不正确 或 Excel程序正在运行！", MsgBoxStyle.Exclamation, "提示")
        End Try
    End Sub

    Private Sub cboSheetName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSheetName.SelectedIndexChanged
        ' Changing the sheet discards the current mapping and re-enables import, just as browsing
        ' for a new file does.
        Me.FilesTable = New DataTable
        Me.New_Code = False
        btnSure.Enabled = True
    End Sub
#End Region
#Region "=="
    ''' <summary>
    ''' dBASE version of InputData: the file's folder is the Jet database and the file name is the
    ''' table. After the copy, the mapping, unit check, name clean-up and StartInput steps match the
    ''' Excel path.
    ''' </summary>
    Private Function InputDataDBF() As Boolean

        Dim strSql As String

        Try
            modPublic.gUserInfo.AppInfo(Me, "开始导入数据……", Nothing)
            If txtPath.Text = "" Then Throw New UserException("请先输入您需要导入的文件路径!")
            If Not File.Exists(txtPath.Text) Then Throw New UserException("找不到您指定需要导入文件的路径")

            Dim dbfPath As String = CreateConnStr(True)
            ConnStr = ""
            Dim dbfConnStr As String
            dbfConnStr = "dBASE IV;"
            InputTableName = Me.DbfFileName
            ' The limit of 12 covers an 8-character name plus ".dbf"; "scores12.dbf" is exactly 12
            ' and is accepted.
            If Len(InputTableName) > 12 Then Throw New UserException("警告：DBF格式的文件名称最长不能超过8位")
            ' Produces an IN clause such as 'C:\data\' 'dBASE IV;'. This path does not depend on
            ' InOtherDataBase.
            dbfConnStr = "'" & dbfPath & "' '" & dbfConnStr & ConnStr & "'"

            Dim objSourceTable As DataTable = InsertDBF(InDBAccess, InputTableName, dbfConnStr)
            If objSourceTable Is Nothing Then Exit Function

            modPublic.Input_Stu_Code = ""
            modPublic.Input_Stu_Name = ""
            CheckFields(objSourceTable)

            modPublic.gUserInfo.AppInfo(Me, "数据表对应字段设置……", Nothing)
            Dim objCompareForm As New frmFilesCompare(Me, objSourceTable, Me.FilesTable)
            objCompareForm.ShowDialog(Me)
            If objCompareForm.blSure = False Then
                modPublic.gUserInfo.AppInfo(Me, "提示：用户取消操作", Nothing)
                Exit Function
            End If
            If modPublic.cFunName = "学生信息" Then
                modPublic.Input_Stu_Code = modPublic.Input_Stu_Code.Trim
                modPublic.Input_Stu_Name = modPublic.Input_Stu_Name.Trim
                If modPublic.Input_Stu_Code = "" Or modPublic.Input_Stu_Name = "" Then Throw New System.Exception("错误：系统出现异常错误，请与系统管理员联系")


                strSql = " SELECT " & modPublic.Input_Stu_Code.Trim & " AS 学号 , '不属于本机构' AS  错误原因 FROM " & Me.sTempTableName & " WHERE MID(" & modPublic.Input_Stu_Code.Trim & ",2," & modPublic.gUserInfo.UnitCode.Trim.Length & ") <> '" & Replace(modPublic.gUserInfo.UnitCode.Trim, "'", "''") & "' "
                Me.ErrTable = Me.InDBAccess.QueryData(strSql, "").Tables(0)
                Dim iErrCount As Integer = Me.ErrTable.Rows.Count

                strSql = " SELECT COUNT(" & modPublic.Input_Stu_Code.Trim & ") FROM " & Me.sTempTableName
                Dim iTotalCount As Integer = CommonFunction.CheckNull(Me.InDBAccess.QueryData(strSql, "").Tables(0).Rows(0).Item(0), False, False)

                If iErrCount >= 1 Then
                    MsgBox("共有" & iTotalCount & "条数据，其中有" & iErrCount & "条学生记录不属于当前机构，这些学生不做导入处理", MsgBoxStyle.Information, "提示")
                    strSql = " DELETE FROM " & Me.sTempTableName & " WHERE  MID(" & modPublic.Input_Stu_Code.Trim & ",2," & modPublic.gUserInfo.UnitCode.Trim.Length & ") <> '" & Replace(modPublic.gUserInfo.UnitCode.Trim, "'", "''") & "' "
                    Me.InDBAccess.ExeSQL(strSql)
                End If

                strSql = "UPDATE " & Me.sTempTableName & " SET " & modPublic.Input_Stu_Name.Trim & " = TRIM(" & modPublic.Input_Stu_Name & ") "
                Me.InDBAccess.ExeSQL(strSql)

                strSql = "UPDATE " & Me.sTempTableName & " SET " & modPublic.Input_Stu_Name & " = TRIM(LEFT(" & modPublic.Input_Stu_Name & ",2)) + TRIM(RIGHT(" & modPublic.Input_Stu_Name & ",LEN(" & modPublic.Input_Stu_Name & ")-2)) " & " WHERE LEN(" & modPublic.Input_Stu_Name & ")>=2 "
                Me.InDBAccess.ExeSQL(strSql)
                strSql = "UPDATE " & Me.sTempTableName & " SET " & modPublic.Input_Stu_Name & " = TRIM(LEFT(" & modPublic.Input_Stu_Name & ",LEN(" & modPublic.Input_Stu_Name & ")-2)) + TRIM(RIGHT(" & modPublic.Input_Stu_Name & ",2)) " & " WHERE LEN(" & modPublic.Input_Stu_Name & ")>=2 "
                Me.InDBAccess.ExeSQL(strSql)

                strSql = " UPDATE " & Me.sTempTableName & " SET " & modPublic.Input_Stu_Name.Trim & " = LEFT(" & modPublic.Input_Stu_Name & ",1) + '  '+ RIGHT(" & modPublic.Input_Stu_Name & ",1) " & " WHERE LEN(" & modPublic.Input_Stu_Name & ") = 2 "
                Me.InDBAccess.ExeSQL(strSql)
            End If
            Call StartInput(Me.InputTableName, dbfConnStr)
            Return True
        Catch ex As UserException
            Throw
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Same staging steps as CheckTableExist, but the dBASE table is named by the bare file name
    ''' without "$", and any failure passes on the driver's own message.
    ''' </summary>
    Private Function InsertDBF(ByVal InDBAccess As Common.DBAccess, ByVal TableName As String, ByVal INstrConn As String) As DataTable
        Try
            sTempTableName = "TempImport_" & modPublic.gUserInfo.UserCode

            Try
                InDBAccess.ExeSQL("DROP TABLE " & sTempTableName)
            Catch ex As Exception
            End Try

            Dim strSql As String
            modPublic.gUserInfo.AppInfo(Me, "检查数据表并构造数据集……", Nothing)

            Try
                strSql = " SELECT * INTO " & sTempTableName & " FROM [" & Trim(TableName) & "]  IN " & INstrConn
                InDBAccess.ExeSQL(strSql)

                strSql = "ALTER TABLE " & sTempTableName & " ADD 科目 char(30)"
                Me.InDBAccess.ExeSQL(strSql)

                strSql = "UPDATE " & Me.sTempTableName & " SET 科目='" & Replace(Me.cboSubject.Text, "'", "''") & "'"
                Me.InDBAccess.ExeSQL(strSql)

            Catch ex As Exception
                Throw New UserException(ex.Message)
            End Try

            strSql = "SELECT TOP 1 * FROM " & sTempTableName

            Return Me.InDBAccess.QueryData(strSql, "").Tables(0)
        Catch ex As UserException
            Throw
        Catch ex As Exception
            Throw New System.Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sheet selection applies only to Excel sources, so it is enabled here and disabled when DBF
    ''' is chosen.
    ''' </summary>
    Private Sub radExcel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radExcel.CheckedChanged
        cboSheetName.Enabled = True
    End Sub

    Private Sub radDBF_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles radDBF.CheckedChanged
        cboSheetName.Enabled = False
    End Sub
#End Region
End Class
