Imports System.Reflection
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Ribbon
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>
''' The host's part, done once for all tests, since the add-in can be loaded once a process: the
''' PowerPoint stand-in with a presentation, and CP10 loaded through the runtime stand-in as
''' PowerPoint loads it. What the load showed and left on the ribbon is kept for its own test.
''' </summary>
Public Class Host
    Public Shared ReadOnly DataFolder As String = Path.Combine(Path.GetTempPath(), "cp10-tests-" & Process.GetCurrentProcess().Id)
    Public ReadOnly PowerPoint As New PowerPoint.Application
    Public ReadOnly AddIn As CP10
    Public ReadOnly LoadMessages As List(Of String)
    Public ReadOnly RibbonAtLoad As Dictionary(Of String, String)

    Public Sub New()
        ' The support library logs under the user's local application data: here, a folder of the run.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", DataFolder)
        PowerPoint.Presentations.Add()
        Using user As New User
            AddIn = CType(AddInBase.Load(GetType(CP10).Assembly, PowerPoint), CP10)
            LoadMessages = user.Seen
        End Using
        RibbonAtLoad = Ribbon.Tabs.SelectMany(Function(t) t.Groups).SelectMany(Function(g) g.Items).ToDictionary(Function(c) c.Name, AddressOf Describe)
    End Sub

    Public ReadOnly Property Ribbon As Ribbon1
        Get
            Return Globals.Ribbons.Ribbon1
        End Get
    End Property

    ''' <summary>A control as the user sees it: enabled, its checked state or text, its list.</summary>
    Public Shared Function Describe(control As RibbonControl) As String
        Dim state As String = If(control.Enabled, "on", "off")
        If TypeOf control Is RibbonCheckBox Then state &= " " & CType(control, RibbonCheckBox).Checked
        If TypeOf control Is RibbonComboBox Then
            Dim combo = CType(control, RibbonComboBox)
            state &= " " & combo.Text & " " & combo.Items.First().Label & "-" & combo.Items.Last().Label
        End If
        Return state
    End Function

    ''' <summary>A new presentation whose window the user activates, with slides as given.</summary>
    Public Function NewPresentation(ParamArray slideLayouts() As PowerPoint.PpSlideLayout) As PowerPoint.Presentation
        Dim pres As PowerPoint.Presentation = PowerPoint.Presentations.Add()
        For Each slideLayout In slideLayouts
            pres.Slides.Add(pres.Slides.Count + 1, slideLayout)
        Next
        pres.Windows(1).Activate()
        Return pres
    End Function

    ''' <summary>Everything the support library has logged in this run.</summary>
    Public Shared Function Log() As String
        Return String.Concat(Directory.GetFiles(DataFolder, "*.log", SearchOption.AllDirectories).Select(AddressOf File.ReadAllText))
    End Function
End Class

<CollectionDefinition("Host")>
Public Class HostCollection
    Implements ICollectionFixture(Of Host)
End Class

''' <summary>
''' Answers the modal windows the add-in opens, as a user would: a Windows Forms timer on the test's
''' thread finds each new window, notes its title and message, and lets Answer act on it (by
''' default it presses the window's first button).
''' </summary>
Public Class User
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly _Answer As Action(Of Form)
    Private ReadOnly _Answered As New HashSet(Of Form)
    Private WithEvents Clock As New Timer With {.Interval = 50}

    Public Sub New(Optional answer As Action(Of Form) = Nothing)
        _Answer = If(answer, Sub(f) Press(f, Nothing))
        Clock.Start()
    End Sub

    Private Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso Not _Answered.Contains(x)).ToList()
            _Answered.Add(f)
            Dim message = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Seen.Add(f.Text & ": " & If(message Is Nothing, "", message.GetValue(f)))
            _Answer(f)
        Next
    End Sub

    ''' <summary>Presses the button with this text, or the first button for Nothing.</summary>
    Public Shared Sub Press(window As Form, buttonText As String)
        Buttons(window).First(Function(b) buttonText Is Nothing OrElse b.Text = buttonText).PerformClick()
    End Sub

    Public Shared Function Buttons(parent As Control) As IEnumerable(Of Button)
        Return parent.Controls.OfType(Of Button)().Concat(parent.Controls.Cast(Of Control)().SelectMany(AddressOf Buttons))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Stop()
        Clock.Dispose()
    End Sub
End Class
