' Stand-in for the CoReports print-form engine. Not the engine's own code.
Namespace CoReportsCoreU
    Public Enum corUnit
        corUnitMillimeter = 0
        corUnitTenthMillimeter = 1
    End Enum
End Namespace

Namespace CoReportsU
    ''' <summary>
    ''' Prints forms read by OpenForm on a system printer through PrintDocument. StartPrinter opens
    ''' the job, PrintOut adds pages to it and EndPrinter hands it to the printer as one document,
    ''' which is when Mono's printing passes a document to CUPS. Return codes are the engine's:
    ''' 0 done, -6 no printer started, -7 printer already started, -10 no such printer, -15 the
    ''' job could not be ended.
    ''' </summary>
    Public Class CrDrawClass
        Implements CrDraw
        Private m_printer As String
        Private m_document As String
        Private m_pages As List(Of FormPage)

        ''' <summary>The unit of positions given through the interface; forms keep millimetres.</summary>
        Public Property Unit As Integer Implements CrDraw.Unit

        Public ReadOnly Property CrPrinters As CrPrinters Implements CrDraw.CrPrinters
            Get
                Return New SystemPrinters
            End Get
        End Property

        Public ReadOnly Property Output As Integer Implements CrDraw.Output
            Get
                Return If(m_pages Is Nothing, corOutput.corOutputNone, corOutput.corOutputPrinter)
            End Get
        End Property

        Public Function Initialize() As Integer Implements CrDraw.Initialize
            m_pages = Nothing
            Return 0
        End Function

        Public Function OpenForm(FormFileName As String) As CrForm Implements CrDraw.OpenForm
            Return New FormFile(Me, FormFileName)
        End Function

        Public Function StartPrinter(PrinterName As String, DocumentName As String) As Integer Implements CrDraw.StartPrinter
            If m_pages IsNot Nothing Then Return -7
            If Not PrinterSettings.InstalledPrinters.Cast(Of String).Contains(PrinterName) Then Return -10
            m_printer = PrinterName
            m_document = DocumentName
            m_pages = New List(Of FormPage)
            Return 0
        End Function

        Friend Function AddPage(page As FormPage) As Integer
            If m_pages Is Nothing Then Return -6
            m_pages.Add(page)
            Return 0
        End Function

        Public Function EndPrinter() As Integer Implements CrDraw.EndPrinter
            If m_pages Is Nothing Then Return -6
            Dim pages As List(Of FormPage) = m_pages
            m_pages = Nothing
            If pages.Count = 0 Then Return 0
            Dim n As Integer = 0
            Using doc As New PrintDocument
                doc.DocumentName = m_document
                doc.PrinterSettings.PrinterName = m_printer
                ' Mono sizes the whole document by its first page.
                Dim paper As PaperSize = doc.PrinterSettings.PaperSizes.Cast(Of PaperSize).FirstOrDefault(Function(p) p.Kind = pages(0).Paper)
                If paper IsNot Nothing Then doc.DefaultPageSettings.PaperSize = paper
                AddHandler doc.PrintPage,
                    Sub(s, e)
                        ' Mono's printing draws text in its box only with points as the page unit, and
                        ' rounds character widths to whole units: one unit is made a tenth of a millimetre.
                        e.Graphics.PageUnit = GraphicsUnit.Point
                        e.Graphics.ScaleTransform(72 / 254.0F, 72 / 254.0F)
                        For Each o As FormObject In pages(n).Objects
                            o.Draw(e.Graphics)
                        Next
                        n += 1
                        e.HasMorePages = n < pages.Count
                    End Sub
                Try
                    doc.Print()
                Catch ex As Exception
                    Return -15
                End Try
            End Using
            Return 0
        End Function
    End Class

    Friend Class SystemPrinters
        Implements CrPrinters
        Public ReadOnly Property Count As Integer Implements CrPrinters.Count
            Get
                Return PrinterSettings.InstalledPrinters.Count
            End Get
        End Property
    End Class
End Namespace
