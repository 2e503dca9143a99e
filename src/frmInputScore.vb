' Imports exam scores from dBASE (.DBF) files in a chosen folder into the score column of
' SupExamAcm. The user picks or types a folder, ShowFiles lists its .DBF files in the grid with a
' checkbox column, and butSure_Click gathers the checked names into FileArrayList before calling
' IOScore. For each file, IOScore copies the rows into a per-user temporary table, can zero-pad
' the KAOCHANG values, and then updates the SupExamAcm rows that match. Files whose update reports
' no rows are collected in ErrArrayList and listed by ShowErr in the same grid. cDBAccess is only
' assigned in the Load handler, so it must run before any import.
Option Explicit On
Imports TorriZa.BasicClass2
Imports TorriZa.BasicClass2.Common

Public Class frmInputScore

    ''' <summary>
    ''' Names checked in the grid; butSure_Click clears and refills this list on each confirm, and
    ''' IOScore reads it.
    ''' </summary>
    Dim FileArrayList As New ArrayList
    ''' <summary>
    ''' Files whose score update reported zero or fewer rows; IOScore clears it at the start of each
    ''' run.
    ''' </summary>
    Dim ErrArrayList As New ArrayList
    ''' <summary>
    ''' Win32 call that writes the short (8.3) form of a path into the caller's buffer and returns
    ''' its length; IOScore uses it so that the folder and file name placed in the query are in
    ''' short form.
    ''' </summary>
    Declare Function GetShortPathName _
    Lib "kernel32.dll" Alias "GetShortPathNameA" _
    (ByVal lpszLongPath As String, _
    ByVal lpszShortPath As String, _
    ByVal cchBuffer As Integer) As Integer
    Private cDBAccess As DBAccess
    Private ReplaceTable As System.Data.DataTable    '导入后替换数据的部分
    Private InsertTable As System.Data.DataTable    '导入后插入数据的部分
    Private ErrTable As System.Data.DataTable    '导入不成功的数据

    Public Sub New()
        MyBase.New()

        '该调用是 Windows Form 设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The value stored in gUserInfo is used by SendFace, the Load handler and IOScore; the
    ''' parameterless constructor leaves it unset.
    ''' </summary>
    Public Sub New(ByRef lvUserInfo As PlugIn.UserBase.UserInfo)
        Me.New()
        gUserInfo = lvUserInfo
    End Sub

    ''' <summary>
    ''' Deletes from index 1 each time so that header row 0 is kept.
    ''' </summary>
    Private Sub fgQueryRemove()
        Do While Me.fgQuery.Rows.Count > 1
            Me.fgQuery.Rows.Remove(1)
        Loop
    End Sub

    Private Sub ShowFiles()
        Try
            If Not System.IO.Directory.Exists(txtPath.Text) Then
                Throw (New Exception("系统找不到你指定的文件夹！"))
            End If
            Me.fgQuery.Rows.RemoveRange(1, Me.fgQuery.Rows.Count - 1)
            fgQueryRemove()

            Dim FileList As String() = System.IO.Directory.GetFiles(Me.txtPath.Text, "*.DBF")
            Dim Str As String
            Dim c As Integer
            For c = 0 To FileList.Length - 1
                Str = FileList(c)
                Str = System.IO.Path.GetFileName(Str)
                If Not Trim(Str) = "" Then
                    With Me.fgQuery.Rows.Add
                        .Item(2) = Trim(Str)
                    End With
                End If
            Next
            ' Column 1 is typed Boolean so it holds the check state that butSure_Click compares to
            ' True, and column 2 is locked so file names cannot be edited.
            Me.fgQuery.Cols(1).DataType = GetType(Boolean)
            Me.fgQuery.Rows(0).Item(1) = "选择"
            Me.fgQuery.Rows(0).Item(2) = "可以导入的文件"
            Me.fgQuery.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
            Me.fgQuery.AllowEditing = True
            Me.fgQuery.Cols(2).AllowEditing = False
            Common.CommonFunction.FillGridData(Me.fgQuery, True, True)
            Me.fgQuery.Cols(1).Visible = True
            Me.butSure.Enabled = True
            SendFace("就绪")

        Catch ex As Exception
            ' Only the message is carried over; the click handlers show it through SendFace.
            Throw (New Exception(ex.Message))
        End Try
    End Sub

    Private Sub ShowErr(ByVal ErrArrayList As ArrayList)
        Try
            Dim Str As String
            fgQueryRemove()
            Me.butSure.Enabled = False
            For Each Str In ErrArrayList
                ' A row is added even for a blank entry; only its text is left unset.
                With Me.fgQuery.Rows.Add
                    If Not Trim(Str) = "" Then
                        .Item(2) = Trim(Str)
                    End If
                End With
            Next
            Me.fgQuery.Cols(1).DataType = GetType(Boolean)
            Me.fgQuery.Rows(0).Item(1) = "选择"
            Me.fgQuery.Rows(0).Item(2) = "没有导入的文件"
            Me.fgQuery.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
            Common.CommonFunction.FillGridData(Me.fgQuery, True, True)
            ' With the checkbox column hidden and butSure disabled, failed files cannot be retried
            ' from this list; calling ShowFiles again re-enables the button.
            Me.fgQuery.Cols(1).Visible = False
            SendFace("以下是没有被成功导入的文件，请检查！")

        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Sub

    Private Sub SendFace(ByVal strMessage As String)
        gUserInfo.AppInfo(Me, strMessage)
    End Sub

    Private Sub IOScore()
        Try
            ' The buffer has 256 characters; GetShortPathName returns the length it wrote, Left
            ' keeps that many characters, and any null characters are then removed.
            Dim BufferString As String = Space(256)
            Dim i As Integer
            Dim Str As String
            Dim ShortPath As String
            Dim FolderPath As String
            Dim TempTableName As String
            butSure.Enabled = False
            ErrArrayList.Clear()
            gUserInfo.AppInfo(Me, "正在导入，请稍候...")
            FolderPath = Trim(txtPath.Text)
            Dim FileName As String
            For Each FileName In FileArrayList
                Str = FolderPath & "\" & FileName
                i = GetShortPathName(Str, BufferString, Len(BufferString))
                ShortPath = Microsoft.VisualBasic.Left(BufferString, i)
                ShortPath = Replace(ShortPath, vbNullChar, "").Trim
                FileName = System.IO.Path.GetFileName(ShortPath)
                ' FolderPath now holds the short folder and is reused as the folder for the next
                ' file.
                FolderPath = System.IO.Path.GetDirectoryName(ShortPath)
                ' One table per user, for example UserCode " 007 " gives SupExamAcm_Input_007; if
                ' the DROP fails, for example because the table does not exist yet, the error is
                ' ignored.
                TempTableName = "SupExamAcm_Input_" & gUserInfo.UserCode.Trim
                Try
                    Str = "DROP TABLE " & TempTableName
                    cDBAccess.ExeSQL(Str)
                Catch ex As Exception
                End Try
                ' Reads the DBF through an external dBASE IV source; single quotes in the folder
                ' are doubled, so a folder named O'Neil becomes O''Neil.
                Str = "SELECT * INTO " & TempTableName & " FROM [" & FileName & "] IN  '" & Replace(FolderPath, "'", "''") & "' 'dBASE IV;'"
                cDBAccess.ExeSQL(Str)
                ' When chkCheck is cleared, KAOCHANG becomes char(10) and gets a leading '0'
                ' unless it already starts with one: '12' becomes '012', while '012' stays as it
                ' is.
                If Not chkCheck.Checked Then
                    Str = "alter table " & TempTableName & " alter column KAOCHANG char(10)"
                    cDBAccess.ExeSQL(Str)
                    Str = "UPDATE " & TempTableName & " SET KAOCHANG='0'+KAOCHANG WHERE LEFT(KAOCHANG,1)<>'0'"
                    cDBAccess.ExeSQL(Str)
                End If
                ' A row matches when its room equals KAOCHANG as a string, its seat number as an
                ' integer equals the trimmed ZUOWEI, and its subject equals the trimmed KEMU.
                Str = "UPDATE SupExamAcm," & TempTableName & " SET SupExamAcm.score = " & TempTableName & ".FENSHU " _
                                            & " WHERE SupExamAcm.s_exam_room = CSTR(" & TempTableName & ".KAOCHANG) AND" _
                                            & " CINT(SupExamAcm.sit_num) = TRIM(" & TempTableName & ".ZUOWEI) AND" _
                                            & " SupExamAcm.des_subject = TRIM(" & TempTableName & ".KEMU)"
                If cDBAccess.ExeSQL(Str, True) <= 0 Then
                    ' FileName holds the short name at this point, so the error list shows short
                    ' names.
                    ErrArrayList.Add(FileName)
                End If
            Next
            ' Results are reported only after the loop; an exception thrown for one file stops the
            ' remaining files and is passed to the caller.
            If ErrArrayList.Count > 0 Then
                ShowErr(ErrArrayList)
            Else
                gUserInfo.AppInfo(Me, "导入成功！")
            End If
        Catch ex As Exception
            Throw (New Exception(ex.Message))
        End Try
    End Sub

    Private Sub butShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butShow.Click
        Try
            ShowFiles()

        Catch ex As Exception
            SendFace(ex.Message)
        End Try
    End Sub

    Private Sub butBrow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butBrow.Click
        Try
            Me.FolderBrowser.Description = "选择成绩文件所在的文件夹"
            Me.FolderBrowser.ShowNewFolderButton = False
            ' The dialog result is not checked; if the selected path does not exist, ShowFiles
            ' throws and the message appears in the status area.
            Me.FolderBrowser.ShowDialog()
            txtPath.Text = Me.FolderBrowser.SelectedPath

            ShowFiles()

        Catch ex As Exception
            SendFace(ex.Message)
        End Try
    End Sub

    Private Sub butSure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSure.Click
        Try
            FileArrayList.Clear()
            Dim i As Integer
            Dim Str As String
            ' Starts at 1 to skip the header row.
            For i = 1 To Me.fgQuery.Rows.Count - 1
                If Me.fgQuery.Rows(i).Item(1) = True Then
                    Str = Me.fgQuery.Rows(i).Item(2)
                    If Not Trim(Str) = "" Then
                        FileArrayList.Add(Str)
                    End If
                End If
            Next
            IOScore()

        Catch ex As Exception
            SendFace(ex.Message)
        End Try
    End Sub

    Private Sub frmInputScore_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SendFace("导入登分程序生成文件")
        cDBAccess = gUserInfo.DBAccess
    End Sub

    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens frmShowInputData modally with the three tables and cFunName, then returns False if
    ''' showing it fails.
    ''' </summary>
    Private Function ShowInputData() As Boolean
        Try
            Dim Frm As New frmShowInputData(ReplaceTable, InsertTable, ErrTable, cFunName)
            Frm.ShowInTaskbar = False
            Frm.WindowState = FormWindowState.Maximized
            Frm.ShowDialog(Me)

            gUserInfo.AppInfo(Me, "数据导入成功！")

        Catch ex As Exception
            gUserInfo.AppInfo(Me, "警告：导入数据成功，但显示导入数据时出错！")
            Return False
        End Try
    End Function

End Class
