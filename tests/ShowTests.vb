Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>The counter slide show, with the idle hiding and the jump to the first counter slide during it.</summary>
<Collection("Host")>
Public Class ShowTests
    ''' <summary>
    ''' Runs slide shows through Host.StartShow and checks how the add-in prepares and drives them.
    ''' This covers kiosk settings when counters exist, counting with wrap-around, updates pushed
    ''' into counter shapes, the update dialog, the worker that sets the counter and jumps, and idle
    ''' hiding of counter slides. Settings go in through the global _PresentationProperties before
    ''' the show starts. Each test that starts a show exits its view at the end, so the next test
    ''' begins with no show running. WithCounters builds slides, Texts flattens every shape's text
    ''' in slide order, and ShowMovesTo polls for moves made by timers.
    ''' </summary>
    Private ReadOnly Host As Host

    Public Sub New(host As Host)
        Me.Host = host
    End Sub

    ''' <summary>An active presentation with this many blank slides and a counter on the ones named.</summary>
    Private Function WithCounters(slides As Integer, ParamArray counterSlides() As Integer) As Presentation
        ' Enumerable.Repeat builds the layout array that NewPresentation takes. The numbers in
        ' counterSlides are 1-based, like PowerPoint's Slides collection.
        Dim pres = Host.NewPresentation(Enumerable.Repeat(PpSlideLayout.ppLayoutBlank, slides).ToArray())
        For Each i In counterSlides
            ' Every counter starts as "7", so any changed text shows the add-in wrote to it.
            Host.CounterBox(pres.Slides(i), "7")
        Next
        Return pres
    End Function

    Private Function Texts(pres As Presentation) As String()
        ' Text is collected slide by slide, then shape by shape, so a shape added later lands
        ' after the earlier ones on its slide.
        Return pres.Slides.Cast(Of Slide)().SelectMany(Function(s) s.Shapes.Cast(Of Shape)()).Select(Function(s) s.TextFrame.TextRange.Text).ToArray()
    End Function

    ''' <summary>Waits up to five seconds for the show's idle timer to act.</summary>
    Private Function ShowMovesTo(pres As Presentation, position As Integer) As Boolean
        ' Returns True as soon as the position matches, and False after 50 polls 100 ms apart.
        For i = 1 To 50
            If pres.SlideShowWindow.View.CurrentShowPosition = position Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    <Fact>
    Public Sub ACounterShowStartsAtTheMinimumInKioskModeLoopingWithTimedAdvance()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutBlank, PpSlideLayout.ppLayoutBlank)
        Host.CounterBox(pres.Slides(2), "7")
        ' Slide 1 already has an advance time of 5, to check that it is kept while slide 2, with
        ' none set, gets 30.
        pres.Slides(1).SlideShowTransition.AdvanceTime = 5
        _PresentationProperties.CounterMinimumValue = 1
        _PresentationProperties.ResetCounterWhenSlideShowStarts = True
        ' With a counter present the start reports messages, and the reset replaces the "7" with
        ' the minimum 1.
        Assert.NotEmpty(Host.StartShow(pres))
        Assert.Equal({"1"}, Texts(pres))
        Assert.Equal(PpSlideShowType.ppShowTypeKiosk, pres.SlideShowSettings.ShowType)
        Assert.Equal(MsoTriState.msoTrue, pres.SlideShowSettings.LoopUntilStopped)
        Assert.Equal(PpSlideShowPointerType.ppSlideShowPointerAlwaysHidden, pres.SlideShowWindow.View.PointerType)
        ' Every slide advances on time only, so the looping kiosk show keeps moving without
        ' clicks.
        For Each s As Slide In pres.Slides
            Assert.Equal({MsoTriState.msoFalse, MsoTriState.msoTrue}, {s.SlideShowTransition.AdvanceOnClick, s.SlideShowTransition.AdvanceOnTime})
        Next
        Assert.Equal({5.0F, 30.0F}, {pres.Slides(1).SlideShowTransition.AdvanceTime, pres.Slides(2).SlideShowTransition.AdvanceTime})
        pres.SlideShowWindow.View.Exit()
    End Sub

    <Fact>
    Public Sub AShowWithoutCountersIsLeftAsItIs()
        Dim pres = WithCounters(1)
        ' No mouse poll starts either: here it would report that user32 is missing.
        Assert.Empty(Host.StartShow(pres))
        ' The show type stays the speaker default and clicks still advance.
        Assert.Equal(PpSlideShowType.ppShowTypeSpeaker, pres.SlideShowSettings.ShowType)
        Assert.Equal(MsoTriState.msoTrue, pres.Slides(1).SlideShowTransition.AdvanceOnClick)
        pres.SlideShowWindow.View.Exit()
    End Sub

    <Fact>
    Public Sub CountingUpAndDownWrapsAtTheBoundsAndShowsInEveryCounterAndTheRibbon()
        ' Two slides each get a counter. With bounds 1 to 3 and a reset at start, the show begins
        ' at 1.
        Dim pres = WithCounters(2, 1, 2)
        _PresentationProperties.CounterMinimumValue = 1
        _PresentationProperties.CounterMaximumValue = 3
        _PresentationProperties.ResetCounterWhenSlideShowStarts = True
        Host.StartShow(pres)
        ' Counting down from the minimum 1 wraps to the maximum 3, and the value reaches both
        ' counters and the ribbon combo box.
        Assert.Equal(3, _PresentationProperties.DecrementValue())
        Assert.Equal({"3", "3"}, Texts(pres))
        Assert.Equal("3", Host.Ribbon.ComboBoxCurrentValue.Text)
        ' Counting up from 3 wraps to 1 and then goes on to 2.
        Assert.Equal(1, _PresentationProperties.IncrementValue())
        Assert.Equal(2, _PresentationProperties.IncrementValue())
        Assert.Equal({"2", "2"}, Texts(pres))
        pres.SlideShowWindow.View.Exit()
    End Sub

    <Fact>
    Public Sub DuringTheShowTheCountersFoundAtItsStartAreUpdatedAndAfterItAllAre()
        Dim pres = WithCounters(1, 1)
        Host.StartShow(pres)
        ' A counter added while the show runs is not among those gathered at its start, so it
        ' keeps "late".
        Host.CounterBox(pres.Slides(1), "late")
        _PresentationProperties.IncrementValue()
        Assert.Equal({"1", "late"}, Texts(pres))
        pres.SlideShowWindow.View.Exit()
        ' After the show the next increment reaches every counter, the late one included.
        _PresentationProperties.IncrementValue()
        Assert.Equal({"2", "2"}, Texts(pres))
    End Sub

    <Fact>
    Public Sub TheUpdateCounterDialogClampsItsValueAndAnswersOkOrCancel()
        ' The initializer sets Minimum and Maximum before CurrentValue, so 12 is already checked
        ' against 1 to 10. Out-of-range values become the minimum 1, as does 0 below.
        Using form As New UpdateCounter With {.Minimum = 1, .Maximum = 10, .CurrentValue = 12}
            Assert.Equal(1, form.CurrentValue)
            form.CurrentValue = 0
            Assert.Equal(1, form.CurrentValue)
            form.CurrentValue = 7
            ' User presses OK, and the dialog keeps the in-range 7.
            Using user As New User("OK")
                Assert.Equal(DialogResult.OK, form.ShowDialog())
            End Using
            Assert.Equal(7, form.CurrentValue)
        End Using
        ' A dialog with default settings, answered with Cancel, returns Cancel.
        Using form As New UpdateCounter
            Using user As New User("Cancel")
                Assert.Equal(DialogResult.Cancel, form.ShowDialog())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TheUpdateCounterDialogAcceptsItselfAfterFiveIdleSeconds()
        Using form As New UpdateCounter With {.Minimum = 0, .Maximum = 10, .CurrentValue = 3}
            ' A ten-second timer closes the form if it never closes by itself, so a failure cannot
            ' hang the run.
            Dim giveUp As New Timer With {.Interval = 10000, .Enabled = True}
            AddHandler giveUp.Tick, Sub() form.Close()
            Dim watch = Stopwatch.StartNew()
            Assert.Equal(DialogResult.OK, form.ShowDialog())
            giveUp.Dispose()
            ' An OK result arriving between 5 and 9 seconds shows the dialog accepted its own
            ' value after its idle wait, not through the timer's Close.
            Assert.InRange(watch.Elapsed.TotalSeconds, 5, 9)
        End Using
    End Sub

    <Fact>
    Public Sub TheWorkerSetsTheCounterJumpsToTheFirstCounterSlideAndPlaysTheSound()
        ' Three slides with counters on 2 and 3, so the first counter slide is 2.
        Dim pres = WithCounters(3, 2, 3)
        Dim props = _PresentationProperties
        props.OnUpdateJumpToFirstCounterSlide = True
        props.PlayAudio = True
        props.PlayNotificationSound = True
        props.NotificationSound = Host.MakeWave(Path.Combine(Host.DataFolder, "worker.wav"))
        Host.StartShow(pres)
        ' The worker gets the add-in, the target value 5 and the properties set above.
        Dim worker As New CP10.UpdateCounterWorker With {.Parent = Host.AddIn, .Counter = 5, .PresentationProperties = props}
        ' Starting from slide 3, the jump has to go back to slide 2.
        pres.SlideShowWindow.View.GotoSlide(3)
        ' PlaysSound runs Start and reports whether a sound played.
        Assert.True(Host.PlaysSound(AddressOf worker.Start))
        Assert.Equal({"5", "5"}, Texts(pres))
        Assert.Equal(2, pres.SlideShowWindow.View.CurrentShowPosition)
        ' With the jump turned off, the show stays on slide 3.
        props.OnUpdateJumpToFirstCounterSlide = False
        pres.SlideShowWindow.View.GotoSlide(3)
        worker.Start()
        Assert.Equal(3, pres.SlideShowWindow.View.CurrentShowPosition)
        pres.SlideShowWindow.View.Exit()
    End Sub

    <Fact>
    Public Sub AfterTheIdleTimeTheCounterSlidesHideAndTheShowGoesOnToTheNextVisibleSlide()
        ' Four slides with counters on 2 and 4, and an idle time of 1 second.
        Dim pres = WithCounters(4, 2, 4)
        _PresentationProperties.HideCounterSlidesAfterIdleTime = True
        _PresentationProperties.HideCounterSlidesAfter = 1
        For Each fromSlide In {2, 4}
            ' Slides are unhidden before each round, because the first round leaves 2 and 4
            ' hidden.
            For Each s As Slide In pres.Slides
                s.SlideShowTransition.Hidden = MsoTriState.msoFalse
            Next
            Host.StartShow(pres)
            pres.SlideShowWindow.View.GotoSlide(fromSlide)
            ' From slide 2 the search goes on to slide 3; from slide 4 it wraps to slide 1.
            Assert.True(ShowMovesTo(pres, If(fromSlide = 2, 3, 1)))
            ' Only the counter slides 2 and 4 end up hidden.
            Assert.Equal({MsoTriState.msoFalse, MsoTriState.msoTrue, MsoTriState.msoFalse, MsoTriState.msoTrue}, pres.Slides.Cast(Of Slide)().Select(Function(s) s.SlideShowTransition.Hidden).ToArray())
            pres.SlideShowWindow.View.Exit()
        Next
    End Sub

    <Fact>
    Public Sub EndingTheShowStopsItsTimersAndPutsBackTheSavedFlag()
        Dim pres = WithCounters(2, 1)
        _PresentationProperties.HideCounterSlidesAfterIdleTime = True
        _PresentationProperties.HideCounterSlidesAfter = 1
        ' The presentation is marked saved before the show, so the test can see the flag come back
        ' after exit.
        pres.Saved = MsoTriState.msoTrue
        Host.StartShow(pres)
        ' Incrementing during the show changes the document and clears Saved.
        _PresentationProperties.IncrementValue()
        Assert.Equal(MsoTriState.msoFalse, pres.Saved)
        pres.SlideShowWindow.View.Exit()
        Assert.Equal(MsoTriState.msoTrue, pres.Saved)
        ' Waits past the 1-second idle time. Slide 1 staying visible shows the idle timer stopped
        ' with the show.
        Threading.Thread.Sleep(2500)
        Assert.Equal(MsoTriState.msoFalse, pres.Slides(1).SlideShowTransition.Hidden)
    End Sub
End Class
