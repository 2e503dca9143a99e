' Stand-in for the host's print-preview form: lays a caption and a grid's cells out as a print document and
' previews its pages (drawn as images, since Mono prints and previews only on an installed printer).
Imports System.Drawing.Printing

Namespace TorriZa.EduExamManage.PrintManager
    ''' <summary>
    ''' Print copies the visible columns' widths and cell text into a GridDocument. The preview
    ''' control renders that document as A4-sized bitmaps on its first paint and keeps them until a
    ''' new document is set. Each page repeats the caption and the header row.
    ''' </summary>
    Public Class frmPreview
        Inherits Form

        Public c1ppv As New PreviewControl With {.Dock = DockStyle.Fill}
        Public pReportCaption As String = ""

        Public Sub New(ByVal userInfo As TorriZa.PlugIn.UserBase.UserInfo)
            Text = "打印预览"
            Size = New Size(800, 600)
            Controls.Add(c1ppv)
        End Sub

        ' The grid's visible columns, header row included, under the caption.
        Public Sub Print(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid)
            Dim cols As New List(Of Integer)
            For c As Integer = 0 To grid.Cols.Count - 1
                If grid.Cols(c).Visible Then cols.Add(c)
            Next
            Dim document As New GridDocument With {.DocumentName = pReportCaption, .Caption = pReportCaption}
            document.Widths = cols.Select(Function(c) grid.Cols(c).Width).ToArray()
            document.Cells = Enumerable.Range(0, grid.Rows.Count).Select(Function(r) cols.Select(Function(c) Convert.ToString(grid.GetData(r, c))).ToArray()).ToArray()
            c1ppv.Document = document
        End Sub
    End Class

    ' Shows the pages of the document given to it.
    Public Class PreviewControl
        Inherits PrintPreviewControl

        Private _document As PrintDocument
        Private pages As List(Of Image)

        ''' <summary>
        ''' Shadows the base Document, so PrintPreviewControl's own page rendering never sees the
        ''' document; OnPaint draws the pages itself instead.
        ''' </summary>
        Public Shadows Property Document As PrintDocument
            Get
                Return _document
            End Get
            Set(ByVal value As PrintDocument)
                _document = value
                pages = Nothing
                Invalidate()
            End Set
        End Property

        ' The pages side by side, each scaled to the control's height.
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(BackColor)
            Dim document As GridDocument = TryCast(_document, GridDocument)
            If document Is Nothing Then Exit Sub
            If pages Is Nothing Then pages = document.PageImages()
            Dim x As Integer = 10
            For Each page As Image In pages
                Dim height As Integer = Math.Max(1, ClientSize.Height - 20)
                Dim width As Integer = page.Width * height \ page.Height
                e.Graphics.DrawImage(page, x, 10, width, height)
                e.Graphics.DrawRectangle(Pens.Black, x, 10, width, height)
                x += width + 10
            Next
        End Sub
    End Class

    ' Each page: the caption, the header row, then as many rows as fit; columns are scaled to the page width.
    Friend Class GridDocument
        Inherits PrintDocument

        Friend Caption As String
        Friend Cells()() As String
        Friend Widths() As Integer
        Private nextRow As Integer

        ' The pages drawn on A4-sized images (hundredths of an inch) with one-inch margins.
        Friend Function PageImages() As List(Of Image)
            Dim result As New List(Of Image)
            OnBeginPrint(New PrintEventArgs)
            Dim e As PrintPageEventArgs
            Do
                ' Pages are fixed at A4 with one-inch margins whatever DefaultPageSettings say,
                ' unlike a real print run, which takes them from the page settings.
                Dim page As New Bitmap(827, 1169)
                page.SetResolution(100, 100)
                Using g As Graphics = Graphics.FromImage(page)
                    g.Clear(Color.White)
                    e = New PrintPageEventArgs(g, New Rectangle(100, 100, 627, 969), New Rectangle(0, 0, 827, 1169), Nothing)
                    OnPrintPage(e)
                End Using
                result.Add(page)
            Loop While e.HasMorePages
            OnEndPrint(New PrintEventArgs)
            Return result
        End Function

        Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
            nextRow = 1
            MyBase.OnBeginPrint(e)
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
            Dim bounds As Rectangle = e.MarginBounds
            Dim scale As Single = Math.Min(1.0F, bounds.Width / CSng(Math.Max(1, Widths.Sum())))
            Using captionFont As New Font(SystemFonts.DefaultFont.FontFamily, 14, FontStyle.Bold), cellFont As New Font(SystemFonts.DefaultFont.FontFamily, 9)
                Dim y As Single = bounds.Top
                e.Graphics.DrawString(Caption, captionFont, Brushes.Black, New RectangleF(bounds.Left, y, bounds.Width, 30), New StringFormat With {.Alignment = StringAlignment.Center})
                y += 40
                Dim height As Single = cellFont.GetHeight(e.Graphics) + 6
                PrintRow(e.Graphics, Cells(0), cellFont, bounds.Left, y, height, scale)
                y += height
                Do While nextRow < Cells.Length AndAlso y + height <= bounds.Bottom
                    PrintRow(e.Graphics, Cells(nextRow), cellFont, bounds.Left, y, height, scale)
                    y += height
                    nextRow += 1
                Loop
            End Using
            e.HasMorePages = nextRow < Cells.Length
            MyBase.OnPrintPage(e)
        End Sub

        Private Sub PrintRow(ByVal g As Graphics, ByVal values() As String, ByVal font As Font, ByVal x As Single, ByVal y As Single, ByVal height As Single, ByVal scale As Single)
            Dim format As New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
            For c As Integer = 0 To values.Length - 1
                Dim cell As New RectangleF(x, y, Math.Max(0, Widths(c)) * scale, height)
                g.DrawRectangle(Pens.Black, cell.X, cell.Y, cell.Width, cell.Height)
                g.DrawString(values(c), font, Brushes.Black, cell, format)
                x += cell.Width
            Next
        End Sub
    End Class
End Namespace
