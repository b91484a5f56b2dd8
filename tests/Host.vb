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
        RibbonAtLoad = Controls().ToDictionary(Function(c) c.Name, AddressOf Describe)
    End Sub

    Public ReadOnly Property Ribbon As Ribbon1
        Get
            Return Globals.Ribbons.Ribbon1
        End Get
    End Property

    ''' <summary>A control as the user sees it: enabled, its checked state or text, its list.</summary>
    Public Function Describe(control As RibbonControl) As String
        Dim state As String = If(control.Enabled, "on", "off")
        If TypeOf control Is RibbonCheckBox Then state &= " " & CType(control, RibbonCheckBox).Checked
        If TypeOf control Is RibbonComboBox Then
            Dim combo = CType(control, RibbonComboBox)
            state &= " " & combo.Text & " " & combo.Items.First().Label & "-" & combo.Items.Last().Label
        End If
        Return state
    End Function

    ''' <summary>The ribbon's controls, separators aside.</summary>
    Private Function Controls() As IEnumerable(Of RibbonControl)
        Return Ribbon.Tabs.SelectMany(Function(t) t.Groups).SelectMany(Function(g) g.Items).Where(Function(c) Not TypeOf c Is RibbonSeparator)
    End Function

    ''' <summary>The ribbon's controls a user can use now.</summary>
    Public Function EnabledControls() As String()
        Return Controls().Where(Function(c) c.Enabled).Select(Function(c) c.Name).ToArray()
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

    ''' <summary>A text box marked as counter by the add-in's own shape class.</summary>
    Public Function CounterBox(sld As PowerPoint.Slide, text As String) As PowerPoint.Shape
        Dim box As PowerPoint.Shape = sld.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, 0, 0, 100, 50)
        box.TextFrame.TextRange.Text = text
        Dim counter As New CounterPointShape(box) With {.CounterPointEnabled = True}
        Return box
    End Function

    ''' <summary>
    ''' Starts the slide show as the user does; the messages it shows are answered and returned (here
    ''' one at least for a counter show, since the mouse poll needs Windows).
    ''' </summary>
    Public Function StartShow(pres As PowerPoint.Presentation) As List(Of String)
        Using user As New User
            pres.SlideShowSettings.Run()
            Return user.Seen
        End Using
    End Function

    ''' <summary>A user's click behind the licence: the control is enabled first.</summary>
    Public Sub Click(control As RibbonControl)
        control.Enabled = True
        CObj(control).PerformClick()
    End Sub

    ''' <summary>A user's typing behind the licence: the combo box is enabled first.</summary>
    Public Sub TypeInto(combo As RibbonComboBox, text As String)
        combo.Enabled = True
        combo.TypeText(text)
    End Sub

    ''' <summary>A one-second wave file.</summary>
    Public Function MakeWave(fileName As String) As String
        Directory.CreateDirectory(Path.GetDirectoryName(fileName))
        Using w As New BinaryWriter(File.Create(fileName))
            w.Write("RIFF".ToCharArray()) : w.Write(36 + 16000) : w.Write("WAVEfmt ".ToCharArray())
            w.Write(16) : w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(16000) : w.Write(CShort(2)) : w.Write(CShort(16))
            w.Write("data".ToCharArray()) : w.Write(16000) : w.Write(New Byte(15999) {})
        End Using
        Return fileName
    End Function

    ''' <summary>
    ''' Whether the action plays a sound within a few seconds: stubs/asound.conf writes what is
    ''' played to this file, anew for each sound.
    ''' </summary>
    Public Function PlaysSound(action As Action) As Boolean
        Const played As String = "/tmp/cp10-played-sound.raw"
        My.Computer.Audio.Stop()
        File.Delete(played)
        action()
        For i = 1 To 50
            If File.Exists(played) AndAlso New FileInfo(played).Length > 0 Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>
    ''' Runs the check while these wave files stand in the user's documents, each given by its
    ''' folders and name, and removes afterwards what it made there.
    ''' </summary>
    Public Sub InDocuments(check As Action, ParamArray files As String()())
        Dim documents As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim made As New List(Of String)
        Try
            For Each parts In files
                For i = 1 To parts.Length
                    Dim target As String = Path.Combine({documents}.Concat(parts.Take(i)).ToArray())
                    If Directory.Exists(target) OrElse File.Exists(target) Then Continue For
                    made.Add(target)
                    If i < parts.Length Then Directory.CreateDirectory(target) Else MakeWave(target)
                Next
            Next
            check()
        Finally
            For Each target In Enumerable.Reverse(made)
                If File.Exists(target) Then File.Delete(target) Else Directory.Delete(target)
            Next
        End Try
    End Sub

    ''' <summary>Everything the support library has logged in this run.</summary>
    Public Function Log() As String
        Return String.Concat(Directory.GetFiles(DataFolder, "*.log", SearchOption.AllDirectories).Select(AddressOf File.ReadAllText))
    End Function
End Class

<CollectionDefinition("Host")>
Public Class HostCollection
    Implements ICollectionFixture(Of Host)
End Class

''' <summary>
''' Answers the windows the add-in opens, as a user would: a Windows Forms timer on the test's
''' thread takes the window on top, notes its title and message, and presses the button that
''' Answer names (it may fill the window first); by default the window's first button.
''' </summary>
Public Class User
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly _Answer As Func(Of Form, String)
    Private _Pressing As Boolean
    Private WithEvents Clock As New Timer With {.Interval = 50}

    Public Sub New(answer As Func(Of Form, String))
        _Answer = answer
        Clock.Start()
    End Sub

    ''' <summary>Presses these buttons, one a window, in turn; then each window's first button.</summary>
    Public Sub New(ParamArray presses() As String)
        Me.New(InTurn(presses))
    End Sub

    Private Shared Function InTurn(presses() As String) As Func(Of Form, String)
        Dim queue As New Queue(Of String)(presses)
        Return Function(window) If(queue.Count > 0, queue.Dequeue(), Nothing)
    End Function

    Private Sub Clock_Tick(sender As Object, e As EventArgs) Handles Clock.Tick
        Dim window = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.DialogResult = DialogResult.None)
        If window Is Nothing OrElse _Pressing Then Return
        Dim message = window.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Seen.Add(window.Text & ": " & If(message Is Nothing, "", message.GetValue(window)))
        Dim buttonText As String = _Answer(window)
        ' Pressed once this tick is over, so a window that the press opens is answered too.
        _Pressing = True
        window.BeginInvoke(New MethodInvoker(
            Sub()
                _Pressing = False
                Buttons(window).First(Function(b) buttonText Is Nothing OrElse b.Text = buttonText).PerformClick()
            End Sub))
    End Sub

    ''' <summary>Types a file name into a file dialog; its button to press is Open.</summary>
    Public Shared Function ChooseFile(window As Form, fileName As String) As String
        window.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
        Return "Open"
    End Function

    Public Shared Function Buttons(parent As Control) As IEnumerable(Of Button)
        Return parent.Controls.OfType(Of Button)().Concat(parent.Controls.Cast(Of Control)().SelectMany(AddressOf Buttons))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Clock.Stop()
        Clock.Dispose()
    End Sub
End Class
