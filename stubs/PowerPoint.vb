' STAND-IN for PowerPoint's object model (Microsoft.Office.Interop.PowerPoint) and Office's core
' enums (Microsoft.Office.Core). PowerPoint is not to be had here, so this is a plain in-memory
' application: presentations, windows, selection, slides, shapes with text frames, tags, slide-show
' settings, transitions, the slide-show window and view. It uses PowerPoint's own member names and
' enum values, holds what the add-in calls and what the host itself does, and raises the events
' the add-in handles. Nothing is drawn.

Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoFalse = 0
        msoTrue = -1
    End Enum

    Public Enum MsoShapeType
        msoAutoShape = 1
        msoLine = 9
        msoPlaceholder = 14
        msoTextBox = 17
        msoSmartArt = 24
    End Enum

    Public Enum MsoTextOrientation
        msoTextOrientationHorizontal = 1
    End Enum

    Public Enum MsoAutoShapeType
        msoShapeRectangle = 1
    End Enum

    Public Enum RibbonControlSize
        RibbonControlSizeRegular = 0
        RibbonControlSizeLarge = 1
    End Enum

End Namespace

Namespace Microsoft.Office.Interop.PowerPoint

    Public Enum PpSelectionType
        ppSelectionNone = 0
        ppSelectionSlides = 1
        ppSelectionShapes = 2
        ppSelectionText = 3
    End Enum

    Public Enum PpSlideLayout
        ppLayoutTitleOnly = 11
        ppLayoutBlank = 12
    End Enum

    Public Enum PpSlideShowType
        ppShowTypeSpeaker = 1
        ppShowTypeWindow = 2
        ppShowTypeKiosk = 3
    End Enum

    Public Enum PpSlideShowPointerType
        ppSlideShowPointerNone = 0
        ppSlideShowPointerArrow = 1
        ppSlideShowPointerPen = 2
        ppSlideShowPointerAlwaysHidden = 3
        ppSlideShowPointerAutoArrow = 4
    End Enum

    ''' <summary>A one-based list, read by index or walked with For Each.</summary>
    Public MustInherit Class PowerPointList(Of T)
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As T
            Get
                ' The index always goes through CInt, so a name, which PowerPoint's collections
                ' also accept as an index, fails in this stub.
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        ' A copy is walked, so a timer thread of the add-in may read while the host adds.
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Application
        Public Event WindowActivate(Pres As Presentation, Wn As DocumentWindow)
        Public Event WindowSelectionChange(Sel As Selection)
        Public Event SlideShowBegin(Wn As SlideShowWindow)
        Public Event SlideShowEnd(Pres As Presentation)

        ''' <summary>The host's version; a test may make it an older PowerPoint.</summary>
        Public Property Version As String = "16.0"
        Public Property Left As Single = 0
        Public Property Top As Single = 0
        Public Property Width As Single = 1024
        Public Property Height As Single = 768
        Public ReadOnly Property Presentations As New Presentations(Me)
        Public Property ActiveWindow As DocumentWindow

        Public ReadOnly Property ActivePresentation As Presentation
            Get
                Return If(ActiveWindow Is Nothing, Nothing, ActiveWindow.Presentation)
            End Get
        End Property

        Friend Sub OnWindowActivate(Wn As DocumentWindow)
            ActiveWindow = Wn
            RaiseEvent WindowActivate(Wn.Presentation, Wn)
        End Sub

        Friend Sub OnWindowSelectionChange(Sel As Selection)
            RaiseEvent WindowSelectionChange(Sel)
        End Sub

        Friend Sub OnSlideShowBegin(Wn As SlideShowWindow)
            RaiseEvent SlideShowBegin(Wn)
        End Sub

        Friend Sub OnSlideShowEnd(Pres As Presentation)
            RaiseEvent SlideShowEnd(Pres)
        End Sub
    End Class

    Public Class Presentations
        Inherits PowerPointList(Of Presentation)

        Private ReadOnly _Application As Application

        Friend Sub New(app As Application)
            _Application = app
        End Sub

        Public Function Add() As Presentation
            Dim pres As New Presentation(_Application)
            Items.Add(pres)
            Return pres
        End Function
    End Class

    Public Class Presentation
        Public ReadOnly Property Application As Application
        Public ReadOnly Property Slides As New Slides(Me)
        Public ReadOnly Property Tags As Tags
        Public ReadOnly Property SlideShowSettings As SlideShowSettings
        Public ReadOnly Property Windows As New DocumentWindows
        Public Property SlideShowWindow As SlideShowWindow
        ''' <summary>A change of the slides, shapes, texts or tags clears it, as in PowerPoint.</summary>
        Public Property Saved As Microsoft.Office.Core.MsoTriState = Microsoft.Office.Core.MsoTriState.msoTrue

        Friend Sub New(app As Application)
            Application = app
            Tags = New Tags(Me)
            SlideShowSettings = New SlideShowSettings(Me)
            Windows.Items.Add(New DocumentWindow(Me))
        End Sub

        Friend Sub Changed()
            Saved = Microsoft.Office.Core.MsoTriState.msoFalse
        End Sub

        ''' <summary>Closes the presentation and its window.</summary>
        Public Sub Close()
            ' Only the list entry and the active window are cleared; PowerPoint also raises its
            ' PresentationClose event, which this stub does not have.
            Application.Presentations.Items.Remove(Me)
            If Application.ActiveWindow IsNot Nothing AndAlso Application.ActiveWindow.Presentation Is Me Then Application.ActiveWindow = Nothing
        End Sub
    End Class

    Public Class DocumentWindows
        Inherits PowerPointList(Of DocumentWindow)
    End Class

    Public Class DocumentWindow
        Public ReadOnly Property Presentation As Presentation
        Public ReadOnly Property Selection As New Selection(Me)

        Friend Sub New(pres As Presentation)
            Presentation = pres
        End Sub

        Public Sub Activate()
            Presentation.Application.OnWindowActivate(Me)
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly _Window As DocumentWindow
        Public ReadOnly Property Type As PpSelectionType = PpSelectionType.ppSelectionNone
        Public ReadOnly Property ShapeRange As New ShapeRange

        Friend Sub New(wn As DocumentWindow)
            _Window = wn
        End Sub

        Friend Sub SelectShape(shp As Shape, selType As PpSelectionType)
            ShapeRange.Items.Clear()
            If shp IsNot Nothing Then ShapeRange.Items.Add(shp)
            _Type = selType
            _Window.Presentation.Application.OnWindowSelectionChange(Me)
        End Sub

        Public Sub Unselect()
            SelectShape(Nothing, PpSelectionType.ppSelectionNone)
        End Sub
    End Class

    Public Class ShapeRange
        Inherits PowerPointList(Of Shape)
    End Class

    Public Class Slides
        Inherits PowerPointList(Of Slide)

        Private ReadOnly _Presentation As Presentation

        Friend Sub New(pres As Presentation)
            _Presentation = pres
        End Sub

        ''' <summary>A title-only slide comes with its title placeholder; a blank one is empty.</summary>
        Public Function Add(Index As Integer, Layout As PpSlideLayout) As Slide
            Dim sld As New Slide(_Presentation)
            Items.Insert(Index - 1, sld)
            If Layout = PpSlideLayout.ppLayoutTitleOnly Then sld.Shapes.AddNew(Microsoft.Office.Core.MsoShapeType.msoPlaceholder, True)
            _Presentation.Changed()
            Return sld
        End Function
    End Class

    Public Class Slide
        Public ReadOnly Property Parent As Presentation
        Public ReadOnly Property Shapes As Shapes
        Public ReadOnly Property SlideShowTransition As SlideShowTransition

        Friend Sub New(pres As Presentation)
            Parent = pres
            Shapes = New Shapes(Me)
            SlideShowTransition = New SlideShowTransition
        End Sub

        Public ReadOnly Property SlideIndex As Integer
            Get
                Return Parent.Slides.Items.IndexOf(Me) + 1
            End Get
        End Property
    End Class

    Public Class Shapes
        Inherits PowerPointList(Of Shape)

        Private ReadOnly _Slide As Slide
        Private _LastId As Integer = 1

        Friend Sub New(sld As Slide)
            _Slide = sld
        End Sub

        Friend Function AddNew(shapeType As Microsoft.Office.Core.MsoShapeType, withText As Boolean) As Shape
            _LastId += 1
            Dim shp As New Shape(_Slide, _LastId, shapeType, withText)
            Items.Add(shp)
            _Slide.Parent.Changed()
            Return shp
        End Function

        ''' <summary>
        ''' Orientation, position and size are ignored in this stub; PowerPoint places the text box
        ''' at the given rectangle.
        ''' </summary>
        Public Function AddTextbox(Orientation As Microsoft.Office.Core.MsoTextOrientation, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Return AddNew(Microsoft.Office.Core.MsoShapeType.msoTextBox, True)
        End Function

        ''' <summary>
        ''' The AutoShape type and rectangle are ignored, so every call gives the same kind of
        ''' shape; PowerPoint draws the requested type where it is asked.
        ''' </summary>
        Public Function AddShape(Type As Microsoft.Office.Core.MsoAutoShapeType, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Return AddNew(Microsoft.Office.Core.MsoShapeType.msoAutoShape, True)
        End Function

        ''' <summary>
        ''' The end points are ignored in this stub; PowerPoint draws the line between them.
        ''' </summary>
        Public Function AddLine(BeginX As Single, BeginY As Single, EndX As Single, EndY As Single) As Shape
            Return AddNew(Microsoft.Office.Core.MsoShapeType.msoLine, False)
        End Function

        ''' <summary>A SmartArt graphic keeps its text in its nodes: the shape has no text frame.</summary>
        Public Function AddSmartArt(Layout As Object, Optional Left As Single = 0, Optional Top As Single = 0, Optional Width As Single = -1, Optional Height As Single = -1) As Shape
            Return AddNew(Microsoft.Office.Core.MsoShapeType.msoSmartArt, False)
        End Function
    End Class

    Public Class Shape
        Public ReadOnly Property Parent As Slide
        Public ReadOnly Property Id As Integer
        Public ReadOnly Property Type As Microsoft.Office.Core.MsoShapeType
        Public ReadOnly Property HasTextFrame As Microsoft.Office.Core.MsoTriState
        Public ReadOnly Property TextFrame As TextFrame
        Public ReadOnly Property Tags As Tags
        Public ReadOnly Property PlaceholderFormat As PlaceholderFormat

        Friend Sub New(sld As Slide, shapeId As Integer, shapeType As Microsoft.Office.Core.MsoShapeType, withText As Boolean)
            Parent = sld
            Id = shapeId
            Type = shapeType
            Tags = New Tags(sld.Parent)
            HasTextFrame = If(withText, Microsoft.Office.Core.MsoTriState.msoTrue, Microsoft.Office.Core.MsoTriState.msoFalse)
            If withText Then TextFrame = New TextFrame(Me)
            ' A placeholder made by a layout holds a text autoshape, such as a title.
            If shapeType = Microsoft.Office.Core.MsoShapeType.msoPlaceholder Then PlaceholderFormat = New PlaceholderFormat With {.ContainedType = Microsoft.Office.Core.MsoShapeType.msoAutoShape}
        End Sub

        Public Sub [Select]()
            Parent.Parent.Windows(1).Selection.SelectShape(Me, PpSelectionType.ppSelectionShapes)
        End Sub
    End Class

    Public Class PlaceholderFormat
        Public Property ContainedType As Microsoft.Office.Core.MsoShapeType
    End Class

    Public Class TextFrame
        Public ReadOnly Property TextRange As TextRange

        Friend Sub New(shp As Shape)
            TextRange = New TextRange(shp)
        End Sub
    End Class

    Public Class TextRange
        Private ReadOnly _Shape As Shape
        Private _Text As String = ""

        Friend Sub New(shp As Shape)
            _Shape = shp
        End Sub

        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(value As String)
                _Text = value
                _Shape.Parent.Parent.Changed()
            End Set
        End Property

        ''' <summary>Puts the cursor into the text: a text selection in its shape.</summary>
        Public Sub [Select]()
            _Shape.Parent.Parent.Windows(1).Selection.SelectShape(_Shape, PpSelectionType.ppSelectionText)
        End Sub
    End Class

    ''' <summary>Name and value pairs; PowerPoint stores the names upper-cased.</summary>
    Public Class Tags
        Private ReadOnly _Presentation As Presentation
        Private ReadOnly _Names As New List(Of String)
        Private ReadOnly _Values As New List(Of String)

        Friend Sub New(pres As Presentation)
            _Presentation = pres
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _Names.Count
            End Get
        End Property

        Public Function Name(Index As Integer) As String
            Return _Names(Index - 1)
        End Function

        Public Function Value(Index As Integer) As String
            Return _Values(Index - 1)
        End Function

        Public Sub Add(Name As String, Value As String)
            Delete(Name)
            _Names.Add(Name.ToUpper())
            _Values.Add(Value)
            _Presentation.Changed()
        End Sub

        Public Sub Delete(Name As String)
            Dim i As Integer = _Names.IndexOf(Name.ToUpper())
            If i < 0 Then Return
            _Names.RemoveAt(i)
            _Values.RemoveAt(i)
            _Presentation.Changed()
        End Sub
    End Class

    Public Class SlideShowTransition
        Public Property Hidden As Microsoft.Office.Core.MsoTriState = Microsoft.Office.Core.MsoTriState.msoFalse
        Public Property AdvanceOnClick As Microsoft.Office.Core.MsoTriState = Microsoft.Office.Core.MsoTriState.msoTrue
        Public Property AdvanceOnTime As Microsoft.Office.Core.MsoTriState = Microsoft.Office.Core.MsoTriState.msoFalse
        Public Property AdvanceTime As Single
    End Class

    Public Class SlideShowSettings
        Private ReadOnly _Presentation As Presentation
        Public Property ShowType As PpSlideShowType = PpSlideShowType.ppShowTypeSpeaker
        Public Property LoopUntilStopped As Microsoft.Office.Core.MsoTriState = Microsoft.Office.Core.MsoTriState.msoFalse

        Friend Sub New(pres As Presentation)
            _Presentation = pres
        End Sub

        ''' <summary>Starts the show on the first slide and raises SlideShowBegin.</summary>
        Public Function Run() As SlideShowWindow
            ' ShowType, LoopUntilStopped and the slides' Hidden flags do not change what Run does
            ' here; PowerPoint runs the show according to these settings.
            Dim wn As New SlideShowWindow(_Presentation)
            _Presentation.SlideShowWindow = wn
            _Presentation.Application.OnSlideShowBegin(wn)
            Return wn
        End Function
    End Class

    Public Class SlideShowWindow
        Public ReadOnly Property Presentation As Presentation
        Public ReadOnly Property View As SlideShowView

        Friend Sub New(pres As Presentation)
            Presentation = pres
            View = New SlideShowView(Me)
        End Sub
    End Class

    Public Class SlideShowView
        Private ReadOnly _Window As SlideShowWindow
        Public Property PointerType As PpSlideShowPointerType = PpSlideShowPointerType.ppSlideShowPointerAutoArrow
        Public ReadOnly Property CurrentShowPosition As Integer = 1

        Friend Sub New(wn As SlideShowWindow)
            _Window = wn
        End Sub

        Public Sub GotoSlide(Index As Integer, Optional ResetSlide As Microsoft.Office.Core.MsoTriState = Microsoft.Office.Core.MsoTriState.msoTrue)
            ' Only the stored position changes, and ResetSlide is ignored; PowerPoint also moves
            ' the running show to that slide.
            _CurrentShowPosition = Index
        End Sub

        ''' <summary>Ends the show and raises SlideShowEnd.</summary>
        Public Sub [Exit]()
            Dim pres As Presentation = _Window.Presentation
            pres.SlideShowWindow = Nothing
            pres.Application.OnSlideShowEnd(pres)
        End Sub
    End Class

End Namespace
