' Stand-in for FastReport, the report engine and renderer the VB program prints through (no package of it is
' to be had here). Only the surface Main.vb calls, kept plain: Load reads a template file, Print prints its text
' objects with [Table.Column] filled from the registered row, Show and Design open plain modal windows.
Imports System.Drawing.Printing
Imports System.Text.RegularExpressions

Namespace FastReport.Data
    Public Class DataSourceBase
        Public Property Enabled As Boolean
        Public ReadOnly Property Table As DataTable

        Public Sub New(table As DataTable)
            Me.Table = table
        End Sub
    End Class
End Namespace

Namespace FastReport
    Public Class PrintSettings
        Public Property Printer As String = ""
        Public Property Copies As Integer = 1
        Public Property ShowDialog As Boolean = True
    End Class

    Public Class Report
        Implements IDisposable

        Private ReadOnly dataSources As New Dictionary(Of String, Data.DataSourceBase)
        Private template As XDocument
        Public ReadOnly Property PrintSettings As New PrintSettings

        Public Sub RegisterData(data As DataSet)
            For Each table As DataTable In data.Tables
                dataSources(table.TableName) = New Data.DataSourceBase(table)
            Next
        End Sub

        Public Function GetDataSource(name As String) As Data.DataSourceBase
            Dim source As Data.DataSourceBase = Nothing
            dataSources.TryGetValue(name, source)
            Return source
        End Function

        ''' <summary>A missing file throws.</summary>
        Public Sub Load(fileName As String)
            template = XDocument.Load(fileName)
        End Sub

        ''' <summary>The page size in millimetres.</summary>
        Private Function Paper() As SizeF
            Dim page = template.Descendants("ReportPage").First()
            Return New SizeF(CSng(Val(page.@PaperWidth)), CSng(Val(page.@PaperHeight)))
        End Function

        ''' <summary>Replaces each [Table.Column] with that column of the table's first row.</summary>
        Private Function Fill(text As String) As String
            Return Regex.Replace(text, "\[(\w+)\.(\w+)\]",
                Function(m)
                    Dim source = GetDataSource(m.Groups(1).Value)
                    If source Is Nothing OrElse Not source.Enabled OrElse source.Table.Rows.Count = 0 Then Return m.Value
                    Return source.Table.Rows(0)(m.Groups(2).Value).ToString()
                End Function)
        End Function

        ''' <summary>
        ''' Draws every object of the page that has a Text. Positions are in the template's 96 dpi pixels,
        ''' times unit: 0.75 on a printer, drawn in points; 1 on a bitmap, drawn in its pixels (Mono places
        ''' text on a bitmap in pixels whatever its PageUnit).
        ''' </summary>
        Private Sub DrawPage(g As Graphics, unit As Single)
            For Each item In template.Descendants().Where(Function(e) e.Attribute("Text") IsNot Nothing)
                Dim box As New RectangleF(CSng(Val(item.@Left)) * unit, CSng(Val(item.@Top)) * unit,
                                          CSng(Val(item.@Width)) * unit, CSng(Val(item.@Height)) * unit)
                Using font = If(item.@Font Is Nothing, New Font("Arial", 8), CType(New FontConverter().ConvertFromInvariantString(item.@Font), Font))
                    g.DrawString(Fill(item.@Text), font, Brushes.Black, box)
                End Using
            Next
        End Sub

        ''' <summary>Prints the page Copies times, as one job, to the named printer.</summary>
        Public Sub Print()
            Using document As New PrintDocument()
                document.PrinterSettings.PrinterName = PrintSettings.Printer
                Dim size = Paper()
                document.DefaultPageSettings.PaperSize = New PaperSize("Label", CInt(size.Width / 25.4 * 100), CInt(size.Height / 25.4 * 100))
                document.DefaultPageSettings.Margins = New Margins(0, 0, 0, 0)
                Dim remaining = PrintSettings.Copies
                AddHandler document.PrintPage,
                    Sub(sender, e)
                        e.Graphics.PageUnit = GraphicsUnit.Point
                        DrawPage(e.Graphics, 0.75F)
                        remaining -= 1
                        e.HasMorePages = remaining > 0
                    End Sub
                document.Print()
            End Using
        End Sub

        ''' <summary>Shows the page in a modal preview window, at twice its size.</summary>
        Public Sub Show()
            Dim size = Paper()
            Using page As New Bitmap(CInt(size.Width / 25.4 * 96) * 2, CInt(size.Height / 25.4 * 96) * 2), window As New Form With {.Text = "Preview", .AutoSize = True}
                Using g = Graphics.FromImage(page)
                    g.Clear(Color.White)
                    g.ScaleTransform(2, 2)
                    DrawPage(g, 1)
                End Using
                window.Controls.Add(New PictureBox With {.Image = page, .SizeMode = PictureBoxSizeMode.AutoSize})
                ShowModal(window)
            End Using
        End Sub

        ''' <summary>Opens a plain modal window on the template and the registered data fields.</summary>
        Public Function Design() As Boolean
            Using window As New Form With {.Text = "Designer", .Width = 700, .Height = 450}
                window.Controls.Add(New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Text = template.ToString()})
                Dim fields As New ListBox With {.Dock = DockStyle.Left, .Width = 200}
                For Each source In dataSources
                    For Each column As DataColumn In source.Value.Table.Columns
                        fields.Items.Add(source.Key & "." & column.ColumnName)
                    Next
                Next
                window.Controls.Add(fields)
                ShowModal(window)
            End Using
            Return True
        End Function

        ''' <summary>Shows a window modally with a Close button, which Escape also presses.</summary>
        Private Shared Sub ShowModal(window As Form)
            Dim close As New Button With {.Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.Cancel}
            window.Controls.Add(close)
            window.CancelButton = close
            window.ShowDialog()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            template = Nothing
        End Sub
    End Class
End Namespace
