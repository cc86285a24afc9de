' Stand-in for the CoReports print-form engine. Not the engine's own code.
Namespace CoReportsU
    ''' <summary>
    ''' A form read from the stand-in's plain text form file, one entry a line, positions and sizes
    ''' in millimetres from the paper's top left corner:
    '''   paper A4                               paper size (a PaperKind name)
    '''   font IPAGothic                         font of the text objects that follow
    '''   layer B                                the objects that follow belong to layer B
    '''   text Name x y width height points [center]    a text box, empty until given a text
    '''   line Name x1 y1 x2 y2                  a line
    ''' Blank lines and lines starting with # are skipped.
    ''' </summary>
    Friend Class FormFile
        Implements CrForm
        Private m_draw As CrDrawClass
        Private ReadOnly m_layers As New FormLayers
        Private ReadOnly m_objects As New FormObjects
        Private ReadOnly m_paper As PaperKind = PaperKind.A4
        Private m_active As CrLayer

        Public Sub New(draw As CrDrawClass, path As String)
            m_draw = draw
            Dim font As String = "IPAGothic"
            Dim layer As FormLayer = Nothing
            For Each line As String In File.ReadAllLines(path)
                Dim f As String() = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length = 0 OrElse f(0).StartsWith("#") Then Continue For
                Select Case f(0)
                    Case "paper" : m_paper = CType([Enum].Parse(GetType(PaperKind), f(1)), PaperKind)
                    Case "font" : font = String.Join(" ", f.Skip(1))
                    Case "layer" : layer = New FormLayer With {.Name = f(1)} : m_layers.List.Add(layer)
                    Case "text", "line"
                        If layer Is Nothing OrElse m_objects.List.Exists(Function(o) o.Name = f(1)) Then Throw New InvalidDataException(path & ": " & line)
                        m_objects.List.Add(New FormObject(layer, f, font))
                    Case Else : Throw New InvalidDataException(path & ": " & line)
                End Select
            Next
            m_active = m_layers.List.FirstOrDefault()
        End Sub

        Public ReadOnly Property CrLayers As CrLayers Implements CrForm.CrLayers
            Get
                Return m_layers
            End Get
        End Property

        Public ReadOnly Property CrObjects As CrObjects Implements CrForm.CrObjects
            Get
                Return m_objects
            End Get
        End Property

        Public Property ActiveLayer As CrLayer Implements CrForm.ActiveLayer
            Get
                Return m_active
            End Get
            Set(value As CrLayer)
                If Not m_layers.List.Contains(TryCast(value, FormLayer)) Then Throw New ArgumentException("The layer is not one of this form's.")
                m_active = value
            End Set
        End Property

        Public Sub ClearAllFields() Implements CrForm.ClearAllFields
            For Each o As FormObject In m_objects.List
                o.Text = ""
            Next
        End Sub

        ''' <summary>Adds the form as it stands to the printer's job: the visible objects of the layers visible at print.</summary>
        Public Function PrintOut() As Integer Implements CrForm.PrintOut
            If m_draw Is Nothing Then Throw New InvalidOperationException("The form is closed.")
            Dim shown As IEnumerable(Of FormObject) = m_objects.List.Where(Function(o) o.Visible AndAlso o.Layer.VisibleAtPrint)
            Return m_draw.AddPage(New FormPage With {.Paper = m_paper, .Objects = shown.Select(Function(o) o.Copy()).ToList()})
        End Function

        Public Sub Close() Implements CrForm.Close
            m_draw = Nothing
        End Sub
    End Class

    Friend Class FormPage
        Public Paper As PaperKind
        Public Objects As List(Of FormObject)
    End Class

    Friend Class FormLayers
        Implements CrLayers
        Public ReadOnly List As New List(Of FormLayer)

        Public ReadOnly Property Count As Integer Implements CrLayers.Count
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>The layer at a position counted from 0.</summary>
        Default Public ReadOnly Property Item(Index As Object) As CrLayer Implements CrLayers.Item
            Get
                Return List(CInt(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Friend Class FormLayer
        Implements CrLayer
        Public Property Name As String Implements CrLayer.Name
        Public Property VisibleAtPrint As Boolean = True Implements CrLayer.VisibleAtPrint

        Private Sub NotInStandIn() Implements CrLayer.MoveTop, CrLayer.MoveBottom
            Throw New NotSupportedException()
        End Sub

        Private Sub ShiftPosition(X As Integer, Y As Integer, Flags As Integer) Implements CrLayer.ShiftPosition
            Throw New NotSupportedException()
        End Sub
    End Class

    Friend Class FormObjects
        Implements CrObjects
        Public ReadOnly List As New List(Of FormObject)

        Public ReadOnly Property Count As Integer Implements CrObjects.Count
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>The object of that name; a name the form lacks fails.</summary>
        Default Public ReadOnly Property Item(Index As Object) As CrObject Implements CrObjects.Item
            Get
                Dim name As String = CStr(Index)
                Dim found As FormObject = List.Find(Function(o) o.Name = name)
                If found Is Nothing Then Throw New ArgumentException("The form has no object named " & name & ".")
                Return found
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Friend Class FormObject
        Implements CrObject
        Public ReadOnly Name As String
        Public ReadOnly Layer As FormLayer
        Private ReadOnly m_isLine As Boolean
        ''' <summary>Positions and sizes in tenths of a millimetre</summary>
        Private ReadOnly m_pos As Single()
        Private ReadOnly m_font As String
        Private ReadOnly m_points As Single
        Private ReadOnly m_centered As Boolean

        Public Sub New(layer As FormLayer, f As String(), font As String)
            Me.Layer = layer
            Name = f(1)
            m_isLine = f(0) = "line"
            m_pos = f.Skip(2).Take(4).Select(Function(v) CSng(Val(v) * 10)).ToArray()
            If Not m_isLine Then
                m_font = font
                m_points = CSng(Val(f(6)))
                m_centered = f.Length > 7 AndAlso f(7) = "center"
            End If
        End Sub

        Public Property Text As String = "" Implements CrObject.Text
        Public Property Visible As Boolean = True Implements CrObject.Visible

        Public Function Copy() As FormObject
            Return CType(MemberwiseClone(), FormObject)
        End Function

        Public Sub Draw(g As Graphics)
            If m_isLine Then
                Using pen As New Pen(Color.Black, 2)
                    g.DrawLine(pen, m_pos(0), m_pos(1), m_pos(2), m_pos(3))
                End Using
            ElseIf Text <> "" Then
                ' Sized in the page's units: a font sized in points comes out a third too large on
                ' Mono's printer pages.
                Using font As New Font(m_font, m_points * 254 / 72, GraphicsUnit.World), format As New StringFormat
                    format.Alignment = If(m_centered, StringAlignment.Center, StringAlignment.Near)
                    format.LineAlignment = StringAlignment.Center
                    g.DrawString(Text, font, Brushes.Black, New RectangleF(m_pos(0), m_pos(1), m_pos(2), m_pos(3)), format)
                End Using
            End If
        End Sub

        Private Sub NotInStandIn() Implements CrObject.MoveTop, CrObject.MoveBottom
            Throw New NotSupportedException()
        End Sub

        Private Function get_ListText(Column As Integer, Row As Integer) As String Implements CrObject.get_ListText
            Throw New NotSupportedException()
        End Function

        Private Sub set_ListText(Column As Integer, Row As Integer, p2 As String) Implements CrObject.set_ListText
            Throw New NotSupportedException()
        End Sub

        Private Function get_CrListCell(Column As Integer, Row As Integer) As CrListCell Implements CrObject.get_CrListCell
            Throw New NotSupportedException()
        End Function
    End Class
End Namespace
