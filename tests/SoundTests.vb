''' <summary>Jobs 11 and 12: the notification sound on the ribbon and in the sound settings dialog.</summary>
<Collection("Host")>
Public Class SoundTests
    Private ReadOnly Host As Host
    Private Shared ReadOnly Folder As String = Path.Combine(Host.DataFolder, "sounds")

    Public Sub New(host As Host)
        Me.Host = host
    End Sub

    <Fact>
    Public Sub TheRibbonStoresPicksAndTestsTheNotificationSound()
        Host.NewPresentation()
        Host.Click(Host.Ribbon.CheckBoxPlayNotificationSound)
        Assert.True(_PresentationProperties.PlayNotificationSound)
        Assert.False(_PresentationProperties.PlayNumberNotification)
        Dim wave = Host.MakeWave(Path.Combine(Folder, "ding.wav"))
        Using user As New User(Function(w) User.ChooseFile(w, wave))
            Host.Click(Host.Ribbon.ButtonSetSound)
            Assert.Equal({"Select notification sound: "}, user.Seen)
        End Using
        Assert.Equal(wave, _PresentationProperties.NotificationSound)
        Assert.True(Host.PlaysSound(Sub() Host.Click(Host.Ribbon.ButtonTestSound)))
    End Sub

    <Fact>
    Public Sub CancellingTheSoundDialogKeepsTheSoundAndTestingAMissingFileNamesIt()
        Host.NewPresentation()
        Dim missing = Path.Combine(Folder, "missing.wav")
        _PresentationProperties.NotificationSound = missing
        Using user As New User("Cancel")
            Host.Click(Host.Ribbon.ButtonSetSound)
        End Using
        Assert.Equal(missing, _PresentationProperties.NotificationSound)
        Using user As New User
            Host.Click(Host.Ribbon.ButtonTestSound)
            Assert.Equal({_ProgramName & ": Could not find notification sound " & missing & "! "}, user.Seen)
        End Using
    End Sub
End Class
