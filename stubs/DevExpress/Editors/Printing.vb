' Stand-in for DevExpress.XtraPrinting and DevExpress.XtraPrintingLinks (DevExpress WinForms),
' written from the callers in this repo: a one-page document (bricks drawn in the detail area, page
' header and footer text, watermark) previewed with Windows Forms' own PrintPreviewDialog.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing

Namespace DevExpress.XtraPrinting

    Public Enum ActionAfterExport
        None
        Open
        AskUser
    End Enum

    Public Enum PrintingSystemCommand
        None
        Export
        ExportGraphic
        SendGraphic
        Print
    End Enum

    Public Enum CommandVisibility
        None
        Toolbar
        Menu
        All
    End Enum

    Public Enum ImageSizeMode
        Normal
        StretchImage
        ZoomImage
        CenterImage
    End Enum

    Public Class PrintingDocument
        Public Property Name As String = "Document"
    End Class

    Public Class PrintPreviewExportOptions
        Public Property ActionAfterExport As ActionAfterExport
    End Class

    Public Class PdfDocumentOptions
        Public Property Title As String = ""
        Public Property Author As String = ""
        Public Property Application As String = ""
    End Class

    Public Class PdfExportOptions
        Public ReadOnly Property DocumentOptions As New PdfDocumentOptions
    End Class

    Public Class CsvExportOptions
        Public Property Encoding As System.Text.Encoding = System.Text.Encoding.UTF8
    End Class

    Public Class ImageExportOptions
        Public Property Format As ImageFormat = ImageFormat.Png
    End Class

    Public Class ExportOptions
        Public ReadOnly Property PrintPreview As New PrintPreviewExportOptions
        Public ReadOnly Property Pdf As New PdfExportOptions
        Public ReadOnly Property Csv As New CsvExportOptions
        Public ReadOnly Property Image As New ImageExportOptions
    End Class

    ''' <summary>Text drawn diagonally across the page; TextTransparency 0 (opaque) to 255 (invisible).</summary>
    Public Class Watermark
        Public Property Text As String = ""
        Public Property TextTransparency As Integer = 50
        Public Property ShowBehind As Boolean = True
        Public Property ForeColor As Color = Color.Red
        Public Property Font As New Font("Verdana", 48.0!)

        Friend Sub Draw(ByVal g As Graphics, ByVal page As RectangleF)
            If String.IsNullOrEmpty(Text) Then Return
            Dim state As GraphicsState = g.Save()
            Dim alpha As Integer = 255 - Math.Max(0, Math.Min(255, TextTransparency))
            g.TranslateTransform(page.X + page.Width / 2, page.Y + page.Height / 2)
            g.RotateTransform(CSng(-Math.Atan2(page.Height, page.Width) * 180 / Math.PI))
            Dim sz As SizeF = g.MeasureString(Text, Font)
            Dim scale As Single = Math.Min(1.0F, CSng(Math.Sqrt(page.Width ^ 2 + page.Height ^ 2) * 0.9 / sz.Width))
            g.ScaleTransform(scale, scale)
            Using b As New SolidBrush(Color.FromArgb(alpha, ForeColor))
                g.DrawString(Text, Font, b, -sz.Width / 2, -sz.Height / 2)
            End Using
            g.Restore(state)
        End Sub
    End Class

    ''' <summary>The links of a printing system; adding one ties it to the system.</summary>
    Public Class LinkCollection
        Inherits Collection(Of LinkBase)

        Private ReadOnly m_Owner As PrintingSystem

        Friend Sub New(ByVal owner As PrintingSystem)
            m_Owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As LinkBase)
            item.PrintingSystem = m_Owner
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class PrintingSystem
        Inherits Component

        Private ReadOnly m_Commands As New Dictionary(Of PrintingSystemCommand, CommandVisibility)

        Public Sub New()
            Links = New LinkCollection(Me)
        End Sub

        Public ReadOnly Property Document As New PrintingDocument
        Public ReadOnly Property ExportOptions As New ExportOptions
        Public ReadOnly Property Watermark As New Watermark
        Public ReadOnly Property Links As LinkCollection
        Public Property ShowPrintStatusDialog As Boolean

        Public Function GetCommandVisibility(ByVal command As PrintingSystemCommand) As CommandVisibility
            Dim v As CommandVisibility
            Return If(m_Commands.TryGetValue(command, v), v, CommandVisibility.All)
        End Function

        Public Sub SetCommandVisibility(ByVal command As PrintingSystemCommand, ByVal visibility As CommandVisibility)
            ' The value is only recorded here, and the preview ShowPreviewDialog opens has no such
            ' commands. DevExpress hides or shows the matching toolbar buttons and menu items of
            ' its preview.
            m_Commands(command) = visibility
        End Sub
    End Class

    Public MustInherit Class Brick
        Public Property BorderWidth As Single = 1
        Public Property BorderColor As Color = Color.Black

        Friend Overridable Sub Draw(ByVal g As Graphics, ByVal r As RectangleF)
            If BorderWidth > 0 Then
                Using p As New Pen(BorderColor, BorderWidth)
                    g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height)
                End Using
            End If
        End Sub
    End Class

    Public Class ImageBrick
        Inherits Brick

        Public Property Image As Image
        Public Property SizeMode As ImageSizeMode

        Friend Overrides Sub Draw(ByVal g As Graphics, ByVal r As RectangleF)
            If Image IsNot Nothing Then
                Dim w As Single = Image.Width, h As Single = Image.Height
                Select Case SizeMode
                    Case ImageSizeMode.StretchImage
                        g.DrawImage(Image, r)
                    Case ImageSizeMode.ZoomImage
                        Dim k As Single = Math.Min(r.Width / w, r.Height / h)
                        g.DrawImage(Image, r.X + (r.Width - w * k) / 2, r.Y + (r.Height - h * k) / 2, w * k, h * k)
                    Case ImageSizeMode.CenterImage
                        g.DrawImage(Image, r.X + (r.Width - w) / 2, r.Y + (r.Height - h) / 2, w, h)
                    Case Else
                        g.DrawImage(Image, r.X, r.Y, w, h)
                End Select
            End If
            MyBase.Draw(g, r)
        End Sub
    End Class

    ''' <summary>Collects the bricks of a detail area, in page units (1/100 inch) from its top-left.</summary>
    Public Class BrickGraphics
        Friend ReadOnly Bricks As New List(Of KeyValuePair(Of Brick, RectangleF))

        Public Sub New(ByVal clientPageSize As SizeF)
            Me.ClientPageSize = clientPageSize
        End Sub

        Public ReadOnly Property ClientPageSize As SizeF

        Public Function DrawBrick(ByVal brick As Brick, ByVal rect As RectangleF) As Brick
            Bricks.Add(New KeyValuePair(Of Brick, RectangleF)(brick, rect))
            Return brick
        End Function

        Friend ReadOnly Property Bottom As Single
            Get
                Return If(Bricks.Count = 0, 0, Bricks.Max(Function(b) b.Value.Bottom))
            End Get
        End Property
    End Class

    Public Class CreateAreaEventArgs
        Inherits EventArgs

        Public Sub New(ByVal graph As BrickGraphics)
            Me.Graph = graph
        End Sub

        Public ReadOnly Property Graph As BrickGraphics
    End Class

    Public Delegate Sub CreateAreaEventHandler(ByVal sender As Object, ByVal e As CreateAreaEventArgs)

    ''' <summary>Three texts (left, centre, right) of a page header or footer.</summary>
    Public Class PageArea
        Public ReadOnly Property Content As New List(Of String)
        Public Property Font As New Font("Tahoma", 8.0!)
    End Class

    Public Class PageHeaderFooter
        Public ReadOnly Property Header As New PageArea
        Public ReadOnly Property Footer As New PageArea
    End Class

    ''' <summary>A printable document part: preview and export of its single page.</summary>
    Public MustInherit Class LinkBase
        Inherits Component

        Public Property PrintingSystem As PrintingSystem
        Public Property Landscape As Boolean
        Public Property PageHeaderFooter As Object = New PageHeaderFooter

        ''' <summary>Adds this link's bricks to the detail area.</summary>
        Friend MustOverride Sub CreateDetail(ByVal graph As BrickGraphics)

        Private Shared Function Fill(ByVal text As String) As String
            ' Page fields always read as page 1 of 1, since this stub lays everything on a single
            ' page; DevExpress paginates and fills in the real page numbers.
            Return text.Replace("[Page # of Pages #]", "1 of 1").Replace("[Page #]", "1").Replace("[Pages #]", "1") _
                       .Replace("[Date Printed]", Date.Now.ToShortDateString()).Replace("[Time Printed]", Date.Now.ToShortTimeString())
        End Function

        Private Shared Sub DrawArea(ByVal g As Graphics, ByVal area As PageArea, ByVal r As RectangleF, ByVal lineAlign As StringAlignment)
            Dim aligns As StringAlignment() = {StringAlignment.Near, StringAlignment.Center, StringAlignment.Far}
            For i As Integer = 0 To Math.Min(2, area.Content.Count - 1)
                Using f As New StringFormat With {.Alignment = aligns(i), .LineAlignment = lineAlign}
                    g.DrawString(Fill(If(area.Content(i), "")), area.Font, Brushes.Black, r, f)
                End Using
            Next
        End Sub

        ''' <summary>Draws the page: header, footer, bricks of the detail area and the watermark.</summary>
        Public Sub DrawPage(ByVal g As Graphics, ByVal page As RectangleF, ByVal margins As RectangleF)
            Dim wm As Watermark = If(PrintingSystem Is Nothing, Nothing, PrintingSystem.Watermark)
            If wm IsNot Nothing AndAlso wm.ShowBehind Then wm.Draw(g, page)
            Dim hf As PageHeaderFooter = TryCast(PageHeaderFooter, PageHeaderFooter)
            If hf IsNot Nothing Then
                DrawArea(g, hf.Header, RectangleF.FromLTRB(margins.Left, page.Top, margins.Right, margins.Top - 4), StringAlignment.Far)
                DrawArea(g, hf.Footer, RectangleF.FromLTRB(margins.Left, margins.Bottom + 4, margins.Right, page.Bottom), StringAlignment.Near)
            End If
            Dim graph As New BrickGraphics(margins.Size)
            CreateDetail(graph)
            Dim state As GraphicsState = g.Save()
            ' Bricks past the margins are clipped away here, rather than flowing onto further
            ' pages as they do in DevExpress.
            g.SetClip(margins)
            g.TranslateTransform(margins.X, margins.Y)
            For Each b As KeyValuePair(Of Brick, RectangleF) In graph.Bricks
                b.Key.Draw(g, b.Value)
            Next
            g.Restore(state)
            If wm IsNot Nothing AndAlso Not wm.ShowBehind Then wm.Draw(g, page)
        End Sub

        ''' <summary>A PrintDocument printing the page.</summary>
        Public Function CreatePrintDocument() As PrintDocument
            Dim doc As New PrintDocument()
            If PrintingSystem IsNot Nothing Then doc.DocumentName = PrintingSystem.Document.Name
            doc.DefaultPageSettings.Landscape = Landscape
            AddHandler doc.PrintPage, Sub(s, e)
                                          DrawPage(e.Graphics, e.PageBounds, e.MarginBounds)
                                          e.HasMorePages = False
                                      End Sub
            Return doc
        End Function

        ''' <summary>
        ''' Shows the page in Windows Forms' PrintPreviewDialog; with no printer installed (where that
        ''' dialog cannot lay out a page) in a plain window showing the page drawn by RenderPage.
        ''' </summary>
        Public Sub ShowPreviewDialog(ByVal owner As IWin32Window)
            Using doc As PrintDocument = CreatePrintDocument()
                If doc.PrinterSettings.IsValid Then
                    Using dlg As New PrintPreviewDialog With {.Document = doc, .Text = doc.DocumentName, .Width = 900, .Height = 700}
                        dlg.ShowDialog(owner)
                    End Using
                Else
                    Using page As Bitmap = RenderPage(), dlg As New Form With {.Text = doc.DocumentName & " - Print Preview", .Width = 900, .Height = 700, .StartPosition = FormStartPosition.CenterScreen, .ShowInTaskbar = False}
                        dlg.Controls.Add(New PictureBox With {.Image = page, .Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .BackColor = Color.Gray})
                        dlg.ShowDialog(owner)
                    End Using
                End If
            End Using
        End Sub

        Public Sub ShowPreviewDialog()
            ShowPreviewDialog(Nothing)
        End Sub

        ''' <summary>The page drawn at 100 pixels per inch (A4-like, 1 inch margins).</summary>
        Public Function RenderPage() As Bitmap
            Dim page As New RectangleF(0, 0, If(Landscape, 1169, 827), If(Landscape, 827, 1169))
            Dim bmp As New Bitmap(CInt(page.Width), CInt(page.Height))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                DrawPage(g, page, RectangleF.Inflate(page, -100, -100))
            End Using
            Return bmp
        End Function

        ''' <summary>
        ''' This writes just the one rendered page, unlike DevExpress, which exports every page of
        ''' the document.
        ''' </summary>
        Public Sub ExportToImage(ByVal path As String)
            Using bmp As Bitmap = RenderPage()
                bmp.Save(path, If(PrintingSystem Is Nothing, ImageFormat.Png, PrintingSystem.ExportOptions.Image.Format))
            End Using
        End Sub

        ''' <summary>
        ''' Every export except the image one throws NotSupportedException here. DevExpress writes
        ''' the file in the named format, using the matching ExportOptions.
        ''' </summary>
        Private Shared Sub NoWriter(ByVal format As String)
            Throw New NotSupportedException("The DevExpress stand-in has no " & format & " writer; export the page as an image.")
        End Sub

        Public Sub ExportToPdf(ByVal path As String)
            NoWriter("PDF")
        End Sub

        Public Sub ExportToXls(ByVal path As String)
            NoWriter("XLS")
        End Sub

        Public Sub ExportToXlsx(ByVal path As String)
            NoWriter("XLSX")
        End Sub

        Public Sub ExportToRtf(ByVal path As String)
            NoWriter("RTF")
        End Sub

        Public Sub ExportToHtml(ByVal path As String)
            NoWriter("HTML")
        End Sub

        Public Sub ExportToMht(ByVal path As String)
            NoWriter("MHT")
        End Sub

        Public Sub ExportToCsv(ByVal path As String)
            NoWriter("CSV")
        End Sub

        Public Sub ExportToText(ByVal path As String)
            NoWriter("text")
        End Sub
    End Class

    ''' <summary>A link whose detail area is filled by the CreateDetailArea handlers.</summary>
    Public Class Link
        Inherits LinkBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal ps As PrintingSystem)
            PrintingSystem = ps
        End Sub

        Public Event CreateDetailArea As CreateAreaEventHandler

        Friend Overrides Sub CreateDetail(ByVal graph As BrickGraphics)
            RaiseEvent CreateDetailArea(Me, New CreateAreaEventArgs(graph))
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraPrintingLinks

    ''' <summary>A link made of other links, their detail areas one below the other.</summary>
    Public Class CompositeLink
        Inherits DevExpress.XtraPrinting.LinkBase

        Public ReadOnly Property Links As New List(Of DevExpress.XtraPrinting.LinkBase)

        ''' <summary>
        ''' Each link's bricks are shifted down below the lowest brick laid so far, all on one page.
        ''' For example, if the first link ends at 300, a brick the second link puts at y 20 lands
        ''' at y 320. Anything past the page bottom is then clipped by DrawPage, whereas a
        ''' DevExpress composite link carries on over as many pages as its links need.
        ''' </summary>
        Friend Overrides Sub CreateDetail(ByVal graph As DevExpress.XtraPrinting.BrickGraphics)
            For Each l As DevExpress.XtraPrinting.LinkBase In Links
                Dim top As Single = graph.Bottom
                Dim part As New DevExpress.XtraPrinting.BrickGraphics(New SizeF(graph.ClientPageSize.Width, graph.ClientPageSize.Height - top))
                l.CreateDetail(part)
                For Each b In part.Bricks
                    Dim r As RectangleF = b.Value
                    r.Offset(0, top)
                    graph.DrawBrick(b.Key, r)
                Next
            Next
        End Sub
    End Class

End Namespace
