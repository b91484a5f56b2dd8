' Connects the ribbon's counter controls to the shared _PresentationProperties object. Load fills
' the drop-downs and picks up a database file from the user's documents folder if one exists.
' Write-only properties let other code push stored settings into the controls. Click and
' TextChanged handlers copy the control values back into _PresentationProperties, and most of them
' then call EventHandler.SetControls so the ribbon refreshes. PopulateCurrentValue rebuilds the
' current-value list whenever the minimum, maximum or current value changes, so the list always
' covers the active range.
Imports System.Windows.Forms
Imports Microsoft.Office.Tools.Ribbon

Public Class Ribbon1

    ''' <summary>
    ''' Every click handler that ends in SetControls reads this field, so it must be assigned before
    ''' the user can click those controls.
    ''' </summary>
    Public EventHandler As CP10

    Private Sub Ribbon1_Load(sender As Object, e As RibbonUIEventArgs) Handles MyBase.Load

        Try

            ' The minimum list offers only 0 and 1, and the first entry (0) becomes the default.
            Me.ComboBoxMinimum.Items.Add(CreateRibbonDropDownItem())
            Me.ComboBoxMinimum.Items.Last.Label() = 0
            Me.ComboBoxMinimum.Items.Add(CreateRibbonDropDownItem())
            Me.ComboBoxMinimum.Items.Last.Label() = 1

            Me.ComboBoxMinimum.Text() = Me.ComboBoxMinimum.Items.First().Label

            ' The maximum list runs from 1 to 99, and the default is the last entry, 99.
            For intAppend = 1 To 99
                Me.ComboBoxMaximum.Items.Add(CreateRibbonDropDownItem())
                Me.ComboBoxMaximum.Items.Last.Label() = intAppend
            Next
            Me.ComboBoxMaximum.Text() = Me.ComboBoxMaximum.Items.Last().Label

            ' With no loaded properties, the current value starts at the minimum. So the defaults
            ' give a 0..99 list showing 0. The combo texts are strings that convert implicitly to
            ' the Integer parameters.
            If _PresentationProperties Is Nothing Then
                Call PopulateCurrentValue(Me.ComboBoxMinimum.Text, Me.ComboBoxMaximum.Text, Me.ComboBoxMinimum.Text)
            Else
                Call PopulateCurrentValue(Me.ComboBoxMinimum.Text, Me.ComboBoxMaximum.Text, _PresentationProperties.CounterValue)
            End If


            'the following code uses seconds
            For intAppend = 1 To 180
                Me.ComboBoxHideAfterSeconds.Items.Add(CreateRibbonDropDownItem())
                Me.ComboBoxHideAfterSeconds.Items.Last.Label() = intAppend
            Next
            Me.ComboBoxHideAfterSeconds.Text() = 10 '10 seconds


            ' The default database is cp.mdb under the company and program folders in the user's
            ' documents folder. Its existence alone turns SaveToDatabase on or off.
            Dim strDatabase As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & _ProgramCompany & "\" & _ProgramName & "\cp.mdb"
            If _PresentationProperties IsNot Nothing Then
                _PresentationProperties.SaveToDatabase = System.IO.File.Exists(strDatabase)
                If System.IO.File.Exists(strDatabase) Then _PresentationProperties.Database = strDatabase
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Function CreateRibbonDropDownItem() As RibbonDropDownItem
        Return Me.Factory.CreateRibbonDropDownItem()
    End Function

    ''' <summary>
    ''' The list is always rebuilt as 0 and 1, but the text is set to value whether or not value is
    ''' in the list.
    ''' </summary>
    Public WriteOnly Property Minimum As Integer
        Set(value As Integer)
            With Me.ComboBoxMinimum
                .Items.Clear()
                For intAppend = 0 To 1
                    .Items.Add(CreateRibbonDropDownItem())
                    .Items.Last.Label() = intAppend
                Next
                .Text() = value
            End With
        End Set
    End Property

    ''' <summary>
    ''' Reads _PresentationProperties.CounterMinimumValue without a null check, so the properties
    ''' must be loaded before this setter is used. If value is below that minimum, the loop adds
    ''' nothing but the text is still set.
    ''' </summary>
    Public WriteOnly Property Maximum As Integer
        Set(value As Integer)
            With Me.ComboBoxMaximum
                .Items.Clear()
                For intAppend = _PresentationProperties.CounterMinimumValue To value
                    .Items.Add(CreateRibbonDropDownItem())
                    .Items.Last.Label() = intAppend
                Next
                .Text() = value
            End With
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the current-value list from the present minimum and maximum texts before storing
    ''' the value.
    ''' </summary>
    Public WriteOnly Property Current As Integer
        Set(value As Integer)
            Call PopulateCurrentValue(Me.ComboBoxMinimum.Text, Me.ComboBoxMaximum.Text, value)
            If _PresentationProperties IsNot Nothing Then _PresentationProperties.CounterValue = value
        End Set
    End Property

    Public WriteOnly Property ResetCounterWhenSlideShowStarts As Boolean
        Set(value As Boolean)
            Me.CheckBoxResetCounterAtSlideShowStart.Checked() = value
        End Set
    End Property

    Public WriteOnly Property SaveToDatabase As Boolean
        Set(value As Boolean)
            Me.CheckBoxSaveToDatabase.Checked() = value
        End Set
    End Property

    Public WriteOnly Property HideCounterSlidesAfterIdleTime As Boolean
        Set(value As Boolean)
            Me.CheckBoxHideCounterSlidesAfterIdleTime.Checked() = value
        End Set
    End Property

    Public WriteOnly Property HideCounterSlidesAfter As Integer
        Set(value As Integer)
            Me.ComboBoxHideAfterSeconds.Text() = value
        End Set
    End Property

    Public WriteOnly Property OnUpdateJumpToFirstCounterSlide As Boolean
        Set(value As Boolean)
            Me.CheckBoxOnCounterUpdateJumpToFirstSlide.Checked() = value
        End Set
    End Property

    Public WriteOnly Property PlayNotificationSound As Boolean
        Set(value As Boolean)
            Me.CheckBoxPlayNotificationSound.Checked() = value
        End Set
    End Property

    ''' <summary>
    ''' Unchecking only clears the shape's flag. Checking also applies the counter to the shape and,
    ''' when the presentation has no counters yet, writes the first counter value.
    ''' </summary>
    Private Sub CheckBoxUseAsCounter_Click(sender As Object, e As RibbonControlEventArgs) Handles CheckBoxUseAsCounter.Click

        If _PresentationProperties IsNot Nothing AndAlso _ShapeProperties IsNot Nothing Then
            _ShapeProperties.CounterPointEnabled() = Me.CheckBoxUseAsCounter.Checked()
            If Me.CheckBoxUseAsCounter.Checked() Then
                Call _PresentationProperties.ApplyCounter(_ShapeProperties.Shape)
                If _PresentationProperties.NumberOfCounters() = 0 Then _PresentationProperties.WriteFirstCounter()
            End If
        End If

        Me.EventHandler.SetControls()

    End Sub

    ''' <summary>
    ''' Stores the setting. When it is turned off, the loop clears the Hidden flag on every slide of
    ''' the active presentation, not only on counter slides.
    ''' </summary>
    Private Sub CheckBoxHideCounterSlidesAfterIdleTime_Click(sender As Object, e As RibbonControlEventArgs) Handles CheckBoxHideCounterSlidesAfterIdleTime.Click

        If _PresentationProperties IsNot Nothing Then
            _PresentationProperties.HideCounterSlidesAfterIdleTime() = Me.CheckBoxHideCounterSlidesAfterIdleTime.Checked()
            If Me.CheckBoxHideCounterSlidesAfterIdleTime.Checked() = False Then
                'All counter slides must be visible. This is a configuration checker.
                For Each SlideX As Microsoft.Office.Interop.PowerPoint.Slide In Globals.CP10.Application.ActivePresentation.Slides
                    If SlideX.SlideShowTransition.Hidden() <> Microsoft.Office.Core.MsoTriState.msoFalse Then
                        SlideX.SlideShowTransition.Hidden() = Microsoft.Office.Core.MsoTriState.msoFalse
                    End If
                Next
            End If
        End If

        Me.EventHandler.SetControls()


    End Sub

    ''' <summary>
    ''' Like the other checkbox handlers, this mirrors the checkbox into the property store and then
    ''' refreshes the ribbon. SetControls is called even when no properties are loaded.
    ''' </summary>
    Private Sub CheckBoxOnCounterUpdateJumpToFirstSlide_Click(sender As Object, e As RibbonControlEventArgs) Handles CheckBoxOnCounterUpdateJumpToFirstSlide.Click

        If _PresentationProperties IsNot Nothing Then _PresentationProperties.OnUpdateJumpToFirstCounterSlide() = Me.CheckBoxOnCounterUpdateJumpToFirstSlide.Checked()

        Me.EventHandler.SetControls()

    End Sub

    Private Sub CheckBoxResetCounterAtSlideShowStart_Click(sender As Object, e As RibbonControlEventArgs) Handles CheckBoxResetCounterAtSlideShowStart.Click

        If _PresentationProperties IsNot Nothing Then _PresentationProperties.ResetCounterWhenSlideShowStarts() = Me.CheckBoxResetCounterAtSlideShowStart.Checked()

        Me.EventHandler.SetControls()

    End Sub

    Private Sub CheckBoxPlayNotificationSound_Click(sender As Object, e As RibbonControlEventArgs) Handles CheckBoxPlayNotificationSound.Click

        If _PresentationProperties IsNot Nothing Then _PresentationProperties.PlayNotificationSound() = Me.CheckBoxPlayNotificationSound.Checked()

        Me.EventHandler.SetControls()

    End Sub

    Private Sub CheckBoxSaveToDatabase_Click(sender As Object, e As RibbonControlEventArgs) Handles CheckBoxSaveToDatabase.Click

        If _PresentationProperties IsNot Nothing Then _PresentationProperties.SaveToDatabase() = Me.CheckBoxSaveToDatabase.Checked()

        Me.EventHandler.SetControls()

    End Sub

    ''' <summary>
    ''' Non-numeric text is ignored. A new minimum pulls a smaller current value up to it, for
    ''' example min 5 with current 2 gives current 5. The list is then rebuilt.
    ''' </summary>
    Private Sub ComboBoxMinimum_TextChanged(sender As Object, e As RibbonControlEventArgs) Handles ComboBoxMinimum.TextChanged

        If _PresentationProperties IsNot Nothing AndAlso IsNumeric(Me.ComboBoxMinimum.Text()) Then
            _PresentationProperties.CounterMinimumValue() = CInt(Me.ComboBoxMinimum.Text())
            If _PresentationProperties.CounterValue() < _PresentationProperties.CounterMinimumValue() Then _PresentationProperties.CounterValue() = _PresentationProperties.CounterMinimumValue
            Call PopulateCurrentValue(Me.ComboBoxMinimum.Text, Me.ComboBoxMaximum.Text, _PresentationProperties.CounterValue)
        End If

    End Sub

    ''' <summary>
    ''' When the current value exceeds the new maximum, it is reset to the minimum, not to the
    ''' maximum. For example min 0, max 10, current 15 gives current 0.
    ''' </summary>
    Private Sub ComboBoxMaximum_TextChanged(sender As Object, e As RibbonControlEventArgs) Handles ComboBoxMaximum.TextChanged

        If _PresentationProperties IsNot Nothing AndAlso IsNumeric(Me.ComboBoxMaximum.Text()) Then
            _PresentationProperties.CounterMaximumValue() = CInt(Me.ComboBoxMaximum.Text())
            If _PresentationProperties.CounterValue() > _PresentationProperties.CounterMaximumValue() Then _PresentationProperties.CounterValue() = _PresentationProperties.CounterMinimumValue()
            Call PopulateCurrentValue(Me.ComboBoxMinimum.Text, Me.ComboBoxMaximum.Text, _PresentationProperties.CounterValue)
        End If

    End Sub

    ''' <summary>
    ''' Offers the present database path as the starting file name. Cancelling the dialog leaves
    ''' Database unchanged.
    ''' </summary>
    Private Sub ButtonSetDatabase_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonSetDatabase.Click

        If _PresentationProperties IsNot Nothing Then
            Dim objDialog As New Windows.Forms.OpenFileDialog
            With objDialog
                .Title = "Select database for a shared counter"
                .Multiselect() = False
                .FileName() = _PresentationProperties.Database()
                .Filter() = "Microsoft Access databases|*.mdb;*.mde;*.accdb|All Files|*.*"
                If .ShowDialog() = DialogResult.OK Then _PresentationProperties.Database() = .FileName
            End With
        End If

        Me.EventHandler.SetControls()

    End Sub


    ''' <summary>
    ''' Only positive whole numbers are stored. Zero, negative or non-numeric text leaves the stored
    ''' seconds as they were, even though the box shows the new text.
    ''' </summary>
    Private Sub ComboBoxHideAfterSeconds_TextChanged(sender As Object, e As RibbonControlEventArgs) Handles ComboBoxHideAfterSeconds.TextChanged

        If _PresentationProperties IsNot Nothing AndAlso IsNumeric(Me.ComboBoxHideAfterSeconds.Text()) AndAlso CInt(Me.ComboBoxHideAfterSeconds.Text()) > 0 Then
            _PresentationProperties.HideCounterSlidesAfter() = CInt(Me.ComboBoxHideAfterSeconds.Text())
        End If

    End Sub

    ''' <summary>
    ''' The initial folder is taken from the current sound only when that file exists. Cancelling
    ''' keeps the old sound path.
    ''' </summary>
    Private Sub ButtonSetSound_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonSetSound.Click

        If _PresentationProperties IsNot Nothing Then
            Dim objDialog As New Windows.Forms.OpenFileDialog
            With objDialog
                .Title = "Select notification sound"
                .Multiselect() = False
                If System.IO.File.Exists(_PresentationProperties.NotificationSound()) Then .InitialDirectory() = System.IO.Path.GetDirectoryName(_PresentationProperties.NotificationSound())
                .FileName() = _PresentationProperties.NotificationSound()
                .Filter() = "Sound files|*.wav|All Files|*.*"
                If .ShowDialog() = DialogResult.OK Then _PresentationProperties.NotificationSound() = .FileName
            End With
        End If

        Me.EventHandler.SetControls()

    End Sub

    ''' <summary>
    ''' Accepts the bounds in either order by swapping them. For example min 5, max 2 gives the list
    ''' 2..5. A current value outside the range is replaced by the first item, so current 7 in that
    ''' list shows 2.
    ''' </summary>
    Private Sub PopulateCurrentValue(ByVal min As Integer, ByVal max As Integer, ByVal current As Integer)
        If min > max Then
            Dim intSwap As Integer = min
            min = max
            max = intSwap
        End If
        With Me.ComboBoxCurrentValue
            .Items.Clear()
            For intItemAppend = min To max
                .Items.Add(CreateRibbonDropDownItem())
                .Items.Last.Label() = intItemAppend
            Next
            ' Uses a non-short-circuit And, but both operands are plain comparisons, so the result
            ' is the same.
            If min <= current And current <= max Then
                .Text() = current
            Else
                .Text() = .Items.First.Label
            End If
        End With
    End Sub

    ''' <summary>
    ''' Clamps typed values. Above the maximum, the value is replaced by the minimum, so 120 with a
    ''' range of 0..99 becomes 0. Below the minimum, it is raised to the minimum. The result is then
    ''' stored as the counter value.
    ''' </summary>
    Private Sub ComboBoxCurrentValue_TextChanged(sender As Object, e As RibbonControlEventArgs) Handles ComboBoxCurrentValue.TextChanged

        If _PresentationProperties IsNot Nothing AndAlso IsNumeric(Me.ComboBoxCurrentValue.Text()) Then
            If CInt(Me.ComboBoxCurrentValue.Text) > _PresentationProperties.CounterMaximumValue Then Me.ComboBoxCurrentValue.Text() = _PresentationProperties.CounterMinimumValue
            If CInt(Me.ComboBoxCurrentValue.Text) < _PresentationProperties.CounterMinimumValue Then Me.ComboBoxCurrentValue.Text() = _PresentationProperties.CounterMinimumValue
            _PresentationProperties.CounterValue = CInt(Me.ComboBoxCurrentValue.Text)
        End If

    End Sub

    ''' <summary>
    ''' A null sound path does nothing. A missing file shows a message. Any playback error is also
    ''' reported by message instead of being raised.
    ''' </summary>
    Private Sub ButtonTestSound_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonTestSound.Click

        Try
            If _PresentationProperties IsNot Nothing AndAlso _PresentationProperties.NotificationSound IsNot Nothing Then
                If System.IO.File.Exists(_PresentationProperties.NotificationSound) Then
                    My.Computer.Audio.Play(_PresentationProperties.NotificationSound)
                Else
                    MsgBox("Could not find notification sound " & _PresentationProperties.NotificationSound & "! ", MsgBoxStyle.Exclamation, _ProgramName)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
        End Try

    End Sub

    ''' <summary>
    ''' On Error Resume Next skips any failing statement, so SetControls still runs if the about box
    ''' cannot be shown.
    ''' </summary>
    Private Sub ButtonMiscAbout_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonMiscAbout.Click

        On Error Resume Next

        With Globals.CP10.Application
            ' Passes the application window's position and size along with the product settings.
            ' The licence-info flag is passed inverted.
            Call PPLIB.Licensing.ShowAbout(.Left, .Top, .Width, .Height,
                                                    _Language,
                                                    PPLIB.OEMProductName,
                                                    PPLIB.OEMProductLongName,
                                                    PPLIB.OEMAboutImage,
                                                    PPLIB.OEMAboutDisableOrderButton,
                                                    PPLIB.OEMAboutDisableActivateButton,
                                                    PPLIB.OEMAboutDisableUnlockButton,
                                                    Not _ProductCapabilities_DisplayLicenseInfo,
                                                    My.Application.Info.Copyright)
        End With

        Me.EventHandler.SetControls()

    End Sub

    Private Sub ButtonMiscCheckForUpdates_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonMiscCheckForUpdates.Click

        On Error Resume Next

        Dim objVersion As System.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        Dim strVersion As String = objVersion.Major.ToString() & "." & objVersion.Minor.ToString() & "." & objVersion.Build.ToString() & "." & objVersion.Revision.ToString()
        ' When _OEM_Enabled is set, the configured check-for-updates address is started with the
        ' default handler instead of calling the library.
        If _OEM_Enabled = False Then
            PPLIB.Website.CheckForUpdatesURL(_ProductCode, _Language, strVersion)
        Else
            System.Diagnostics.Process.Start(_OEM_CheckForUpdates)
        End If

        Me.EventHandler.SetControls()

    End Sub

    Private Sub ButtonMiscWebsite_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonMiscWebsite.Click

        On Error Resume Next

        ' As with the other misc buttons, _OEM_Enabled chooses between the library call and the
        ' configured OEM address.
        If _OEM_Enabled = False Then
            Call PPLIB.Website.OpenCompanyWebsite("")
        Else
            System.Diagnostics.Process.Start(_OEM_GeneralWebsite)
        End If

        Me.EventHandler.SetControls()

    End Sub

    Private Sub ButtonMiscHelp_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonMiscHelp.Click

        On Error Resume Next

        ' The same four-part version string as the update check is passed to the support page.
        Dim objVersion As System.Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version
        Dim strVersion As String = objVersion.Major.ToString() & "." & objVersion.Minor.ToString() & "." & objVersion.Build.ToString() & "." & objVersion.Revision.ToString()
        If _OEM_Enabled = False Then
            Call PPLIB.Website.OpenSupportPage(_ProductCode, _Language, strVersion)
        Else
            System.Diagnostics.Process.Start(_OEM_SupportWebsite)
        End If

        Me.EventHandler.SetControls()

    End Sub

    ''' <summary>
    ''' Opens the sound settings as a modal dialog that works on the shared properties object. The
    ''' dialog is disposed once it closes.
    ''' </summary>
    Private Sub ButtonSound_Click(sender As Object, e As RibbonControlEventArgs) Handles ButtonSound.Click

        If _PresentationProperties IsNot Nothing Then
            Dim objSound As New frmSoundSettings
            With objSound
                .Properties = _PresentationProperties
                .ShowDialog()
                .Dispose()
            End With
        End If

        Me.EventHandler.SetControls()

    End Sub

End Class
