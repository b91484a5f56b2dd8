Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>The rules of CounterPointPresentation and CounterPointShape that the ribbon and the show rest on.</summary>
<Collection("Host")>
Public Class PresentationTests
    Private ReadOnly Host As Host

    Public Sub New(host As Host)
        Me.Host = host
    End Sub

    <Fact>
    Public Sub StoredSettingsAreReadBackFromThePresentationAndHaveDefaults()
        Dim pres As Presentation = Host.PowerPoint.Presentations.Add()
        Dim props As New CounterPointPresentation(pres)
        ' A new presentation has none of the add-in's settings, so every property here falls back
        ' to its default.
        Assert.Equal({0, 99, 0, 0}, {props.CounterMinimumValue, props.CounterMaximumValue, props.HideCounterSlidesAfter, props.AnnouncementDelay})
        Assert.Equal({False, False, False, False, False, False, False, False}, {props.ResetCounterWhenSlideShowStarts, props.SaveToDatabase, props.HideCounterSlidesAfterIdleTime, props.OnUpdateJumpToFirstCounterSlide, props.PlayAudio, props.PlayNotificationSound, props.PlayNumberNotification, props.UseAnnouncementDelay})
        Assert.Equal({"", "", ""}, {props.Database, props.NotificationSound, props.PlayNumberNotificationFolder})
        With props
            .CounterMinimumValue = 2 : .CounterMaximumValue = 8 : .HideCounterSlidesAfter = 9 : .AnnouncementDelay = 250.5
            .ResetCounterWhenSlideShowStarts = True : .SaveToDatabase = True : .HideCounterSlidesAfterIdleTime = True
            .OnUpdateJumpToFirstCounterSlide = True : .PlayAudio = True : .PlayNotificationSound = True : .UseAnnouncementDelay = True
            .Database = "shared.mdb" : .NotificationSound = "ding.wav" : .PlayNumberNotificationFolder = "numbers"
        End With
        ' A second wrapper on the same presentation reads back what the first one wrote, which
        ' shows the settings are stored in the presentation and not in the wrapper object.
        Dim again As New CounterPointPresentation(pres)
        Assert.Equal({2, 8, 9, 250.5}, {again.CounterMinimumValue, again.CounterMaximumValue, again.HideCounterSlidesAfter, again.AnnouncementDelay})
        ' PlayNumberNotification was never set and stays False, so each flag is stored on its own.
        Assert.Equal({True, True, True, True, True, True, False, True}, {again.ResetCounterWhenSlideShowStarts, again.SaveToDatabase, again.HideCounterSlidesAfterIdleTime, again.OnUpdateJumpToFirstCounterSlide, again.PlayAudio, again.PlayNotificationSound, again.PlayNumberNotification, again.UseAnnouncementDelay})
        Assert.Equal({"shared.mdb", "ding.wav", "numbers"}, {again.Database, again.NotificationSound, again.PlayNumberNotificationFolder})
        ' Turning on the number notification through one wrapper clears PlayNotificationSound,
        ' which was set at 509, and the first wrapper reads that change back: the two notification
        ' kinds exclude each other.
        again.PlayNumberNotification = True
        Assert.False(props.PlayNotificationSound)
    End Sub

    <Fact>
    Public Sub TheDefaultSoundAndNumbersFolderAreTheOnesInTheUsersDocuments()
        Dim props As New CounterPointPresentation(Host.PowerPoint.Presentations.Add())
        Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & _ProgramCompany & "\" & _ProgramName
        ' With nothing stored, the properties fall back to notify.wav and the numbers folder under
        ' the company and program folders in the user's documents, and these files are created for
        ' the check only; the folder value ends in a backslash.
        Host.InDocuments(Sub()
                             Assert.Equal(folder & "\notify.wav", props.NotificationSound)
                             Assert.Equal(folder & "\numbers\", props.PlayNumberNotificationFolder)
                         End Sub, {_ProgramCompany, _ProgramName, "notify.wav"}, {_ProgramCompany, _ProgramName, "numbers", "1.wav"})
    End Sub

    <Fact>
    Public Sub RaisingTheMinimumPullsTheCounterUpAndLoweringTheMaximumBelowItResetsItToTheMinimum()
        ' From 50: a maximum of 60 keeps 50; a maximum of 40, below the value, resets it to the
        ' minimum 0; a minimum raised to 10 then pulls 0 up to 10.
        Dim props As New CounterPointPresentation(Host.PowerPoint.Presentations.Add()) With {.CounterValue = 50}
        props.CounterMaximumValue = 60
        Assert.Equal(50, props.CounterValue)
        props.CounterMaximumValue = 40
        Assert.Equal(0, props.CounterValue)
        props.CounterMinimumValue = 10
        Assert.Equal(10, props.CounterValue)
    End Sub

    <Fact>
    Public Sub TheNotificationIsTheSingleSoundOrTheNumberFileOfTheNewValue()
        Dim props As New CounterPointPresentation(Host.PowerPoint.Presentations.Add()) With {.CounterValue = 3}
        Dim folder = Path.Combine(Host.DataFolder, "announce")
        Dim singleSound = Host.MakeWave(Path.Combine(folder, "single.wav"))
        Host.MakeWave(Path.Combine(folder, "3.wav"))
        ' Each play is logged as "PlaySound: " followed by the file, and the 11 characters skipped
        ' are exactly that prefix.
        Dim played = Function() Host.Log().Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.Contains("PlaySound: ")).Select(Function(l) l.Substring(l.IndexOf("PlaySound: ") + 11)).ToList()
        props.NotificationSound = singleSound
        props.PlayNotificationSound = True
        props.PlayNotification()
        ' The count is taken after the first call, so whatever that call logged with PlayAudio
        ' still off is left out of the comparisons below.
        Dim before = played().Count
        props.PlayAudio = True
        Assert.True(Host.PlaysSound(AddressOf props.PlayNotification))
        Assert.Equal({singleSound}, played().Skip(before))
        props.PlayNumberNotification = True
        ' The folder is given both without and with a trailing backslash, and both give
        ' folder\3.wav, so the separator is added only when it is missing.
        For Each numbers In {folder, folder & "\"}
            props.PlayNumberNotificationFolder = numbers
            props.PlayNotification()
        Next
        Assert.Equal({singleSound, folder & "\3.wav", folder & "\3.wav"}, played().Skip(before))
        ' Once the value is 4 there is no 4.wav in the folder, so nothing more is logged and the
        ' count stays at 3.
        props.CounterValue = 4
        props.PlayNotification()
        Assert.Equal(3, played().Skip(before).Count)
    End Sub

    <Fact>
    Public Sub TheAnnouncementWaitsForItsDelay()
        ' The delay is 1500 ms.
        Dim props As New CounterPointPresentation(Host.PowerPoint.Presentations.Add()) With {.PlayAudio = True, .PlayNotificationSound = True, .UseAnnouncementDelay = True, .AnnouncementDelay = 1500}
        props.NotificationSound = Host.MakeWave(Path.Combine(Host.DataFolder, "announce", "late.wav"))
        Dim watch = Stopwatch.StartNew()
        Assert.True(Host.PlaysSound(AddressOf props.PlayNotification))
        ' The lower bound leaves 100 ms of slack for timing; the upper bound is PlaysSound's own
        ' limit of about five seconds of polling.
        Assert.InRange(watch.ElapsedMilliseconds, 1400, 5000)
    End Sub

    <Fact>
    Public Sub OnlyTextBoxesAndSmartArtMarkedAsCounterAreCounted()
        Dim pres As Presentation = Host.PowerPoint.Presentations.Add()
        Dim shapes = pres.Slides.Add(1, PpSlideLayout.ppLayoutBlank).Shapes
        ' Three shapes are marked as counters: a text box, a SmartArt and a rectangle.
        For Each shape In {Host.CounterBox(pres.Slides(1), ""), shapes.AddSmartArt(Nothing), shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 0, 0, 9, 9)}
            Dim counter As New CounterPointShape(shape) With {.CounterPointEnabled = True}
        Next
        ' A fourth shape, a text box, is left unmarked.
        shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 0, 0, 9, 9)
        ' The count is 2: the marked text box and the SmartArt count, while the marked rectangle
        ' and the unmarked text box do not.
        Assert.Equal(2, New CounterPointPresentation(pres).NumberOfCounters())
    End Sub

    <Fact>
    Public Sub ClearRemovesOnlyTheAddInsOwnTags()
        Dim pres As Presentation = Host.PowerPoint.Presentations.Add()
        Dim props As New CounterPointPresentation(pres) With {.CounterMinimumValue = 5, .PlayAudio = True}
        pres.Tags.Add("OTHER", "kept")
        ' After Clear, the tag from elsewhere is the only one left, and the minimum reads its
        ' default of 0 again.
        props.Clear()
        Assert.Equal({"OTHER"}, {pres.Tags.Name(1)})
        Assert.Equal(1, pres.Tags.Count)
        Assert.Equal(0, props.CounterMinimumValue)
    End Sub

    <Fact>
    Public Sub TheShapesCounterFlagIsStoredInItsTagAndClearRemovesOnlyTheAddInsTags()
        Dim pres As Presentation = Host.PowerPoint.Presentations.Add()
        Dim box = pres.Slides.Add(1, PpSlideLayout.ppLayoutBlank).Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 0, 0, 9, 9)
        box.Tags.Add("OTHER", "kept")
        ' A shape without the add-in's tag reads as not a counter.
        Dim counter As New CounterPointShape(box)
        Assert.False(counter.CounterPointEnabled)
        counter.CounterPointEnabled = True
        Assert.True(New CounterPointShape(box).CounterPointEnabled)
        ' The flag is added as the shape's second tag, after OTHER, and True is stored as "-1".
        Assert.Equal("-1", box.Tags.Value(2))
        counter.CounterPointEnabled = False
        Assert.False(counter.CounterPointEnabled)
        ' Clear removes the flag's tag even though it now holds False, and leaves the OTHER tag
        ' alone.
        counter.Clear()
        Assert.Equal({"OTHER"}, {box.Tags.Name(1)})
        Assert.Equal(1, box.Tags.Count)
    End Sub
End Class
