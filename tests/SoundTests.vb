''' <summary>The notification sound on the ribbon and in the sound settings dialog.</summary>
<Collection("Host")>
Public Class SoundTests
    ''' <summary>
    ''' Exercises the notification sound from the ribbon and through frmSoundSettings. Results are
    ''' read from the global _PresentationProperties or from the dialog's controls. User answers
    ''' dialogs with a button name or with a function of the window, and records the prompts and
    ''' messages it saw; tests compare these records exactly. Host.MakeWave writes wave files under
    ''' Folder, and Host.PlaysSound reports whether an action played a sound. Dialog tests either
    ''' open the form through the ribbon's ButtonSound or create it directly and set its Properties.
    ''' </summary>
    Private ReadOnly Host As Host
    ''' <summary>
    ''' The field is Shared, so every test in this class works in the same sounds folder under
    ''' Host.DataFolder.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.Combine(Host.DataFolder, "sounds")

    Public Sub New(host As Host)
        Me.Host = host
    End Sub

    <Fact>
    Public Sub TheRibbonStoresPicksAndTestsTheNotificationSound()
        Host.NewPresentation()
        ' Ticking the checkbox turns on the single notification sound and leaves the per-number
        ' announcement off.
        Host.Click(Host.Ribbon.CheckBoxPlayNotificationSound)
        Assert.True(_PresentationProperties.PlayNotificationSound)
        Assert.False(_PresentationProperties.PlayNumberNotification)
        Dim wave = Host.MakeWave(Path.Combine(Folder, "ding.wav"))
        ' ChooseFile fills the file dialog with the wave path, and the prompt shown is recorded.
        Using user As New User(Function(w) User.ChooseFile(w, wave))
            Host.Click(Host.Ribbon.ButtonSetSound)
            Assert.Equal({"Select notification sound: "}, user.Seen)
        End Using
        Assert.Equal(wave, _PresentationProperties.NotificationSound)
        ' The test button plays the stored file.
        Assert.True(Host.PlaysSound(Sub() Host.Click(Host.Ribbon.ButtonTestSound)))
    End Sub

    <Fact>
    Public Sub CancellingTheSoundDialogKeepsTheSoundAndTestingAMissingFileNamesIt()
        Host.NewPresentation()
        Dim missing = Path.Combine(Folder, "missing.wav")
        ' A path with no file behind it is stored directly.
        _PresentationProperties.NotificationSound = missing
        ' Cancelling the file dialog leaves the stored path as it was, whether the file exists or
        ' not.
        Using user As New User("Cancel")
            Host.Click(Host.Ribbon.ButtonSetSound)
        End Using
        Assert.Equal(missing, _PresentationProperties.NotificationSound)
        ' A User with no answer only records message text, and the message names the missing file.
        Using user As New User
            Host.Click(Host.Ribbon.ButtonTestSound)
            Assert.Equal({_ProgramName & ": Could not find notification sound " & missing & "! "}, user.Seen)
        End Using
    End Sub
    <Fact>
    Public Sub TheSoundDialogShowsTheStoredSettingsAndOkWritesBackTheUsersChoice()
        Host.NewPresentation()
        Dim props = _PresentationProperties
        Dim ding = Host.MakeWave(Path.Combine(Folder, "ding.wav"))
        With props
            ' Every control the dialog shows gets a non-default value to read back.
            .PlayAudio = True : .PlayNotificationSound = True : .NotificationSound = ding : .UseAnnouncementDelay = True : .AnnouncementDelay = 250
        End With
        Dim shown As Object() = Nothing
        ' The function reads the controls before changing them. It then switches to per-number
        ' sounds, sets a folder and a delay of 100, and answers OK.
        Using user As New User(Function(w)
                                   Dim dialog = CType(w, frmSoundSettings)
                                   shown = {dialog.CheckBoxUseSoundNotification.Checked, dialog.RadioButtonPlaySingleSound.Checked, dialog.TextBoxSound.Text, dialog.CheckBoxUseDelay.Checked, dialog.NumericUpDownDelay.Value}
                                   dialog.RadioButtonPlayCounterSound.Checked = True
                                   dialog.TextBoxFolder.Text = Folder
                                   dialog.NumericUpDownDelay.Value = 100
                                   Return "OK"
                               End Function)
            Host.Ribbon.ButtonSound.PerformClick()
        End Using
        ' NumericUpDown.Value is a Decimal, hence 250D.
        Assert.Equal(New Object() {True, True, ding, True, 250D}, shown)
        ' OK stores the radio choice as two flags, single sound off and numbers on, while the
        ' single sound path is kept.
        Assert.Equal({False, True}, {props.PlayNotificationSound, props.PlayNumberNotification})
        Assert.Equal({ding, Folder}, {props.NotificationSound, props.PlayNumberNotificationFolder})
        Assert.Equal(100.0, props.AnnouncementDelay)
    End Sub

    <Fact>
    Public Sub CancelKeepsTheStoredSoundSettings()
        Host.NewPresentation()
        ' Changes made in the dialog and then cancelled never reach the presentation, which keeps
        ' audio off and an empty sound path.
        Using user As New User(Function(w)
                                   Dim dialog = CType(w, frmSoundSettings)
                                   dialog.CheckBoxUseSoundNotification.Checked = True
                                   dialog.TextBoxSound.Text = "changed.wav"
                                   Return "Cancel"
                               End Function)
            Host.Ribbon.ButtonSound.PerformClick()
        End Using
        Assert.False(_PresentationProperties.PlayAudio)
        Assert.Equal("", _PresentationProperties.NotificationSound)
    End Sub

    <Fact>
    Public Sub TheDialogEnablesWhatTheChosenKindOfSoundNeeds()
        Using dialog As New frmSoundSettings
            ' The flags come in this order: the checkbox, the single-sound radio with its text box
            ' and test button, the number radio with its folder box and folder test, then the
            ' delay.
            Dim enabled = Function() {dialog.CheckBoxUseSoundNotification, dialog.RadioButtonPlaySingleSound, dialog.TextBoxSound, dialog.ButtonTestSound,
                                      dialog.RadioButtonPlayCounterSound, dialog.TextBoxFolder, dialog.ButtonFolderTest, dialog.NumericUpDownDelay}.Select(Function(c) c.Enabled).ToArray()
            dialog.Properties = New CounterPointPresentation(Host.PowerPoint.Presentations.Add())
            ' With Properties set but sound off, only the main checkbox is enabled.
            Assert.Equal({True, False, False, False, False, False, False, False}, enabled())
            dialog.CheckBoxUseSoundNotification.Checked = True
            dialog.RadioButtonPlaySingleSound.Checked = True
            ' A single sound enables its path and test but not the folder controls. The delay
            ' follows the checkbox.
            Assert.Equal({True, True, True, True, True, False, False, True}, enabled())
            dialog.RadioButtonPlayCounterSound.Checked = True
            Assert.Equal({True, True, False, False, True, True, True, True}, enabled())
            ' Without Properties every control is disabled.
            dialog.Properties = Nothing
            Assert.Equal({False, False, False, False, False, False, False, False}, enabled())
        End Using
    End Sub

    <Fact>
    Public Sub TheDialogOffersTheDefaultSoundAndNumbersFolderAndKeepsItsDelayForAStoredOneOutOfRange()
        ' The numbers folder is looked for next to the assembly holding frmSoundSettings. The test
        ' creates it and removes it again in Finally.
        Dim numbers = Path.Combine(Path.GetDirectoryName(New Uri(GetType(frmSoundSettings).Assembly.CodeBase).LocalPath), "numbers")
        Directory.CreateDirectory(numbers)
        ' The stored delay is far above what the up-down control allows.
        Dim props As New CounterPointPresentation(Host.PowerPoint.Presentations.Add()) With {.AnnouncementDelay = 5000000}
        Try
            ' InDocuments gets the path parts of the default sound under My Documents, and the
            ' dialog is expected to offer that file.
            Host.InDocuments(Sub()
                                 Using dialog As New frmSoundSettings With {.Properties = props}
                                     dialog.Show()
                                     Assert.Equal(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ValneRio", "CounterPoint", "notify.WAV"), dialog.TextBoxSound.Text)
                                     Assert.Equal(numbers, dialog.TextBoxFolder.Text)
                                     ' The out-of-range stored delay is not shown, and the control
                                     ' keeps 500.
                                     Assert.Equal(500D, dialog.NumericUpDownDelay.Value)
                                 End Using
                             End Sub, {"ValneRio", "CounterPoint", "notify.WAV"})
        Finally
            Directory.Delete(numbers)
        End Try
    End Sub

    <Fact>
    Public Sub TheDialogBrowsesAndTestsASoundAndTheFirstFileOfANumbersFolder()
        ' ding.wav and 1.wav share one folder. It serves as the single sound's folder and also as
        ' a numbers folder whose first file is 1.wav.
        Dim ding = Host.MakeWave(Path.Combine(Folder, "browse", "ding.wav"))
        Host.MakeWave(Path.Combine(Folder, "browse", "1.wav"))
        ' An empty folder supplies the missing-file cases below.
        Dim empty = Directory.CreateDirectory(Path.Combine(Folder, "empty")).FullName
        Using dialog As New frmSoundSettings With {.Properties = New CounterPointPresentation(Host.PowerPoint.Presentations.Add())}
            dialog.Show()
            dialog.CheckBoxUseSoundNotification.Checked = True
            dialog.RadioButtonPlaySingleSound.Checked = True
            Using user As New User(Function(w) User.ChooseFile(w, ding))
                dialog.ButtonBrowseSound.PerformClick()
                Assert.Equal({"Select a notification sound: "}, user.Seen)
            End Using
            Assert.Equal(ding, dialog.TextBoxSound.Text)
            Assert.True(Host.PlaysSound(AddressOf dialog.ButtonTestSound.PerformClick))
            dialog.RadioButtonPlayCounterSound.Checked = True
            dialog.TextBoxFolder.Text = Path.GetDirectoryName(ding)
            ' The folder test plays 1.wav from that folder.
            Assert.True(Host.PlaysSound(AddressOf dialog.ButtonFolderTest.PerformClick))
            ' Cancelling the folder browser keeps the folder text.
            Using user As New User("Cancel")
                dialog.ButtonBrowseFolder.PerformClick()
            End Using
            Assert.Equal(Path.GetDirectoryName(ding), dialog.TextBoxFolder.Text)
            ' Three failures are each recorded as a message: a missing sound file, a folder
            ' without 1.wav, and a missing folder. The second message adds a backslash after the
            ' folder path.
            Using user As New User
                dialog.RadioButtonPlaySingleSound.Checked = True
                dialog.TextBoxSound.Text = empty & "/none.wav"
                dialog.ButtonTestSound.PerformClick()
                dialog.RadioButtonPlayCounterSound.Checked = True
                dialog.TextBoxFolder.Text = empty
                dialog.ButtonFolderTest.PerformClick()
                dialog.TextBoxFolder.Text = empty & "/none"
                dialog.ButtonFolderTest.PerformClick()
                Assert.Equal({_ProgramName & ": Could not find notification sound " & empty & "/none.wav! ",
                              _ProgramName & ": Could not locate 1.wav in folder " & empty & "\! ",
                              _ProgramName & ": Could not find notification folder " & empty & "/none! "}, user.Seen)
            End Using
        End Using
    End Sub
End Class
