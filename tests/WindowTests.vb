Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>A presentation window becomes active; the selection changes.</summary>
<Collection("Host")>
Public Class WindowTests
    ''' <summary>
    ''' Checks how the ribbon follows PowerPoint's windows and selection. Activating a window loads
    ''' that presentation's stored settings and counter into the ribbon. Selecting a shape shows
    ''' whether it is a counter, and some states leave only a few controls enabled. Settings are
    ''' written through a CounterPointPresentation before Activate, so the ribbon values come from
    ''' the activation. Host.EnabledControls names the enabled ribbon controls, compared in order.
    ''' </summary>
    Private ReadOnly Host As Host

    Public Sub New(host As Host)
        Me.Host = host
    End Sub

    <Fact>
    Public Sub ActivatingAWindowShowsItsStoredSettingsAndCounterText()
        ' The presentation is made directly and its settings stored before Activate.
        Dim pres As Presentation = Host.PowerPoint.Presentations.Add()
        Dim sld = pres.Slides.Add(1, PpSlideLayout.ppLayoutBlank)
        Dim stored As New CounterPointPresentation(pres) With {.CounterMinimumValue = 1, .CounterMaximumValue = 20, .OnUpdateJumpToFirstCounterSlide = True, .PlayNotificationSound = True}
        Host.CounterBox(sld, "7")
        pres.Windows(1).Activate()
        Dim ribbon = Host.Ribbon
        Assert.Equal({"1", "20", "7"}, {ribbon.ComboBoxMinimum.Text, ribbon.ComboBoxMaximum.Text, ribbon.ComboBoxCurrentValue.Text})
        ' The value list runs from the stored minimum 1 to the maximum 20.
        Assert.Equal("1-20", ribbon.ComboBoxCurrentValue.Items.First().Label & "-" & ribbon.ComboBoxCurrentValue.Items.Last().Label)
        Assert.Equal({True, True, False}, {ribbon.CheckBoxOnCounterUpdateJumpToFirstSlide.Checked, ribbon.CheckBoxPlayNotificationSound.Checked, ribbon.CheckBoxResetCounterAtSlideShowStart.Checked})
        ' With reset off, the counter value is read from the counter text "7".
        Assert.Equal(7, _PresentationProperties.CounterValue)
    End Sub

    <Fact>
    Public Sub WithResetOnTheWindowStartsAtTheMinimumAndWritesItIntoTheCounters()
        Dim pres As Presentation = Host.PowerPoint.Presentations.Add()
        Dim box = Host.CounterBox(pres.Slides.Add(1, PpSlideLayout.ppLayoutBlank), "7")
        ' With reset on, activation sets the value to the minimum 1 and overwrites the box's "7".
        Dim stored As New CounterPointPresentation(pres) With {.CounterMinimumValue = 1, .ResetCounterWhenSlideShowStarts = True}
        pres.Windows(1).Activate()
        Assert.Equal("1", Host.Ribbon.ComboBoxCurrentValue.Text)
        Assert.Equal("1", box.TextFrame.TextRange.Text)
        Assert.True(Host.Ribbon.CheckBoxResetCounterAtSlideShowStart.Checked)
    End Sub

    <Fact>
    Public Sub SelectingAShapeOrItsTextShowsWhetherItIsACounter()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutBlank)
        Dim counter = Host.CounterBox(pres.Slides(1), "0")
        Dim plain = pres.Slides(1).Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 0, 0, 100, 50)
        ' Selecting the shape or its text both count, and unselecting clears the checkbox.
        counter.Select()
        Assert.True(Host.Ribbon.CheckBoxUseAsCounter.Checked)
        plain.TextFrame.TextRange.Select()
        Assert.False(Host.Ribbon.CheckBoxUseAsCounter.Checked)
        counter.TextFrame.TextRange.Select()
        Assert.True(Host.Ribbon.CheckBoxUseAsCounter.Checked)
        pres.Windows(1).Selection.Unselect()
        Assert.False(Host.Ribbon.CheckBoxUseAsCounter.Checked)
    End Sub

    <Fact>
    Public Sub TextShapesSmartArtAndPlaceholdersHoldingThemCanBeCountersAndLinesCannot()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutTitleOnly)
        Dim shapes = pres.Slides(1).Shapes
        ' shapes(1) is the title placeholder of the Title Only layout, as the last assert
        ' confirms.
        Dim kinds = {shapes(1), shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 0, 0, 9, 9), shapes.AddSmartArt(Nothing), shapes.AddLine(0, 0, 9, 9)}
        For Each shape In kinds
            ' Every kind is marked as a counter, yet the checkbox shows this only for shapes that
            ' are not lines.
            Dim counter As New CounterPointShape(shape) With {.CounterPointEnabled = True}
            shape.Select()
            Assert.Equal(shape.Type <> MsoShapeType.msoLine, Host.Ribbon.CheckBoxUseAsCounter.Checked)
        Next
        Assert.Equal(MsoShapeType.msoPlaceholder, kinds(0).Type)
    End Sub

    <Fact>
    Public Sub TheRefusedLicenceTurnsTheCounterSettingsOffAgainAndLeavesMiscellaneous()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutBlank)
        ' Even with a counter selected, only the sound button and the four miscellaneous buttons
        ' stay enabled.
        Host.CounterBox(pres.Slides(1), "0").Select()
        Assert.Equal({"ButtonSound", "ButtonMiscWebsite", "ButtonMiscHelp", "ButtonMiscCheckForUpdates", "ButtonMiscAbout"}, Host.EnabledControls())
    End Sub

    <Fact>
    Public Sub AnUnsupportedPowerPointVersionDisablesEveryControl()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutBlank)
        ' Version 12.0 is treated as unsupported. Finally restores 16.0 so later tests are
        ' unaffected.
        Host.PowerPoint.Version = "12.0"
        Try
            Host.CounterBox(pres.Slides(1), "0").Select()
            Assert.Equal({"ButtonSound"}, Host.EnabledControls())
            Assert.False(Host.Ribbon.CheckBoxUseAsCounter.Checked)
        Finally
            Host.PowerPoint.Version = "16.0"
        End Try
    End Sub

    <Fact>
    Public Sub WithoutAPresentationNoShapeIsACounter()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutBlank)
        Host.CounterBox(pres.Slides(1), "0").Select()
        ' Every open presentation is closed, then SetControls updates the ribbon with none left.
        For Each open As Presentation In Host.PowerPoint.Presentations
            open.Close()
        Next
        Host.AddIn.SetControls()
        Assert.False(Host.Ribbon.CheckBoxUseAsCounter.Checked)
        Assert.Contains("ButtonMiscAbout", Host.EnabledControls())
    End Sub

    ''' <summary>Use shape as counter.</summary>
    <Fact>
    Public Sub UseShapeAsCounterTagsTheShapeAndWritesTheCounterIntoIt()
        Dim pres = Host.NewPresentation(PpSlideLayout.ppLayoutBlank)
        Dim box = pres.Slides(1).Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 0, 0, 100, 50)
        ' A window activated anew starts its counter at the stored minimum.
        Dim stored As New CounterPointPresentation(pres) With {.CounterMinimumValue = 2}
        pres.Windows(1).Activate()
        box.Select()
        ' Marking the box writes the current value 2 into it.
        Host.Click(Host.Ribbon.CheckBoxUseAsCounter)
        Assert.Equal("2", box.TextFrame.TextRange.Text)
        ' The box is unmarked, and the value is changed to 5 while it is not a counter.
        Host.Click(Host.Ribbon.CheckBoxUseAsCounter)
        Host.TypeInto(Host.Ribbon.ComboBoxCurrentValue, "5")
        box.Select()
        ' Marking it again writes the 5.
        Host.Click(Host.Ribbon.CheckBoxUseAsCounter)
        Assert.True(New CounterPointShape(box).CounterPointEnabled)
        Assert.Equal("5", box.TextFrame.TextRange.Text)
        ' Unmarking clears the mark but leaves the text.
        Host.Click(Host.Ribbon.CheckBoxUseAsCounter)
        Assert.False(New CounterPointShape(box).CounterPointEnabled)
        Assert.Equal("5", box.TextFrame.TextRange.Text)
    End Sub
End Class
