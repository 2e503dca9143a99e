' Stand-in for Excel automation (Microsoft.Office.Interop.Excel): opens, lists and saves the sheets of an
' .xls workbook through NPOI, with the members the plug-in's sheet chooser calls.
Imports NPOI.HSSF.UserModel

Namespace Microsoft.Office.Interop.Excel
    ''' <summary>
    ''' Keeps workbooks opened through NPOI in a list; 1-based Excel indexes are shifted to NPOI's
    ''' 0-based ones, and Save rewrites the file they came from.
    ''' </summary>
    Public Class Application
        Public ReadOnly Workbooks As New Workbooks

        ' The sheets of the first open workbook.
        Public ReadOnly Property Worksheets As Sheets
            Get
                ' Excel's Worksheets reads the active workbook, but this stub always reads the
                ' first one opened.
                Return Workbooks(1).Sheets
            End Get
        End Property

        Public Sub Quit()
            Workbooks.Close()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Private ReadOnly Books As New List(Of Workbook)

        Public Function Open(ByVal path As String) As Workbook
            Using stream As New FileStream(path, FileMode.Open, FileAccess.Read)
                Books.Add(New Workbook(path, New HSSFWorkbook(stream)))
            End Using
            Return Books(Books.Count - 1)
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As Workbook
            Get
                Return Books(index - 1)
            End Get
        End Property

        Public Sub Close()
            Books.Clear()
        End Sub
    End Class

    Public Class Workbook
        Private ReadOnly Path As String
        Private ReadOnly Book As HSSFWorkbook
        Public ReadOnly Sheets As Sheets

        Friend Sub New(ByVal path As String, ByVal book As HSSFWorkbook)
            Me.Path = path
            Me.Book = book
            Sheets = New Sheets(book)
        End Sub

        Public Sub Save()
            Using stream As New FileStream(Path, FileMode.Create, FileAccess.Write)
                Book.Write(stream)
            End Using
        End Sub
    End Class

    Public Class Sheets
        Friend ReadOnly Book As HSSFWorkbook

        Friend Sub New(ByVal book As HSSFWorkbook)
            Me.Book = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Book.NumberOfSheets
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Worksheet
            Get
                Return New Worksheet(Book.GetSheetAt(index - 1))
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Sheet As NPOI.SS.UserModel.ISheet

        Friend Sub New(ByVal sheet As NPOI.SS.UserModel.ISheet)
            Me.Sheet = sheet
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Sheet.SheetName
            End Get
        End Property
    End Class
End Namespace
