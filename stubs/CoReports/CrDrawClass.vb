' Stand-in for the CoReports print-form engine. Not the engine's own code.
Namespace CoReportsCoreU
    Public Enum corUnit
        corUnitMillimeter = 0
        corUnitTenthMillimeter = 1
    End Enum
End Namespace

Namespace CoReportsU
    Public Class CrDrawClass
        Implements CrDraw
        Public ReadOnly Property CrPrinters As CrPrinters Implements CrDraw.CrPrinters
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Property Unit As Integer Implements CrDraw.Unit
        Public ReadOnly Property Output As Integer Implements CrDraw.Output
        Public Function OpenForm(FormFileName As String) As CrForm Implements CrDraw.OpenForm
            Throw New NotImplementedException()
        End Function
        Public Function StartPrinter(PrinterName As String, DocumentName As String) As Integer Implements CrDraw.StartPrinter
            Throw New NotImplementedException()
        End Function
        Public Function EndPrinter() As Integer Implements CrDraw.EndPrinter
            Throw New NotImplementedException()
        End Function
        Public Function Initialize() As Integer Implements CrDraw.Initialize
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
