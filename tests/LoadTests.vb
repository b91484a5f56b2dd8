''' <summary>PowerPoint loads the add-in.</summary>
<Collection("Host")>
Public Class LoadTests
    ''' <summary>
    ''' The host is created once and shared by every test in the Host collection, so a test that
    ''' changes it (PowerPoint's version or position, the OEM settings, the browser) must leave it
    ''' fit for the tests that follow.
    ''' </summary>
    Private ReadOnly Host As Host

    Public Sub New(host As Host)
        Me.Host = host
    End Sub

    <Fact>
    Public Sub LoadFillsTheListsLogsTheStartAndKeepsTheLicenceRefusal()
        ' Each entry is Describe's text: "off" or "on", then the combo's text and its first-last
        ' item labels, so "off 0 0-1" is a disabled box showing 0 with a list from 0 to 1; the
        ' refused licence leaves every control but About disabled.
        Assert.Equal("off 0 0-1", Host.RibbonAtLoad("ComboBoxMinimum"))
        Assert.Equal("off 99 1-99", Host.RibbonAtLoad("ComboBoxMaximum"))
        Assert.Equal("off 0 0-99", Host.RibbonAtLoad("ComboBoxCurrentValue"))
        Assert.Equal("off 10 1-180", Host.RibbonAtLoad("ComboBoxHideAfterSeconds"))
        Assert.Equal("off False", Host.RibbonAtLoad("CheckBoxUseAsCounter"))
        Assert.Equal("off", Host.RibbonAtLoad("ButtonTestSound"))
        Assert.Equal("on", Host.RibbonAtLoad("ButtonMiscAbout"))
        ' The tab label comes out in capitals after a start on a supported version; compare the
        ' plain label after the refused version below.
        Assert.Equal(_ProgramGroupName.ToUpper(), Host.Ribbon.TabCounterPoint.Label)
        Assert.Equal({_ProgramName & ": License problem or period expired."}, Host.LoadMessages)
        Dim log = Host.Log()
        Assert.Contains("Starting " & _ProgramName, log)
        Assert.Contains("License problem or period expired.", log)
        Assert.Contains("Startup finished", log)
    End Sub

    <Fact>
    Public Sub AnOlderPowerPointIsReportedAtTheStartAndLeavesEveryControlDisabled()
        ' The version is changed and _Startup is run again on the loaded add-in, because the
        ' add-in can be loaded only once in a process.
        Host.PowerPoint.Version = "12.0"
        Try
            Using user As New User
                Host.AddIn._Startup()
                Assert.Equal(2, user.Seen.Count)
                Assert.StartsWith(_ProgramName & ": This version of " & _ProgramGroupName & " does not support your version of Microsoft PowerPoint.", user.Seen(0))
            End Using
            ' ButtonSound is the only control that stays enabled after the version is refused.
            Assert.Equal({"ButtonSound"}, Host.EnabledControls())
            Assert.Equal(_ProgramGroupName, Host.Ribbon.TabCounterPoint.Label)
        Finally
            ' The supported version is put back and the start repeated, with its messages
            ' answered, so later tests see the normal ribbon.
            Host.PowerPoint.Version = "16.0"
            Using user As New User
                Host.AddIn._Startup()
            End Using
        End Try
    End Sub
End Class
