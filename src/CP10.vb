' Turns a PowerPoint slide show into a kiosk-style counter display. Left, right and middle mouse
' clicks during the show raise, lower or set a shared counter. The add-in class starts the
' licensing and logging library, keeps the ribbon in step with the active presentation and
' selection, and reacts to slide-show begin and end. At show begin it collects the counter shapes
' and slides, forces unattended playback settings, and starts two one-shot timers. Those timers
' run on pool threads and share the SlideShow_ fields with the click handlers and a background
' worker. SlideShowEnd stops the timers and puts back the presentation's Saved flag.
Imports PresentationPoint.Library
Imports System.ComponentModel
Imports Office = Microsoft.Office.Core
Imports System.Threading
Imports System.Timers
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Office.Core

''' <summary>
''' Host entry point for the add-in. The generated members below bring up the runtime pieces in a
''' fixed order. The event handlers further down depend on Application and CustomTaskPanes already
''' being set by then.
''' </summary>
<Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObject(0), _
 Global.System.Security.Permissions.PermissionSet(Global.System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public NotInheritable Class CP10
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Created in InitializeControls and disposed in OnShutdown. BeginInitialization and
    ''' EndInitialization bracket its setup.
    ''' </summary>
    Friend WithEvents CustomTaskPanes As Microsoft.Office.Tools.CustomTaskPaneCollection

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0")> _
    Friend WithEvents Application As Microsoft.Office.Interop.PowerPoint.Application

    ''' <summary>
    ''' One-shot poll of the mouse buttons during a counter show. It is re-armed from its own
    ''' Elapsed handler, so two polls never overlap.
    ''' </summary>
    Private WithEvents tmrMouseEvents As System.Timers.Timer
    ''' <summary>
    ''' One-shot idle check, created only when the presentation asks to hide counter slides after a
    ''' number of idle seconds. It is re-armed after each check.
    ''' </summary>
    Private WithEvents tmrCounterIdle As System.Timers.Timer

    ''' <summary>
    ''' Window of the running counter show. JumpToFirstCounterSlide, HideCounterSlides and the
    ''' middle-click dialog use it to move the show and change the pointer.
    ''' </summary>
    Private SlideShow_Window As PowerPoint.SlideShowWindow
    ''' <summary>
    ''' Presentation's Saved flag as it was before the show settings were forced. SlideShowEnd
    ''' writes it back so those changes do not leave the file marked as modified.
    ''' </summary>
    Private SlideShow_SaveState As Boolean
    ''' <summary>
    ''' Every text-capable shape marked as a counter, keyed "slideIndex | shapeId", for example "3 |
    ''' 257". Keys have to be unique because Collection.Add throws on a duplicate key.
    ''' </summary>
    Private SlideShow_CounterShapes As Collection
    ''' <summary>
    ''' Slides holding at least one counter shape, keyed by slide index and added in slide order.
    ''' Its first item is therefore the lowest-numbered counter slide.
    ''' </summary>
    Private SlideShow_CounterSlides As Collection
    ''' <summary>
    ''' Time of the last counter change or hide. The idle timer measures elapsed seconds from it,
    ''' and it is reset to Now when a counter show starts.
    ''' </summary>
    Private SlideShow_LastCounterUpdate As Date = Now

    ''' <summary>
    ''' These values are passed straight to GetAsyncKeyState as virtual-key codes. The first three
    ''' are the Windows codes for the left, right and middle mouse buttons.
    ''' </summary>
    Friend Enum MouseButtons
        LeftButton = 1
        RightButton = 2
        MiddleButton = 4
        F2 = 71
    End Enum

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Factory, ByVal serviceProvider As Global.System.IServiceProvider)
        ' Globals.Factory is set here, before the host calls Initialize. InitializeControls needs
        ' it to create the task pane collection.
        MyBase.New(factory, serviceProvider, "AddIn", "ThisAddIn")
        Globals.Factory = factory
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        ' Every PowerPoint event handled below comes through this WithEvents reference. Assigning
        ' it is what hooks them up.
        Me.Application = Me.GetHostItem(Of Microsoft.Office.Interop.PowerPoint.Application)(GetType(Microsoft.Office.Interop.PowerPoint.Application), "Application")
        Globals.CP10 = Me
        Global.System.Windows.Forms.Application.EnableVisualStyles()
        ' Order matters here: cached data is filled first, then controls are created, then
        ' components, then data. Each step may use what the steps before it set up.
        Me.InitializeCachedData()
        Me.InitializeControls()
        Me.InitializeComponents()
        Me.InitializeData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub FinishInitialization()
        Me.OnStartup()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub InitializeDataBindings()
        Me.BeginInitialization()
        Me.BindToData()
        Me.EndInitialization()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeCachedData()
        ' If there is no data host there is no cache to restore, so the method returns without
        ' doing anything.
        If (Me.DataHost Is Nothing) Then
            Return
        End If
        If Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub BindToData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StartCaching(ByVal MemberName As String)
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub BeginInitialization()
        ' Initialization is opened for the add-in first and then for the task panes.
        ' EndInitialization closes them in the reverse order.
        Me.BeginInit()
        Me.CustomTaskPanes.BeginInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub EndInitialization()
        Me.CustomTaskPanes.EndInit()
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeControls()
        Me.CustomTaskPanes = Globals.Factory.CreateCustomTaskPaneCollection(Nothing, Nothing, "CustomTaskPanes", "CustomTaskPanes", Me)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub InitializeComponents()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Protected Overrides Sub OnShutdown()
        ' The task panes are disposed before the base shutdown runs, while the host objects they
        ' belong to are still alive.
        CType(Me.CustomTaskPanes, Global.System.IDisposable).Dispose()
        MyBase.OnShutdown()
    End Sub

    Private Sub ThisAddIn_Startup() Handles Me.Startup
        _Startup()
    End Sub
    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown
        _Shutdown()
    End Sub

    ''' <summary>
    ''' Startup in four stages: configure the library, log and check the PowerPoint version, set up
    ''' and test licensing, then customise and refresh the ribbon. Everything sits inside one Try,
    ''' so an exception in any stage skips the rest of startup and shows nothing to the user.
    ''' </summary>
    Friend Sub _Startup()

        Try

            PPLIB = New PresentationPoint.Library.Application
            With PPLIB
                .Company = _ProgramCompany
                .ProgramName = _ProgramName
                .Version = My.Application.Info.Version.ToString
                .Logging.LogDeleteThreshold = 15
                .OEMProductLongName = _ProgramName
                .OEMProductName = _ProgramGroupName
                .OEMAboutDisableOrderButton = Not _ProductCapabilities_AboutShowOrderButton
                .OEMAboutDisableActivateButton = Not _ProductCapabilities_AboutShowActivateButton
                .OEMAboutDisableUnlockButton = Not _ProductCapabilities_AboutShowDeactivateButton
                ' CodeBase is a URI string. Turning it into a Uri and taking LocalPath gives a
                ' normal file-system path to the assembly's folder.
                Dim u As New Uri(Reflection.Assembly.GetExecutingAssembly.CodeBase)
                Dim pFolder As String = Path.GetDirectoryName(u.LocalPath)
                Dim pAboutImage As String = Path.Combine(pFolder, "About.png")
                ' The About image is optional. The library only gets a path when the file is
                ' really present next to the assembly.
                If File.Exists(pAboutImage) Then
                    .OEMAboutImage = pAboutImage
                End If

                Try
                    ' The SyncLock on the library's logging object keeps this write from running
                    ' alongside other writes made under the same lock.
                    SyncLock PPLIB.Logging
                        LogMessageToFile("Starting " & _ProgramName)
                    End SyncLock
                Catch ex As Exception
                End Try

                Try
                    LogMessageToFile("Microsoft PowerPoint version: " & Globals.CP10.Application.Version)
                    ' An unsupported PowerPoint version is logged and reported, but startup still
                    ' goes on. SetControls then disables the ribbon controls instead.
                    If PowerPointVersionOK() = False Then
                        Dim tMsg As String = "This version of " & _ProgramGroupName & " does not support your version of Microsoft PowerPoint. Check your installation. "
                        LogMessageToFile(tMsg)
                        MsgBox(tMsg, MsgBoxStyle.Critical, _ProgramName)
                    End If
                Catch ex As Exception
                End Try

                With PPLIB.Licensing

                    .password = "<license-password>"
                    ' With no product code configured, the code does not assign one and skips the
                    ' whole license check below.
                    If _ProductCode <> "" Then .ProductCode = _ProductCode
                    .ProductName = PPLIB.ProgramName
                    .ProductVersion = My.Application.Info.Version.ToString
                    .Language = _Language

                    If _ProductCode <> "" Then
                        ' A licensed install is tested before demo mode, so when both are true
                        ' only "Licensed" is logged.
                        If .IsLicensed Then
                            SyncLock PPLIB.Logging
                                LogMessageToFile("Licensed")
                            End SyncLock
                        ElseIf .IsDemo Then
                            SyncLock PPLIB.Logging
                                LogMessageToFile("Demo mode")
                            End SyncLock
                        Else
                            ' An unlicensed and non-demo install is written to the application log
                            ' and the log file, then reported in a message box. Startup continues,
                            ' and SetControls later disables the counter controls. Each write has
                            ' its own Try so that one failing write does not stop the others.
                            Try
                                Dim LogEntry As String = "License problem or period expired."
                                Try
                                    My.Application.Log.WriteEntry(LogEntry)
                                Catch ex As Exception
                                End Try
                                Try
                                    SyncLock PPLIB.Logging
                                        LogMessageToFile(LogEntry)
                                    End SyncLock
                                Catch ex As Exception
                                End Try
                                MsgBox(LogEntry, MsgBoxStyle.Exclamation, _ProgramName)
                            Catch ex As Exception
                            End Try
                        End If

                    End If

                End With

            End With

            ' The ribbon label is set before SetControls. SetControls then decides which ribbon
            ' controls are enabled.
            CustomizeRibbon()
            SetControls()

            SyncLock PPLIB.Logging
                LogMessageToFile("Startup finished")
            End SyncLock

        Catch ex As Exception
        End Try

    End Sub
    Friend Sub _Shutdown()
        Try
            SyncLock PPLIB.Logging
                ' The shutdown log entry is inside its own Try, so a failing log write does not
                ' disturb the host's shutdown.
                LogMessageToFile("DataPoint shutdown")
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CustomizeRibbon()
        Try
            With Globals.Ribbons.Ribbon1
                ' Hands this add-in object to the ribbon through the ribbon's EventHandler
                ' property.
                .EventHandler = Me
                ' Application.Version looks like "16.0". Splitting on "." and taking the first
                ' part gives "16", which becomes the major version 16.
                Dim strMajorVersion As String = Globals.CP10.Application.Version.Split(".")(0)
                ' For major versions below 15 the tab label is used as it is. From 15 upward it is
                ' upper-cased.
                If CInt(strMajorVersion) < 15 Then
                    .TabCounterPoint.Label = _ProgramGroupName
                Else
                    .TabCounterPoint.Label = _ProgramGroupName.ToUpper
                End If
            End With ' Ribbon1
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Compares the host's major version with _SupportedPowerPointVersion as a lower bound. Any
    ''' version at or above it passes. A Version string that does not parse throws here, and the
    ''' caller handles that.
    ''' </summary>
    Friend Function PowerPointVersionOK() As Boolean

        Dim strMajorVersion As String = Globals.CP10.Application.Version.Split(".")(0)
        If CInt(strMajorVersion) >= _SupportedPowerPointVersion Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Each time a window is activated, the presentation's counter settings are loaded fresh into a
    ''' new object. LoadToRibbon runs before SetControls because SetControls reads ribbon check
    ''' states, such as the Save to Database box, to decide what to enable.
    ''' </summary>
    Private Sub Application_WindowActivate(Pres As PowerPoint.Presentation, Wn As PowerPoint.DocumentWindow) Handles Application.WindowActivate
        Try
            _PresentationProperties = New CounterPointPresentation(Pres)
            _PresentationProperties.LoadToRibbon()
            SetControls()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
        End Try

    End Sub
    ''' <summary>
    ''' Refreshes the ribbon so the Use as Counter box shows the state of the newly selected shape.
    ''' </summary>
    Private Sub Application_WindowSelectionChange(Sel As PowerPoint.Selection) Handles Application.WindowSelectionChange
        SetControls()
    End Sub
    ''' <summary>
    ''' Runs only when the active presentation has counters enabled. It records the saved state,
    ''' collects the counter shapes and slides, and fixes the starting counter value. It then forces
    ''' unattended playback and starts the click poll and, when configured, the idle timer.
    ''' </summary>
    Private Sub Application_SlideShowBegin(Wn As PowerPoint.SlideShowWindow) Handles Application.SlideShowBegin
        Try
            If _PresentationProperties IsNot Nothing Then
                With _PresentationProperties
                    If .CounterPointEnabled Then
                        SlideShow_Window = Wn
                        SlideShow_SaveState = Wn.Presentation.Saved
                        SlideShow_CounterShapes = New Collection
                        SlideShow_CounterSlides = New Collection
                        For Each s As PowerPoint.Slide In Wn.Presentation.Slides
                            For Each p As PowerPoint.Shape In s.Shapes
                                Dim cp As New CounterPointShape(p)
                                ' A shape is collected only if it is marked as a counter and also
                                ' has a text frame. Marked shapes without text are left out.
                                If cp.CounterPointEnabled And p.HasTextFrame Then
                                    SlideShow_CounterShapes.Add(p, s.SlideIndex.ToString & " | " & p.Id.ToString)
                                    ' The Contains check stops a second counter shape on the same
                                    ' slide from adding that slide twice. A duplicate key would
                                    ' make Collection.Add throw.
                                    If SlideShow_CounterSlides.Contains(s.SlideIndex.ToString) = False Then
                                        SlideShow_CounterSlides.Add(s, s.SlideIndex.ToString)
                                    End If
                                End If
                            Next ' p
                        Next ' s
                        ' BeginSlideShow runs before the counter value is set, whether the value
                        ' comes from the reset or from the database.
                        .BeginSlideShow()
                        ' Reset takes priority. The value is read from the database only when the
                        ' counter is not reset at show start, saving is on, and the database file
                        ' exists.
                        If .ResetCounterWhenSlideShowStarts = True Then
                            .CounterValue = .CounterMinimumValue
                        Else
                            If _PresentationProperties.SaveToDatabase Then
                                If File.Exists(_PresentationProperties.Database) Then
                                    Try
                                        Dim oCon As OleDbConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & _PresentationProperties.Database & ";")
                                        Dim oCmd As OleDbCommand = New OleDbCommand()
                                        oCon.Open()
                                        oCmd.Connection = oCon
                                        oCmd.CommandType = CommandType.Text
                                        ' Only the first row of TblCounter is read. Its Value
                                        ' column becomes the starting counter. When the table is
                                        ' empty or the value is null, the current value is kept.
                                        oCmd.CommandText = "SELECT TOP 1 * FROM [TblCounter]"
                                        Dim oTable As DataTable = New DataTable
                                        Dim oAdapter As OleDbDataAdapter = New OleDbDataAdapter(oCmd)
                                        oAdapter.FillSchema(oTable, SchemaType.Source)
                                        oAdapter.Fill(oTable)
                                        If oTable.Rows.Count > 0 Then
                                            If IsDBNull(oTable.Rows(0).Item("Value")) = False Then
                                                .CounterValue = oTable.Rows(0).Item("Value")
                                            End If
                                        End If
                                        oCon.Close()
                                        oCmd.Dispose()
                                        oAdapter.Dispose()
                                        oTable.Dispose()
                                        oCon.Dispose()
                                    Catch ex As Exception
                                        ' Static keeps FirstTime across calls. A failed database
                                        ' read is therefore reported once per session, and later
                                        ' failures are ignored.
                                        Static FirstTime As Boolean = False
                                        If FirstTime = False Then
                                            FirstTime = True
                                            MsgBox("Could not read counter from database " & _PresentationProperties.Database & "! " & ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
                                        End If
                                    End Try
                                End If ' File.Exists(_PresentationProperties.Database)
                            End If ' _PresentationProperties.SaveToDatabase
                        End If ' .ResetCounterWhenSlideShowStarts

                        ' In kiosk mode PowerPoint ignores clicks for advancing. That leaves the
                        ' mouse buttons free for the counter poll.
                        If Wn.Presentation.SlideShowSettings.ShowType <> PowerPoint.PpSlideShowType.ppShowTypeKiosk Then Wn.Presentation.SlideShowSettings.ShowType = PowerPoint.PpSlideShowType.ppShowTypeKiosk

                        ' The show loops until it is stopped, so it keeps cycling without anyone
                        ' attending it.
                        If Wn.Presentation.SlideShowSettings.LoopUntilStopped <> True Then Wn.Presentation.SlideShowSettings.LoopUntilStopped = True

                        ' The pointer stays hidden during the show. MouseClickedMiddle shows it
                        ' only while its dialog is open.
                        If Wn.View.PointerType <> PowerPoint.PpSlideShowPointerType.ppSlideShowPointerAlwaysHidden Then
                            Wn.View.PointerType = PowerPoint.PpSlideShowPointerType.ppSlideShowPointerAlwaysHidden
                        End If
                        For Each s As PowerPoint.Slide In Wn.Presentation.Slides

                            ' Slides advance only on time, never on click. A slide with no advance
                            ' time gets 30 seconds so the loop keeps moving. Slides that already
                            ' have a time keep it.
                            If s.SlideShowTransition.AdvanceOnClick <> Office.MsoTriState.msoFalse Then s.SlideShowTransition.AdvanceOnClick = Office.MsoTriState.msoFalse
                            If s.SlideShowTransition.AdvanceOnTime <> Office.MsoTriState.msoTrue Then s.SlideShowTransition.AdvanceOnTime = Office.MsoTriState.msoTrue
                            If s.SlideShowTransition.AdvanceTime = 0 Then s.SlideShowTransition.AdvanceTime = 30

                        Next ' s

                    Else
                        ' A show without counters is left as it is: its clicks are PowerPoint's,
                        ' so neither the mouse poll nor the idle timer starts.
                        Exit Sub
                    End If

                    ' The first poll fires 50 ms after the show starts. AutoReset is off, so each
                    ' later poll is started again by the Elapsed handler.
                    tmrMouseEvents = New System.Timers.Timer
                    With tmrMouseEvents
                        .Interval = 50
                        .AutoReset = False
                        .Start()
                    End With

                    ' The idle timer is created only when hiding is switched on and the idle limit
                    ' is above zero. It checks the idle time about once per second.
                    If _PresentationProperties.HideCounterSlidesAfterIdleTime AndAlso _PresentationProperties.HideCounterSlidesAfter > 0 Then
                        tmrCounterIdle = New System.Timers.Timer
                        With tmrCounterIdle
                            .Interval = 1000
                            .AutoReset = False
                            .Start()
                        End With

                    End If ' .HideCounterSlidesAfterIdleTime
                    ' The idle clock starts when the show starts, not when the add-in was loaded.
                    SlideShow_LastCounterUpdate = Now

                    ' GetAsyncKeyState reports a button that was pressed since the previous call.
                    ' These calls clear that state, so the click that started the show is not
                    ' counted as a counter change.
                    GetAsyncKeyState(MouseButtons.LeftButton)
                    GetAsyncKeyState(MouseButtons.RightButton)
                    GetAsyncKeyState(MouseButtons.MiddleButton)

                End With ' _PresentationProperties
            End If ' _PresentationProperties IsNot Nothing

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
        End Try

    End Sub
    ''' <summary>
    ''' Stops and disposes both timers if they were created. This still happens when counters were
    ''' not enabled for this show.
    ''' </summary>
    Private Sub Application_SlideShowEnd(Pres As PowerPoint.Presentation) Handles Application.SlideShowEnd
        Try
            If _PresentationProperties IsNot Nothing Then
                With _PresentationProperties
                    If tmrMouseEvents IsNot Nothing Then
                        tmrMouseEvents.Stop()
                        tmrMouseEvents.Dispose()
                    End If ' Not tmrMouseEvents Is Nothing
                    If tmrCounterIdle IsNot Nothing Then
                        tmrCounterIdle.Stop()
                        tmrCounterIdle.Dispose()
                    End If ' Not tmrCounterIdle Is Nothing
                    ' EndSlideShow runs before the Saved flag is restored. Restoring the flag
                    ' hides the forced show-setting changes from the save prompt.
                    .EndSlideShow()
                    If .CounterPointEnabled Then
                        Pres.Saved = SlideShow_SaveState
                    End If
                End With
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the counter ribbon in three steps. An unsupported host disables everything and
    ''' returns. Otherwise enabling follows the current selection. Finally, an install that is
    ''' neither licensed nor in demo mode has its counter controls turned off again.
    ''' </summary>
    Friend Sub SetControls()
        Try

            Dim sShape As PowerPoint.Shape = Nothing
            Dim pSel As PowerPoint.Selection = Nothing

            If PowerPointVersionOK() = False Then
                With Globals.Ribbons.Ribbon1
                    .CheckBoxUseAsCounter.Enabled = False
                    .CheckBoxResetCounterAtSlideShowStart.Enabled = False
                    .ComboBoxMinimum.Enabled = False
                    .ComboBoxMaximum.Enabled = False
                    .ComboBoxCurrentValue.Enabled = False
                    .CheckBoxSaveToDatabase.Enabled = False
                    .ButtonSetDatabase.Enabled = False
                    .CheckBoxHideCounterSlidesAfterIdleTime.Enabled = False
                    .ComboBoxHideAfterSeconds.Enabled = False
                    .CheckBoxOnCounterUpdateJumpToFirstSlide.Enabled = False
                    .CheckBoxPlayNotificationSound.Enabled = False
                    .ButtonSetSound.Enabled = False
                    .ButtonTestSound.Enabled = False
                    .ButtonMiscAbout.Enabled = False
                    .ButtonMiscCheckForUpdates.Enabled = False
                    .ButtonMiscHelp.Enabled = False
                    .ButtonMiscWebsite.Enabled = False
                End With ' Globals.Ribbons.Ribbon1
                Exit Sub
            End If ' PowerPointVersionOK() = False

            Try

                With Globals.Ribbons.Ribbon1
                    ' Starts from "nothing selected". When no usable selection is found below, Use
                    ' as Counter stays disabled and unchecked, and the other counter controls keep
                    ' their earlier state.
                    .CheckBoxUseAsCounter.Enabled = False
                    .CheckBoxUseAsCounter.Checked = False
                    .ButtonMiscAbout.Enabled = True
                    .ButtonMiscCheckForUpdates.Enabled = True
                    .ButtonMiscHelp.Enabled = True
                    .ButtonMiscWebsite.Enabled = True
                End With

                If Globals.CP10.Application.Presentations.Count > 0 Then
                    If Globals.CP10.Application.ActivePresentation IsNot Nothing Then
                        If Globals.CP10.Application.ActiveWindow.Selection IsNot Nothing Then
                            pSel = Globals.CP10.Application.ActiveWindow.Selection
                            _ShapeProperties = Nothing
                            If pSel IsNot Nothing Then
                                ' For both a shape selection and a text selection, the first shape
                                ' in the range is the one inspected. With several shapes selected,
                                ' only the first one counts.
                                If pSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
                                    sShape = pSel.ShapeRange(1)
                                ElseIf pSel.Type = PowerPoint.PpSelectionType.ppSelectionText Then
                                    sShape = pSel.ShapeRange(1)
                                End If
                                If sShape IsNot Nothing Then
                                    ' Only auto shapes, text boxes and SmartArt can be counters,
                                    ' either directly or as the content of a placeholder. Any
                                    ' other shape leaves _ShapeProperties at Nothing and the box
                                    ' unchecked.
                                    Select Case sShape.Type
                                        Case Office.MsoShapeType.msoAutoShape, Office.MsoShapeType.msoTextBox, Office.MsoShapeType.msoSmartArt
                                            _ShapeProperties = New CounterPointShape(sShape)
                                        Case Office.MsoShapeType.msoPlaceholder
                                            Select Case sShape.PlaceholderFormat.ContainedType
                                                Case Office.MsoShapeType.msoAutoShape, Office.MsoShapeType.msoTextBox, Office.MsoShapeType.msoSmartArt
                                                    _ShapeProperties = New CounterPointShape(sShape)
                                                Case Else
                                            End Select ' sShape.PlaceholderFormat.ContainedType
                                        Case Else
                                    End Select ' sShape.Type
                                    If _ShapeProperties IsNot Nothing Then
                                        With Globals.Ribbons.Ribbon1
                                            .CheckBoxUseAsCounter.Checked = _ShapeProperties.CounterPointEnabled
                                        End With ' Globals.Ribbons.Ribbon1
                                    End If ' Not _ShapeProperties Is Nothing
                                End If ' Not sShape Is Nothing

                                ' The counter controls are enabled whenever a selection exists,
                                ' even if it holds no counter-capable shape. Dependent buttons
                                ' also need their parent check box to be ticked. Test Sound also
                                ' needs the notification sound file to exist.
                                With Globals.Ribbons.Ribbon1
                                    .CheckBoxUseAsCounter.Enabled = True
                                    .CheckBoxResetCounterAtSlideShowStart.Enabled = .CheckBoxUseAsCounter.Enabled
                                    .ComboBoxMinimum.Enabled = .CheckBoxUseAsCounter.Enabled
                                    .ComboBoxMaximum.Enabled = .CheckBoxUseAsCounter.Enabled
                                    .ComboBoxCurrentValue.Enabled = .CheckBoxUseAsCounter.Enabled
                                    .CheckBoxSaveToDatabase.Enabled = .CheckBoxUseAsCounter.Enabled
                                    .ButtonSetDatabase.Enabled = .CheckBoxSaveToDatabase.Enabled And .CheckBoxSaveToDatabase.Checked
                                    .CheckBoxHideCounterSlidesAfterIdleTime.Enabled = .CheckBoxUseAsCounter.Enabled
                                    .ComboBoxHideAfterSeconds.Enabled = .CheckBoxHideCounterSlidesAfterIdleTime.Enabled And .CheckBoxHideCounterSlidesAfterIdleTime.Checked
                                    .CheckBoxOnCounterUpdateJumpToFirstSlide.Enabled = .CheckBoxUseAsCounter.Enabled
                                    .CheckBoxPlayNotificationSound.Enabled = .CheckBoxUseAsCounter.Enabled
                                    .ButtonSetSound.Enabled = .CheckBoxPlayNotificationSound.Enabled And .CheckBoxPlayNotificationSound.Checked
                                    .ButtonTestSound.Enabled = .ButtonSetSound.Enabled And System.IO.File.Exists(_PresentationProperties.NotificationSound)
                                End With

                            End If ' Not pSel Is Nothing
                        End If ' Not Globals.CP10.Application.ActiveWindow.Selection Is Nothing
                    End If ' Not Globals.CP10.Application.ActivePresentation Is Nothing
                End If ' Globals.CP10.Application.Presentations.Count > 0

            Catch ex As Exception
            End Try

            ' This runs after all the enabling above, so a missing license always wins. In that
            ' case the counter controls are disabled while About, Updates, Help and Website stay
            ' available.
            With Globals.Ribbons.Ribbon1
                With PPLIB.Licensing
                    If .IsDemo = False Then
                        If .IsLicensed = False Then
                            With Globals.Ribbons.Ribbon1
                                .CheckBoxUseAsCounter.Enabled = False
                                .CheckBoxResetCounterAtSlideShowStart.Enabled = False
                                .ComboBoxMinimum.Enabled = False
                                .ComboBoxMaximum.Enabled = False
                                .ComboBoxCurrentValue.Enabled = False
                                .CheckBoxSaveToDatabase.Enabled = False
                                .ButtonSetDatabase.Enabled = False
                                .CheckBoxHideCounterSlidesAfterIdleTime.Enabled = False
                                .ComboBoxHideAfterSeconds.Enabled = False
                                .CheckBoxOnCounterUpdateJumpToFirstSlide.Enabled = False
                                .CheckBoxPlayNotificationSound.Enabled = False
                                .ButtonSetSound.Enabled = False
                                .ButtonTestSound.Enabled = False
                                .ButtonMiscAbout.Enabled = True
                                .ButtonMiscCheckForUpdates.Enabled = True
                                .ButtonMiscHelp.Enabled = True
                                .ButtonMiscWebsite.Enabled = True
                            End With
                        End If ' Not .IsLicensed
                    End If ' Not .IsDemo
                End With
            End With

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. A nonzero GetAsyncKeyState result means the button is down now
    ''' or was pressed since the last poll. Each poll can therefore react to more than one button.
    ''' </summary>
    Private Sub tmrMouseEvents_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrMouseEvents.Elapsed
        Try
            If GetAsyncKeyState(MouseButtons.LeftButton) <> 0 Then Call MouseClickedLeft()
            If GetAsyncKeyState(MouseButtons.RightButton) <> 0 Then Call MouseClickedRight()
            If GetAsyncKeyState(MouseButtons.MiddleButton) <> 0 Then Call MouseClickedMiddle()

        Catch ex As Exception
        Finally
            ' Sleeping 250 ms before re-arming the 50 ms timer gives about 300 ms between polls. A
            ' click is counted once rather than on every tick while the button is held.
            System.Threading.Thread.Sleep(250)
            ' The timer is restarted only while the field still holds a timer. Any exception from
            ' restarting a timer that the end of the show has already stopped and disposed is
            ' swallowed.
            If tmrMouseEvents IsNot Nothing Then
                Try
                    tmrMouseEvents.Start()
                Catch ex As Exception
                End Try
            End If
        End Try

    End Sub

    Public Declare Auto Function GetAsyncKeyState Lib "user32.dll" (ByVal vKey As Integer) As Short

    ''' <summary>
    ''' A left click adds one step to the counter, may jump to the first counter slide, and resets
    ''' the idle clock. This keeps the counter slides from being hidden right after a change.
    ''' </summary>
    Private Sub MouseClickedLeft()
        Try
            _PresentationProperties.IncrementValue()
            JumpToFirstCounterSlide()
            SlideShow_LastCounterUpdate = Now
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A right click does the same as a left click but lowers the counter.
    ''' </summary>
    Private Sub MouseClickedRight()
        Try
            _PresentationProperties.DecrementValue()
            JumpToFirstCounterSlide()
            SlideShow_LastCounterUpdate = Now
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' A middle click opens the UpdateCounter dialog at the mouse position, preset with the
    ''' counter's range and value. The pointer is shown while the dialog is open and hidden again in
    ''' Finally.
    ''' </summary>
    Private Sub MouseClickedMiddle()
        Try
            Dim frm As New UpdateCounter
            frm.StartPosition = System.Windows.Forms.FormStartPosition.Manual
            frm.Location = System.Windows.Forms.Cursor.Position
            frm.Minimum = _PresentationProperties.CounterMinimumValue
            frm.Maximum = _PresentationProperties.CounterMaximumValue
            frm.CurrentValue = _PresentationProperties.CounterValue
            frm.TopMost = True
            If SlideShow_Window.View.PointerType <> PowerPoint.PpSlideShowPointerType.ppSlideShowPointerArrow Then
                SlideShow_Window.View.PointerType = PowerPoint.PpSlideShowPointerType.ppSlideShowPointerArrow
            End If

            If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' The new value is applied only when it differs from the current one. It is
                ' applied on a separate lowest-priority thread, and the idle clock is reset at the
                ' moment the dialog closes.
                If _PresentationProperties.CounterValue <> frm.CurrentValue Then
                    Dim ucw As New UpdateCounterWorker
                    ucw.Parent = Me
                    ucw.Counter = frm.CurrentValue
                    ucw.PresentationProperties = _PresentationProperties
                    Dim newThread As New System.Threading.Thread(AddressOf ucw.Start)
                    newThread.Priority = ThreadPriority.Lowest
                    newThread.Start()
                    SlideShow_LastCounterUpdate = Now
                End If
            End If
            frm.Dispose()
            ' The clicks made in the dialog, the one that closed it too, are still "pressed since
            ' the last call" for the next poll. They are thrown away here, as at show start.
            GetAsyncKeyState(MouseButtons.LeftButton)
            GetAsyncKeyState(MouseButtons.RightButton)
            GetAsyncKeyState(MouseButtons.MiddleButton)

        Catch ex As Exception
        Finally
            Try
                If SlideShow_Window.View.PointerType <> PowerPoint.PpSlideShowPointerType.ppSlideShowPointerAlwaysHidden Then
                    SlideShow_Window.View.PointerType = PowerPoint.PpSlideShowPointerType.ppSlideShowPointerAlwaysHidden
                End If
            Catch ex As Exception
            End Try
        End Try

    End Sub
    ''' <summary>
    ''' Does nothing unless the jump option is on and a show window and counter slides exist. The
    ''' loop exits after the first item, which is the lowest-numbered counter slide because slides
    ''' were added in order. Passing msoTrue as the reset flag restarts that slide.
    ''' </summary>
    Private Sub JumpToFirstCounterSlide()
        Try
            If _PresentationProperties.OnUpdateJumpToFirstCounterSlide Then
                If SlideShow_Window IsNot Nothing Then
                    If SlideShow_CounterSlides IsNot Nothing Then
                        For Each s As PowerPoint.Slide In SlideShow_CounterSlides
                            SlideShow_Window.View.GotoSlide(s.SlideIndex, Office.MsoTriState.msoTrue)
                            Exit For
                        Next ' s
                    End If ' Not SlideShow_CounterSlides Is nothing
                End If ' Not SlideShow_Window Is Nothing
            End If ' .OnUpdateJumpToFirstCounterSlide
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' If more seconds than HideCounterSlidesAfter have passed since the last update, the counter
    ''' slides are hidden. For example, with a limit of 60, a check 61 seconds after the last click
    ''' hides them.
    ''' </summary>
    Private Sub tmrCounterIdle_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrCounterIdle.Elapsed
        Try
            Try
                Dim ts As TimeSpan = Now.Subtract(SlideShow_LastCounterUpdate)
                If ts.TotalSeconds > _PresentationProperties.HideCounterSlidesAfter Then
                    ' The clock is reset both before and after hiding. The next idle period is
                    ' then measured from the end of the hide, not from the last click.
                    SlideShow_LastCounterUpdate = Now
                    HideCounterSlides()
                    SlideShow_LastCounterUpdate = Now
                End If
            Catch ex As Exception
            End Try
        Finally
            If tmrCounterIdle IsNot Nothing Then
                Try
                    tmrCounterIdle.Start()
                Catch ex As Exception
                End Try
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Marks every counter slide as hidden. If the show is now on a hidden slide, it moves to the
    ''' next visible one. The slides stay hidden until their Hidden flag is cleared by other code.
    ''' </summary>
    Private Sub HideCounterSlides()
        Try
            For Each s As PowerPoint.Slide In SlideShow_CounterSlides
                If s.SlideShowTransition.Hidden <> Office.MsoTriState.msoTrue Then
                    s.SlideShowTransition.Hidden = Office.MsoTriState.msoTrue
                End If
            Next ' s

            Dim s2 As PowerPoint.Slide = SlideShow_Window.Presentation.Slides(SlideShow_Window.View.CurrentShowPosition)
            If s2.SlideShowTransition.Hidden <> Office.MsoTriState.msoFalse Then
                Dim i As Integer = NextVisibleSlide(SlideShow_Window.Presentation, SlideShow_Window.View.CurrentShowPosition)
                SlideShow_Window.View.GotoSlide(i, Office.MsoTriState.msoTrue)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Searches forward from the slide after CurrentSlide, then from slide 1 up to CurrentSlide -
    ''' 1, and returns 0 only while searching. For example, with 5 slides, current 3 and slides 4
    ''' and 5 hidden, the forward search finds nothing and slide 1 is returned. If every other slide
    ''' is hidden, 3 is returned.
    ''' </summary>
    Private Function NextVisibleSlide(ByVal pres As PowerPoint.Presentation, ByVal CurrentSlide As Integer) As Integer
        Try
            Dim NewSlide As Integer
            Dim I As Integer

            ' Try the next slides.
            NewSlide = CurrentSlide + 1
            NextVisibleSlide = 0
            If NewSlide <= pres.Slides.Count Then
                For I = NewSlide To pres.Slides.Count
                    If pres.Slides(I).SlideShowTransition.Hidden = Office.MsoTriState.msoFalse Then
                        NextVisibleSlide = I
                        Exit For
                    End If
                Next I
            End If

            ' If we did not find a slide, try the previous slides.
            If NextVisibleSlide = 0 Then
                For I = 1 To CurrentSlide - 1
                    If pres.Slides(I).SlideShowTransition.Hidden = Office.MsoTriState.msoFalse Then
                        NextVisibleSlide = I
                        Exit For
                    End If
                Next I

                ' If we didn't find a slide, stay on the current slide.
                If NextVisibleSlide = 0 Then
                    NextVisibleSlide = CurrentSlide
                End If
            End If
        Catch ex As Exception
            ' Any error in the search sends the show to slide 1.
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Carries what a middle-click update needs onto its own thread. The caller fills Parent,
    ''' Counter and PresentationProperties before starting it.
    ''' </summary>
    Friend Class UpdateCounterWorker

        Public Parent As CP10
        Public Counter As Integer
        Public PresentationProperties As CounterPointPresentation

        Sub New()

        End Sub

        ''' <summary>
        ''' Thread body: sets the counter, jumps to the first counter slide if that option is on,
        ''' and plays the notification. Any exception is swallowed, so the thread simply ends.
        ''' </summary>
        Sub Start()

            Try
                PresentationProperties.CounterValue = Counter
                Parent.JumpToFirstCounterSlide()
                _PresentationProperties.PlayNotification()
            Catch ex As Exception
            Finally
            End Try

        End Sub

    End Class

End Class
