' Provides a dialog for editing the sound-notification settings held by a CounterPointPresentation
' object. Assigning Properties stores the object and refreshes which controls are enabled. Load
' copies the stored values into the controls and fills in default paths where they are empty. Each
' checkbox and radio change re-runs SetControls so the enabled state follows the choices. OK
' writes every control value back and hides the form, Cancel only hides it, and the browse and
' test buttons help pick and audition sound files.
Imports System.IO
Imports System.Windows.Forms

Public Class frmSoundSettings
    ' internal variables
    Dim _props As CounterPointPresentation

    Public Property Properties() As CounterPointPresentation
        Get
            Return _props
        End Get
        Set(value As CounterPointPresentation)
            _props = value
            ' Runs before Load fills the controls, so it uses whatever checked states the controls
            ' hold at that moment.
            SetControls()
        End Set
    End Property

    ''' <summary>
    ''' Without a settings object, every option is disabled. Otherwise the master notification
    ''' checkbox gates everything, and each radio gates its own label, textbox and buttons. For
    ''' example, with notification checked and the counter radio selected, the folder group is
    ''' enabled and the single-sound group is disabled except its radio. The delay label and spinner
    ''' follow only the master checkbox, not CheckBoxUseDelay.
    ''' </summary>
    Private Sub SetControls()
        If _props Is Nothing Then
            CheckBoxUseSoundNotification.Enabled = False
            RadioButtonPlaySingleSound.Enabled = False
            ' These copy the Enabled value of a radio just set to False, so the whole group ends
            ' up disabled.
            LabelSound.Enabled = RadioButtonPlaySingleSound.Enabled
            TextBoxSound.Enabled = RadioButtonPlaySingleSound.Enabled
            ButtonBrowseSound.Enabled = RadioButtonPlaySingleSound.Enabled
            ButtonTestSound.Enabled = RadioButtonPlaySingleSound.Enabled

            RadioButtonPlayCounterSound.Enabled = False
            LabelFolder.Enabled = RadioButtonPlayCounterSound.Enabled
            TextBoxFolder.Enabled = RadioButtonPlayCounterSound.Enabled
            ButtonBrowseFolder.Enabled = RadioButtonPlayCounterSound.Enabled
            ButtonFolderTest.Enabled = RadioButtonPlayCounterSound.Enabled

            CheckBoxUseDelay.Enabled = False
            LabelDelayMilliSeconds.Enabled = CheckBoxUseDelay.Enabled
            NumericUpDownDelay.Enabled = CheckBoxUseDelay.Enabled
        Else
            RadioButtonPlaySingleSound.Enabled = CheckBoxUseSoundNotification.Checked
            LabelSound.Enabled = RadioButtonPlaySingleSound.Checked And CheckBoxUseSoundNotification.Checked
            TextBoxSound.Enabled = RadioButtonPlaySingleSound.Checked And CheckBoxUseSoundNotification.Checked
            ButtonBrowseSound.Enabled = RadioButtonPlaySingleSound.Checked And CheckBoxUseSoundNotification.Checked
            ButtonTestSound.Enabled = RadioButtonPlaySingleSound.Checked And CheckBoxUseSoundNotification.Checked

            RadioButtonPlayCounterSound.Enabled = CheckBoxUseSoundNotification.Checked
            LabelFolder.Enabled = RadioButtonPlayCounterSound.Checked And CheckBoxUseSoundNotification.Checked
            TextBoxFolder.Enabled = RadioButtonPlayCounterSound.Checked And CheckBoxUseSoundNotification.Checked
            ButtonBrowseFolder.Enabled = RadioButtonPlayCounterSound.Checked And CheckBoxUseSoundNotification.Checked
            ButtonFolderTest.Enabled = RadioButtonPlayCounterSound.Checked And CheckBoxUseSoundNotification.Checked

            CheckBoxUseDelay.Enabled = CheckBoxUseSoundNotification.Checked
            LabelDelayMilliSeconds.Enabled = CheckBoxUseSoundNotification.Checked
            NumericUpDownDelay.Enabled = CheckBoxUseSoundNotification.Checked
        End If
    End Sub

    Private Sub frmSoundSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any exception ends loading silently, so controls after the failing step keep their
        ' designer values.
        Try
            ' verify that a valid CounterPointPresentation object has been set
            If _props Is Nothing Then
                ' With no settings object, the controls keep their designer defaults and stay
                ' disabled.
                Exit Sub
            End If

            ' load the current settings
            CheckBoxUseSoundNotification.Checked = _props.PlayAudio
            ' Setting Checked fires the CheckedChanged handlers, so SetControls re-runs as each
            ' loaded value arrives.
            RadioButtonPlaySingleSound.Checked = _props.PlayNotificationSound
            TextBoxSound.Text = _props.NotificationSound
            RadioButtonPlayCounterSound.Checked = _props.PlayNumberNotification
            TextBoxFolder.Text = _props.PlayNumberNotificationFolder

            ' set a default value for the sound file in the user documents folder if it exists and no new default is configured
            Try
                ' A default is used only when no path is stored and the file actually exists. Each
                ' default has its own Try, so a failure here does not skip the folder default or
                ' the delay settings.
                If TextBoxSound.Text = "" Then
                    Dim lNotifySound As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.MyDocuments, "ValneRio")
                    lNotifySound = Path.Combine(lNotifySound, "CounterPoint")
                    lNotifySound = Path.Combine(lNotifySound, "notify.WAV")
                    If File.Exists(lNotifySound) Then
                        TextBoxSound.Text = lNotifySound
                    End If
                End If
            Catch ex As Exception
            End Try

            ' set a default value for the sound folder in the program folder if it exists and no new default is configured
            Try
                If TextBoxFolder.Text = "" Then
                    ' CodeBase is a URI, so LocalPath turns it into a file path; its directory is
                    ' the folder the running assembly was loaded from.
                    Dim lSoundFolder As String = Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly.CodeBase).LocalPath)
                    lSoundFolder = Path.Combine(lSoundFolder, "numbers")
                    If Directory.Exists(lSoundFolder) Then
                        TextBoxFolder.Text = lSoundFolder
                    End If
                End If
            Catch ex As Exception
            End Try

            CheckBoxUseDelay.Checked = _props.UseAnnouncementDelay
            ' Assigning a value outside Minimum..Maximum throws, so an out-of-range stored delay
            ' is skipped and the spinner keeps its current value. Pressing OK would then overwrite
            ' the stored value with that spinner value.
            If NumericUpDownDelay.Minimum <= _props.AnnouncementDelay And _props.AnnouncementDelay <= NumericUpDownDelay.Maximum Then
                NumericUpDownDelay.Value() = _props.AnnouncementDelay
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' The form is hidden rather than closed, so the instance and its control values stay in
        ' memory.
        Hide()
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Values are copied whether or not their controls are enabled, so a path typed before
        ' unchecking notification is still saved.
        If _props IsNot Nothing Then
            _props.PlayAudio = CheckBoxUseSoundNotification.Checked
            _props.PlayNotificationSound = RadioButtonPlaySingleSound.Checked
            _props.NotificationSound = TextBoxSound.Text
            _props.PlayNumberNotification = RadioButtonPlayCounterSound.Checked
            _props.PlayNumberNotificationFolder = TextBoxFolder.Text
            _props.UseAnnouncementDelay = CheckBoxUseDelay.Checked
            _props.AnnouncementDelay() = NumericUpDownDelay.Value()
        End If
        Hide()
    End Sub

    Private Sub CheckBoxUseDelay_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseDelay.CheckedChanged
        ' Every handler simply recomputes the whole enable state instead of adjusting single
        ' controls.
        SetControls()
    End Sub

    Private Sub CheckBoxUseSoundNotification_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxUseSoundNotification.CheckedChanged
        SetControls()
    End Sub

    Private Sub RadioButtonPlayCounterSound_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPlayCounterSound.CheckedChanged
        SetControls()
    End Sub

    Private Sub RadioButtonPlaySingleSound_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonPlaySingleSound.CheckedChanged
        SetControls()
    End Sub

    Private Sub ButtonBrowseSound_Click(sender As Object, e As EventArgs) Handles ButtonBrowseSound.Click
        Dim lBrowseSoundFile As New OpenFileDialog

        lBrowseSoundFile.Title = "Select a notification sound"
        lBrowseSoundFile.Multiselect = False

        ' The start folder is only set when the current text names an existing file; the current
        ' text is still offered as the file name.
        If File.Exists(TextBoxSound.Text) Then
            lBrowseSoundFile.InitialDirectory = Path.GetDirectoryName(TextBoxSound.Text)
        End If

        lBrowseSoundFile.FileName = TextBoxSound.Text
        lBrowseSoundFile.Filter = "Sound files|*.wav|All Files|*.*"
        ' The text box changes only when the user confirms, so cancelling keeps the previous path.
        If lBrowseSoundFile.ShowDialog = DialogResult.OK Then
            TextBoxSound.Text = lBrowseSoundFile.FileName
        End If
    End Sub

    Private Sub ButtonTestSound_Click(sender As Object, e As EventArgs) Handles ButtonTestSound.Click
        Try
            If TextBoxSound.Text IsNot Nothing Then
                If File.Exists(TextBoxSound.Text) Then
                    ' File existence is checked first so a missing file gets a specific message.
                    ' Other playback errors reach the Catch and are shown as they are.
                    My.Computer.Audio.Play(TextBoxSound.Text)
                Else
                    MsgBox("Could not find notification sound " & TextBoxSound.Text & "! ", MsgBoxStyle.Exclamation, _ProgramName)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
        End Try
    End Sub

    Private Sub ButtonBrowseFolder_Click(sender As Object, e As EventArgs) Handles ButtonBrowseFolder.Click
        Dim lBrowseFolder As New FolderBrowserDialog

        ' Presetting the selection only for an existing folder lets the browser open at a valid
        ' location.
        If Directory.Exists(TextBoxFolder.Text) Then
            lBrowseFolder.SelectedPath = TextBoxFolder.Text
        End If

        If lBrowseFolder.ShowDialog = DialogResult.OK Then
            TextBoxFolder.Text = lBrowseFolder.SelectedPath
        End If
    End Sub

    Private Sub ButtonFolderTest_Click(sender As Object, e As EventArgs) Handles ButtonFolderTest.Click
        Try
            If TextBoxFolder.Text IsNot Nothing Then
                ' verify that the folder exists
                If Directory.Exists(TextBoxFolder.Text) Then
                    Dim lFolder As String = TextBoxFolder.Text
                    ' A trailing backslash is added so that plain concatenation forms the path: a
                    ' folder of C:\snd gives C:\snd\1.wav.
                    If lFolder.EndsWith("\") = False Then
                        lFolder = lFolder + "\"
                    End If

                    ' if the folder exists, try to play 1.wav if it exists in that folder
                    If File.Exists(lFolder & "1.wav") Then
                        My.Computer.Audio.Play(lFolder & "1.wav")
                    Else
                        MsgBox("Could not locate 1.wav in folder " & lFolder & "! ", MsgBoxStyle.Exclamation, _ProgramName)
                    End If
                Else
                    MsgBox("Could not find notification folder " & TextBoxFolder.Text & "! ", MsgBoxStyle.Exclamation, _ProgramName)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
        End Try
    End Sub
End Class
