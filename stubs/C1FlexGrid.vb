' Stand-in for ComponentOne's C1FlexGrid: a grid whose model (row 0 the fixed header row, column 0 the fixed
' row-header column) is its own, bound rows reading and writing their DataRow, shown in a hosted DataGridView.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Namespace C1.Win.C1FlexGrid
    ''' <summary>
    ''' Each enum here holds only the members listed, while the library's enums have more, such as
    ''' AutoSearchEnum.None.
    ''' </summary>
    Public Enum AutoSearchEnum
        FromTop
        FromCursor
    End Enum

    Public Enum SelectionModeEnum
        Row
    End Enum

    Public Enum AllowSortingEnum
        None
    End Enum

    ' The designer's style definitions, kept as given.
    Public Class CellStyleCollection
        ''' <summary>
        ''' The definition string is only kept here; nothing parses it or styles any cell, whereas
        ''' C1FlexGrid builds its cell styles from it.
        ''' </summary>
        Private ReadOnly definition As String

        Public Sub New(ByVal definition As String)
            Me.definition = definition
        End Sub
    End Class

    Public Class C1FlexGrid
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly View As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
        Private _allowEditing As Boolean = True
        Private _columnInfo As String
        Private _dataSource As Object
        Private current As Integer = -1
        Private syncing As Boolean
        Friend DefaultWidth As Integer = 75

        Public Sub New()
            Rows = New RowCollection(Me)
            Cols = New ColumnCollection(Me)
            Controls.Add(View)
            ' Mono's combo cell would otherwise create the form's BindingContext on its first edit, which ends that edit.
            View.BindingContext = New BindingContext()
            Cols.SetCount(1)
            Rows.Count = 1
            AddHandler View.CurrentCellChanged, Sub() If View.CurrentCell IsNot Nothing Then current = View.CurrentCell.RowIndex + 1
            AddHandler View.CurrentCellDirtyStateChanged, Sub() If View.IsCurrentCellDirty Then View.CommitEdit(DataGridViewDataErrorContexts.Commit)
            AddHandler View.CellValueChanged, AddressOf ViewCellValueChanged
            AddHandler View.DataError, Sub(s, e) e.ThrowException = False
            AddHandler View.MouseDown, Sub(s, e) OnMouseDown(e)
        End Sub

        Public ReadOnly Property Rows As RowCollection
        Public ReadOnly Property Cols As ColumnCollection

        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(ByVal value As Boolean)
                _allowEditing = value
                View.ReadOnly = Not value
                For c As Integer = 0 To Cols.Count - 1
                    Cols(c).Apply()
                Next
            End Set
        End Property

        ''' <summary>
        ''' AllowSorting, AutoSearch, ExtendLastCol and SelectionMode are only stored here and
        ''' change nothing in the view. In C1FlexGrid they control sorting, searching by typing,
        ''' stretching the last column to the grid's width, and whole-row selection.
        ''' </summary>
        Public Property AllowSorting As AllowSortingEnum
        Public Property AutoSearch As AutoSearchEnum
        Public Property ExtendLastCol As Boolean
        Public Property SelectionMode As SelectionModeEnum
        Public Property Styles As CellStyleCollection

        ' "count,…,default width,Columns:0{Width:48;}…": the column count, the default width and each listed width.
        Public Property ColumnInfo As String
            Get
                Return _columnInfo
            End Get
            Set(ByVal value As String)
                _columnInfo = value
                ' Only the column count, the sixth field (the default width) and the Width entries
                ' are read here. The string's other fields and any per-column settings besides
                ' Width are ignored, though C1FlexGrid applies them.
                Dim parts() As String = value.Split(","c)
                If parts.Length > 5 Then DefaultWidth = CInt(parts(5))
                Cols.SetCount(CInt(parts(0)))
                For Each m As Match In Regex.Matches(value, "(\d+)\{Width:(\d+);")
                    Cols(CInt(m.Groups(1).Value)).Width = CInt(m.Groups(2).Value)
                Next
            End Set
        End Property

        ' The current row (the view's, or as set), kept within the data rows; -1 when there are none.
        Public Property Row As Integer
            Get
                If Rows.Count <= 1 Then Return -1
                Return Math.Min(Math.Max(current, 1), Rows.Count - 1)
            End Get
            Set(ByVal value As Integer)
                current = value
                If value < 1 OrElse value >= Rows.Count Then Exit Property
                For Each cell As DataGridViewCell In View.Rows(value - 1).Cells
                    If cell.Visible Then View.CurrentCell = cell : Exit For
                Next
            End Set
        End Property

        ' A DataTable or DataView: one column per table column (named by it), one row per table row.
        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(ByVal value As Object)
                _dataSource = value
                Dim dv As DataView = TryCast(value, DataView)
                Dim table As DataTable = If(dv IsNot Nothing, dv.Table, TryCast(value, DataTable))
                If table Is Nothing Then Exit Property
                Rows.Count = 1
                Cols.SetCount(1)
                Cols.SetCount(table.Columns.Count + 1)
                For c As Integer = 1 To table.Columns.Count
                    Cols(c).Name = table.Columns(c - 1).ColumnName
                    SetData(0, c, table.Columns(c - 1).ColumnName)
                Next
                If dv IsNot Nothing Then
                    For Each item As DataRowView In dv
                        Rows.Add(item.Row)
                    Next
                Else
                    For Each dataRow As DataRow In table.Rows
                        If dataRow.RowState <> DataRowState.Deleted Then Rows.Add(dataRow)
                    Next
                End If
                current = 1
            End Set
        End Property

        Public Function GetData(ByVal row As Integer, ByVal col As Integer) As Object
            Dim value As Object = Rows(row).GetCell(col)
            If row >= 1 AndAlso Cols(col).DataType Is GetType(Boolean) Then
                Return value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso CBool(value)
            End If
            Return value
        End Function

        Public Sub SetData(ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
            Rows(row).SetCell(col, value)
            ShowCell(row, col)
        End Sub

        ' Appends a row, its tab-separated values filling the cells from column 0.
        Public Sub AddItem(ByVal item As String)
            Dim r As Integer = Rows.Add().Index
            Dim values() As String = item.Split(ControlChars.Tab)
            For c As Integer = 0 To Math.Min(values.Length, Cols.Count) - 1
                SetData(r, c, values(c))
            Next
        End Sub

        Friend Sub ShowCell(ByVal row As Integer, ByVal col As Integer)
            syncing = True
            If row = 0 Then
                View.Columns(col).HeaderText = Convert.ToString(GetData(0, col))
            Else
                View.Rows(row - 1).Cells(col).Value = GetData(row, col)
            End If
            syncing = False
        End Sub

        Friend Function ColIndex(ByVal name As String) As Integer
            For c As Integer = 0 To Cols.Count - 1
                If Cols(c).Name = name OrElse Convert.ToString(GetData(0, c)) = name Then Return c
            Next
            Throw New ArgumentException("No column named " & name)
        End Function

        ' A user's edit in the view goes to the model.
        Private Sub ViewCellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If syncing OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            Rows(e.RowIndex + 1).SetCell(e.ColumnIndex, View.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class Row
        Friend ReadOnly Grid As C1FlexGrid
        Friend ReadOnly Bound As DataRow
        Friend ReadOnly Cells As New Dictionary(Of Integer, Object)

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal bound As DataRow)
            Me.Grid = grid
            Me.Bound = bound
        End Sub

        Friend ReadOnly Property Index As Integer
            Get
                Return Grid.Rows.IndexOf(Me)
            End Get
        End Property

        Default Public Property Item(ByVal col As Integer) As Object
            Get
                Return Grid.GetData(Index, col)
            End Get
            Set(ByVal value As Object)
                Grid.SetData(Index, col, value)
            End Set
        End Property

        Default Public Property Item(ByVal colName As String) As Object
            Get
                Return Grid.GetData(Index, Grid.ColIndex(colName))
            End Get
            Set(ByVal value As Object)
                Grid.SetData(Index, Grid.ColIndex(colName), value)
            End Set
        End Property

        ' Column c (c >= 1) of a bound row is column c - 1 of its DataRow; other cells are the grid's own.
        Friend Function GetCell(ByVal col As Integer) As Object
            If Bound IsNot Nothing AndAlso col >= 1 AndAlso col <= Bound.Table.Columns.Count Then Return Bound(col - 1)
            Dim value As Object = Nothing
            Cells.TryGetValue(col, value)
            Return value
        End Function

        Friend Sub SetCell(ByVal col As Integer, ByVal value As Object)
            If Bound IsNot Nothing AndAlso col >= 1 AndAlso col <= Bound.Table.Columns.Count Then
                Bound(col - 1) = If(value, DBNull.Value)
            Else
                Cells(col) = value
            End If
        End Sub
    End Class

    Public Class RowCollection
        Implements IEnumerable(Of Row)

        Private ReadOnly grid As C1FlexGrid
        Private ReadOnly list As New List(Of Row)
        Private _minSize As Integer

        Friend Sub New(ByVal grid As C1FlexGrid)
            Me.grid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return list(index)
            End Get
        End Property

        ' Counts the header row; setting it adds blank rows or drops rows from the end (their DataRows stay).
        Public Property Count As Integer
            Get
                Return list.Count
            End Get
            Set(ByVal value As Integer)
                Do While list.Count < value
                    Add()
                Loop
                Do While list.Count > Math.Max(value, 1)
                    Drop(list.Count - 1)
                Loop
            End Set
        End Property

        Public Property MinSize As Integer
            Get
                Return _minSize
            End Get
            Set(ByVal value As Integer)
                ' Only the view's row template gets the height, so it sets the starting height of
                ' rows added later rather than a lower bound. Rows already shown keep their
                ' height, unlike C1FlexGrid, which applies MinSize as a minimum to every row.
                _minSize = value
                grid.View.RowTemplate.Height = value
            End Set
        End Property

        Public Function Add() As Row
            Return Add(Nothing)
        End Function

        Friend Function Add(ByVal bound As DataRow) As Row
            Dim row As New Row(grid, bound)
            list.Add(row)
            If list.Count > 1 Then
                grid.View.Rows.Add()
                For c As Integer = 0 To grid.Cols.Count - 1
                    grid.ShowCell(list.Count - 1, c)
                Next
            End If
            Return row
        End Function

        ' Removes a row; a bound row's DataRow leaves its table too.
        Public Sub Remove(ByVal index As Integer)
            Dim row As Row = list(index)
            If row.Bound IsNot Nothing Then row.Bound.Table.Rows.Remove(row.Bound)
            Drop(index)
        End Sub

        Private Sub Drop(ByVal index As Integer)
            list.RemoveAt(index)
            grid.View.Rows.RemoveAt(index - 1)
        End Sub

        Public Sub RemoveRange(ByVal index As Integer, ByVal count As Integer)
            For i As Integer = 1 To count
                Remove(index)
            Next
        End Sub

        Friend Function IndexOf(ByVal row As Row) As Integer
            Return list.IndexOf(row)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of Row) Implements IEnumerable(Of Row).GetEnumerator
            Return list.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Column
        Private ReadOnly grid As C1FlexGrid
        Friend ViewColumn As DataGridViewColumn
        Private _width As Integer
        Private _visible As Boolean = True
        Private _allowEditing As Boolean = True
        Private _dataType As Type
        Private _comboList As String = ""

        Friend Sub New(ByVal grid As C1FlexGrid, ByVal width As Integer)
            Me.grid = grid
            _width = width
        End Sub

        Public Property Name As String = ""

        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(ByVal value As Integer)
                _width = value
                Apply()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                Apply()
            End Set
        End Property

        Public Property AllowEditing As Boolean
            Get
                Return _allowEditing
            End Get
            Set(ByVal value As Boolean)
                _allowEditing = value
                Apply()
            End Set
        End Property

        ' GetType(Boolean) shows a check box per row.
        Public Property DataType As Type
            Get
                Return _dataType
            End Get
            Set(ByVal value As Type)
                _dataType = value
                grid.Cols.Rebuild(Me)
            End Set
        End Property

        ' "|a|b": the cell is chosen from a drop-down of those names.
        Public Property ComboList As String
            Get
                Return _comboList
            End Get
            Set(ByVal value As String)
                _comboList = If(value, "")
                grid.Cols.Rebuild(Me)
            End Set
        End Property

        Friend Function MakeViewColumn() As DataGridViewColumn
            Dim result As DataGridViewColumn
            If _dataType Is GetType(Boolean) Then
                result = New DataGridViewCheckBoxColumn
            ElseIf _comboList <> "" Then
                Dim combo As New DataGridViewComboBoxColumn
                ' Splitting "|a|b" also gives an empty first item, which the drop-down offers, and
                ' text typed outside the list is never kept. In C1FlexGrid, a leading "|" instead
                ' lets the user type values that are not in the list.
                For Each name As String In _comboList.Split("|"c)
                    If Not combo.Items.Contains(name) Then combo.Items.Add(name)
                Next
                result = combo
            Else
                result = New DataGridViewTextBoxColumn
            End If
            result.SortMode = DataGridViewColumnSortMode.NotSortable
            Return result
        End Function

        ' Column 0 is fixed and never edited.
        Friend Sub Apply()
            ViewColumn.Width = Math.Max(_width, ViewColumn.MinimumWidth)
            ViewColumn.Visible = _visible
            ViewColumn.ReadOnly = ViewColumn.Index = 0 OrElse Not grid.AllowEditing OrElse Not _allowEditing
        End Sub
    End Class

    Public Class ColumnCollection
        Private ReadOnly grid As C1FlexGrid
        Private ReadOnly list As New List(Of Column)

        Friend Sub New(ByVal grid As C1FlexGrid)
            Me.grid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return list(index)
            End Get
        End Property

        ''' <summary>
        ''' Count is read-only here, whereas C1FlexGrid lets Cols.Count be set to add or drop
        ''' columns.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Friend Sub SetCount(ByVal value As Integer)
            Do While list.Count < value
                Dim col As New Column(grid, grid.DefaultWidth)
                col.ViewColumn = col.MakeViewColumn()
                list.Add(col)
                grid.View.Columns.Add(col.ViewColumn)
                col.Apply()
                For r As Integer = 0 To grid.Rows.Count - 1
                    grid.ShowCell(r, list.Count - 1)
                Next
            Loop
            Do While list.Count > value
                list.RemoveAt(list.Count - 1)
                grid.View.Columns.RemoveAt(list.Count)
            Loop
        End Sub

        ' Replaces the column's view column after a change of its kind, and shows its cells again.
        Friend Sub Rebuild(ByVal col As Column)
            Dim c As Integer = list.IndexOf(col)
            grid.View.Columns.RemoveAt(c)
            col.ViewColumn = col.MakeViewColumn()
            grid.View.Columns.Insert(c, col.ViewColumn)
            col.Apply()
            For r As Integer = 0 To grid.Rows.Count - 1
                grid.ShowCell(r, c)
            Next
        End Sub
    End Class
End Namespace
