' Stand-in for the report renderer (CrystalDecisions): a plain implementation of only the members
' the program calls. A report file is plain text: line 1 the title, line 2 the data table name
' (empty = first table), line 3 the columns to show, separated by "," (empty = all columns).
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports CrystalDecisions.ReportSource
Imports System.Windows.Forms

Namespace CrystalDecisions.ReportSource
    ' Anything a viewer can show.
    Public Interface IReportSource
        Function ReportText() As String
    End Interface
End Namespace

Namespace CrystalDecisions.Shared
    ' Fixed-width text: title, header, one line per row, then totals of numeric columns.
    Public NotInheritable Class ReportLayout
        Public Shared Function Compose(title As String, table As DataTable, columns As String()) As String
            If table Is Nothing Then Return title & vbCrLf
            Dim cols = If(columns.Length = 0, table.Columns.Cast(Of DataColumn)(), columns.Select(Function(c) table.Columns(c)).Where(Function(c) c IsNot Nothing)).ToArray()
            Dim num = cols.Select(Function(c) Type.GetTypeCode(c.DataType) >= TypeCode.SByte AndAlso Type.GetTypeCode(c.DataType) <= TypeCode.Decimal).ToArray()
            Dim ix = Enumerable.Range(0, cols.Length)
            Dim rows As New List(Of String()) From {cols.Select(Function(c) c.ColumnName).ToArray()}
            rows.AddRange(table.Select().Select(Function(r) cols.Select(Function(c) r(c).ToString()).ToArray()))
            If num.Contains(True) Then rows.Add(ix.Select(Function(i) If(num(i), table.Compute("Sum([" & cols(i).ColumnName & "])", "").ToString(), If(i = Array.IndexOf(num, False), "Total", ""))).ToArray())
            Dim w = ix.Select(Function(i) rows.Max(Function(x) x(i).Length)).ToArray()
            Return title & vbCrLf & String.Concat(rows.Select(Function(x) String.Join("  ", ix.Select(Function(i) If(num(i), x(i).PadLeft(w(i)), x(i).PadRight(w(i))))).TrimEnd() & vbCrLf))
        End Function
    End Class
End Namespace

Namespace CrystalDecisions.CrystalReports.Engine
    Public Class PrintOptions
        Public Property PrinterName As String = ""
    End Class

    Public Class ReportDocument
        Inherits System.ComponentModel.Component
        Implements IReportSource

        Private lines As String() = {}
        Private data As DataSet
        Public ReadOnly Property FileName As String = ""
        Public ReadOnly Property PrintOptions As New PrintOptions()
        ' Text computed by the last PrintToPrinter, even when no printer took it.
        Public ReadOnly Property LastPrintedText As String

        ''' <summary>
        ''' Load here only reads the file's lines as text, unlike CrystalDecisions, which opens a
        ''' compiled report file.
        ''' </summary>
        Public Sub Load(filename As String)
            If Not File.Exists(filename) Then Throw New FileNotFoundException("Report file not found: " & filename, filename)
            lines = File.ReadAllLines(filename)
            _FileName = filename
        End Sub

        Public Sub SetDataSource(dataSet As DataSet)
            data = dataSet
        End Sub

        Private Function Line(i As Integer) As String
            Return If(i < lines.Length, lines(i).Trim(), "")
        End Function

        Public Function ReportText() As String Implements IReportSource.ReportText
            Dim table As DataTable = Nothing
            If data IsNot Nothing Then
                table = If(Line(1) <> "", data.Tables(Line(1)), If(data.Tables.Count > 0, data.Tables(0), Nothing))
            End If
            Dim cols = Line(2).Split(","c).Select(Function(c) c.Trim()).Where(Function(c) c <> "").ToArray()
            Return CrystalDecisions.Shared.ReportLayout.Compose(Line(0), table, cols)
        End Function

        ' Throws InvalidPrinterException when no valid printer; page 0 = no limit.
        Public Sub PrintToPrinter(nCopies As Integer, collated As Boolean, startPageN As Integer, endPageN As Integer)
            _LastPrintedText = ReportText()
            Dim ps As New PrinterSettings()
            If PrinterSettings.InstalledPrinters.Count = 0 Then Throw New InvalidPrinterException(ps)
            If Not String.IsNullOrEmpty(PrintOptions.PrinterName) Then ps.PrinterName = PrintOptions.PrinterName
            If Not ps.IsValid Then Throw New InvalidPrinterException(ps)
            ps.Copies = CShort(Math.Max(1, nCopies))
            ps.Collate = collated
            Dim text = _LastPrintedText.TrimEnd().Split({vbCrLf}, StringSplitOptions.None)
            Dim index = 0, page = 0
            Using doc As New PrintDocument(), fnt As New Font(FontFamily.GenericMonospace, 9)
                doc.PrinterSettings = ps
                doc.DocumentName = Path.GetFileNameWithoutExtension(FileName)
                doc.PrintController = New StandardPrintController()
                AddHandler doc.PrintPage,
                    Sub(s, e)
                        Dim h = fnt.GetHeight(e.Graphics)
                        Dim per = Math.Max(1, CInt(Math.Floor(e.MarginBounds.Height / h)))
                        If page = 0 AndAlso startPageN > 1 Then page = startPageN - 1 : index = Math.Min(text.Length, page * per)
                        For i = 0 To per - 1
                            If index >= text.Length Then Exit For
                            e.Graphics.DrawString(text(index), fnt, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top + i * h)
                            index += 1
                        Next
                        page += 1
                        e.HasMorePages = index < text.Length AndAlso (endPageN <= 0 OrElse page < endPageN)
                    End Sub
                doc.Print()
            End Using
        End Sub

        Public Sub Close()
            lines = {}
            data = Nothing
        End Sub
    End Class
End Namespace

Namespace CrystalDecisions.Windows.Forms
    Public Enum ToolPanelViewType
        None
        GroupTree
    End Enum

    ' A tool strip over a read-only text view of ReportSource.
    Public Class CrystalReportViewer
        Inherits UserControl

        Private ReadOnly view As New TextBox() With {.Multiline = True, .ReadOnly = True, .WordWrap = False,
            .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9)}
        Private source As Object

        Public Sub New()
            Controls.Add(view)
            Controls.Add(New ToolStrip() With {.Dock = DockStyle.Top})
        End Sub

        Public Property ReportSource As Object
            Get
                Return source
            End Get
            Set(value As Object)
                source = value
                ' Anything that does not implement IReportSource, such as a report file path given
                ' as a string, leaves the view empty in this stub, unlike the CrystalDecisions
                ' viewer, which also accepts a path to a report file and loads it.
                Dim r = TryCast(value, IReportSource)
                view.Text = If(r Is Nothing, "", r.ReportText())
            End Set
        End Property

        ''' <summary>
        ''' These display switches are only stored here and never change the view or its empty tool
        ''' strip, unlike the CrystalDecisions viewer, where they show or hide its status bar, logo,
        ''' buttons and tool panel.
        ''' </summary>
        Public Property DisplayStatusBar As Boolean = True
        Public Property ShowLogo As Boolean = True
        Public Property ShowExportButton As Boolean = True
        Public Property ShowParameterPanelButton As Boolean = True
        Public Property ShowGroupTreeButton As Boolean = True
        Public Property ShowRefreshButton As Boolean = True
        Public Property ShowZoomButton As Boolean = True
        Public Property EnableDrillDown As Boolean = True
        Public Property ShowCloseButton As Boolean = True
        Public Property ShowCopyButton As Boolean = True
        Public Property ToolPanelView As ToolPanelViewType = ToolPanelViewType.GroupTree
    End Class
End Namespace
