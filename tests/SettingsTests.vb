Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>The counter settings on the ribbon, and the combo boxes' rules.</summary>
<Collection("Host")>
Public Class SettingsTests
    ''' <summary>
    ''' Drives the ribbon's counter settings through the shared Host fixture and reads the results
    ''' back from two places: a fresh CounterPointPresentation over the same presentation, and the
    ''' global _PresentationProperties. Each test makes a new presentation, then clicks checkboxes
    ''' or types into combo boxes. It then asserts on stored properties, on counter shape text or on
    ''' the current-value combo box. The Host instance comes in through the constructor and is
    ''' shared by every test in the "Host" collection.
    ''' </summary>
    Private ReadOnly Host As Host

    Public Sub New(host As Host)
        Me.Host = host
    End Sub

    ''' <summary>
    ''' Makes a new wrapper on every call, so no test keeps one across ribbon actions and each check
    ''' reads the presentation at that moment.
    ''' </summary>
    Private Function Stored(pres As Presentation) As CounterPointPresentation
        Return New CounterPointPresentation(pres)
    End Function

    <Fact>
    Public Sub TheBehaviourCheckboxesAreStoredInThePresentation()
        Dim pres = Host.NewPresentation()
        Host.Click(Host.Ribbon.CheckBoxResetCounterAtSlideShowStart)
        Host.Click(Host.Ribbon.CheckBoxSaveToDatabase)
        Host.Click(Host.Ribbon.CheckBoxOnCounterUpdateJumpToFirstSlide)
        Assert.True(Stored(pres).ResetCounterWhenSlideShowStarts)
        Assert.True(Stored(pres).SaveToDatabase)
        Assert.True(Stored(pres).OnUpdateJumpToFirstCounterSlide)
        ' A second click on the same checkbox turns the stored value back to False, so each click
        ' flips the setting rather than setting it.
        Host.Click(Host.Ribbon.CheckBoxResetCounterAtSlideShowStart)
        Assert.False(Stored(pres).ResetCounterWhenSlideShowStarts)
    End Sub

    <Fact>
    Public Sub MinimumAndMaximumAreStoredPullTheCounterIntoRangeAndRebuildTheList()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutBlank)
        Dim counter = Host.CounterBox(pres.Slides(1), "0")
        ' With the default bounds the value 8 is accepted and written into the counter shape.
        Host.TypeInto(Host.Ribbon.ComboBoxCurrentValue, "8")
        Assert.Equal("8", counter.TextFrame.TextRange.Text)
        ' Lowering the maximum to 5 puts 8 out of range. The value then falls to the minimum,
        ' still 0 here, rather than being clamped to 5.
        Host.TypeInto(Host.Ribbon.ComboBoxMaximum, "5")
        Assert.Equal(5, Stored(pres).CounterMaximumValue)
        Assert.Equal(0, _PresentationProperties.CounterValue)
        Assert.Equal("0", counter.TextFrame.TextRange.Text)
        ' Raising the minimum to 2 leaves 0 below range, so the value moves to the new minimum 2
        ' and the counter text follows.
        Host.TypeInto(Host.Ribbon.ComboBoxMinimum, "2")
        Assert.Equal(2, Stored(pres).CounterMinimumValue)
        Assert.Equal(2, _PresentationProperties.CounterValue)
        Assert.Equal("2", counter.TextFrame.TextRange.Text)
        ' The description's tail holds the current value 2 and the listed range 2-5.
        Assert.EndsWith(" 2 2-5", Host.Describe(Host.Ribbon.ComboBoxCurrentValue))
    End Sub

    <Fact>
    Public Sub ReversedBoundsListTheCurrentValuesFromTheLowerOne()
        Host.NewPresentation()
        ' A minimum of 9 above the maximum of 5 is stored as typed. The value list still runs from
        ' the lower bound 5 up to 9, and the value 0 becomes 9.
        Host.TypeInto(Host.Ribbon.ComboBoxMaximum, "5")
        Host.TypeInto(Host.Ribbon.ComboBoxMinimum, "9")
        Assert.EndsWith(" 9 5-9", Host.Describe(Host.Ribbon.ComboBoxCurrentValue))
    End Sub

    <Fact>
    Public Sub TextThatIsNoNumberChangesNoSetting()
        Dim pres = Host.NewPresentation()
        ' A valid 20 is set first, so the rejected entries below have a non-default value to leave
        ' unchanged.
        Host.TypeInto(Host.Ribbon.ComboBoxHideAfterSeconds, "20")
        For Each combo In {Host.Ribbon.ComboBoxMinimum, Host.Ribbon.ComboBoxMaximum, Host.Ribbon.ComboBoxCurrentValue, Host.Ribbon.ComboBoxHideAfterSeconds}
            Host.TypeInto(combo, "ten")
        Next
        ' 0 and -3 are numbers, yet the hide delay refuses both and keeps 20.
        Host.TypeInto(Host.Ribbon.ComboBoxHideAfterSeconds, "0")
        Host.TypeInto(Host.Ribbon.ComboBoxHideAfterSeconds, "-3")
        Dim props = Stored(pres)
        ' The defaults 0 and 99 for minimum and maximum survive, along with counter 0 and the 20
        ' seconds.
        Assert.Equal({0, 99, 0, 20}, {props.CounterMinimumValue, props.CounterMaximumValue, _PresentationProperties.CounterValue, props.HideCounterSlidesAfter})
    End Sub

    <Fact>
    Public Sub TheCurrentValueGoesIntoEveryCounterAndOutOfRangeBecomesTheMinimum()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutBlank, PpSlideLayout.ppLayoutBlank)
        Dim counters = {Host.CounterBox(pres.Slides(1), "0"), Host.CounterBox(pres.Slides(2), "0")}
        ' An ordinary textbox on slide 2 checks that only shapes marked as counters receive the
        ' value.
        Dim plain = pres.Slides(2).Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 0, 0, 9, 9)
        Host.TypeInto(Host.Ribbon.ComboBoxMinimum, "2")
        Host.TypeInto(Host.Ribbon.ComboBoxMaximum, "30")
        Host.TypeInto(Host.Ribbon.ComboBoxCurrentValue, "12")
        Assert.Equal({"12", "12", ""}, {counters(0).TextFrame.TextRange.Text, counters(1).TextFrame.TextRange.Text, plain.TextFrame.TextRange.Text})
        ' 31 exceeds the maximum 30, so the value drops to the minimum 2 instead of being clamped
        ' to 30.
        Host.TypeInto(Host.Ribbon.ComboBoxCurrentValue, "31")
        Assert.Equal("2", counters(1).TextFrame.TextRange.Text)
        ' Going back to 12 first makes the following 1 a visible change. 1 is below the minimum 2,
        ' so it also becomes 2, both in the counters and in the combo box text.
        Host.TypeInto(Host.Ribbon.ComboBoxCurrentValue, "12")
        Host.TypeInto(Host.Ribbon.ComboBoxCurrentValue, "1")
        Assert.Equal("2", counters(0).TextFrame.TextRange.Text)
        Assert.Equal("2", Host.Ribbon.ComboBoxCurrentValue.Text)
    End Sub

    ''' <summary>The shared counter's database, without a database file: none may exist here (see README).</summary>
    <Fact>
    Public Sub TheDatabaseSettingAndPathAreStoredAndAMissingFileIsSkipped()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutBlank)
        ' The file holds plain text; the test only needs a path to store.
        Dim chosen = Path.Combine(Host.DataFolder, "chosen.txt")
        File.WriteAllText(chosen, "not a database")
        ' User answers the file dialog with the chosen path and records the prompt it saw.
        Using user As New User(Function(w) User.ChooseFile(w, chosen))
            Host.Click(Host.Ribbon.ButtonSetDatabase)
            Assert.Equal({"Select database for a shared counter: "}, user.Seen)
        End Using
        ' Deleting the file after choosing leaves the stored path pointing at nothing, so the show
        ' later finds no database file.
        File.Delete(chosen)
        Assert.Equal(chosen, Stored(pres).Database)
        Host.Click(Host.Ribbon.CheckBoxSaveToDatabase)
        Dim counter = Host.CounterBox(pres.Slides(1), "4")
        pres.Windows(1).Activate()
        ' After activation the stored counter value is 0, even though the new box shows "4".
        Assert.Equal(0, _PresentationProperties.CounterValue)
        Host.TypeInto(Host.Ribbon.ComboBoxCurrentValue, "6")
        ' With saving to the database on and the file gone, the show starts without any message
        ' about the database, and the counter keeps the typed 6.
        Assert.DoesNotContain(Host.StartShow(pres), Function(message) message.Contains("database"))
        pres.SlideShowWindow.View.Exit()
        Assert.Equal("6", counter.TextFrame.TextRange.Text)
    End Sub

    <Fact>
    Public Sub HidingAfterIdleTimeIsStoredAndUncheckingItUnhidesEverySlide()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutBlank, PpSlideLayout.ppLayoutBlank)
        ' The delay is typed before the checkbox is ticked, and both end up stored.
        Host.TypeInto(Host.Ribbon.ComboBoxHideAfterSeconds, "15")
        Host.Click(Host.Ribbon.CheckBoxHideCounterSlidesAfterIdleTime)
        Assert.True(Stored(pres).HideCounterSlidesAfterIdleTime)
        Assert.Equal(15, Stored(pres).HideCounterSlidesAfter)
        ' Neither slide holds a counter, so clearing the checkbox unhides slides beyond the
        ' counter slides.
        pres.Slides(1).SlideShowTransition.Hidden = MsoTriState.msoTrue
        pres.Slides(2).SlideShowTransition.Hidden = MsoTriState.msoTrue
        Host.Click(Host.Ribbon.CheckBoxHideCounterSlidesAfterIdleTime)
        Assert.False(Stored(pres).HideCounterSlidesAfterIdleTime)
        Assert.Equal({MsoTriState.msoFalse, MsoTriState.msoFalse}, {pres.Slides(1).SlideShowTransition.Hidden, pres.Slides(2).SlideShowTransition.Hidden})
    End Sub
End Class
