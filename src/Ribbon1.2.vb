' Keeps the counter settings of the active presentation, held in the shared
' _PresentationProperties object, in step with the ribbon's combo boxes and check boxes. Load
' fills the minimum, maximum and idle-seconds lists and builds the current-value list through
' PopulateCurrentValue. The write-only properties let other code push stored values back into the
' controls. The Click and TextChanged handlers copy each control's state into
' _PresentationProperties, but only when that object is not Nothing, and most click handlers then
' call EventHandler.SetControls. Any change to the minimum or maximum rebuilds the current-value
' list, so the three counter boxes stay consistent.
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Core
Imports PresentationPoint.Library
Imports System.IO
Imports System.Windows.Forms

Partial Public Class Ribbon1

    ''' <summary>
    ''' Fills the minimum list with 0 and 1 and the maximum list with 1 to 99, selecting 0 and 99,
    ''' then builds the current-value range from those texts. Any exception is swallowed, so a
    ''' failure leaves the ribbon partly filled instead of stopping the load.
    ''' </summary>
    Private Sub Ribbon1_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load
        Try
            With (ComboBoxMinimum)
                Dim i As Integer
                For i = 0 To 1
                    .Items.Add(CreateRibbonDropDownItem)
                    .Items.Last.Label = i.ToString
                Next
                .Text = .Items.First.Label
            End With

            With (ComboBoxMaximum)
                Dim i As Integer
                For i = 1 To 99
                    .Items.Add(CreateRibbonDropDownItem)
                    .Items.Last.Label = i.ToString
                Next
                .Text = .Items.Last.Label
            End With

            ' With no presentation properties yet, the current value starts at the minimum text.
            ' Otherwise the stored CounterValue is used, and PopulateCurrentValue falls back to
            ' the first item if that value lies outside the range.
            If (_PresentationProperties Is Nothing) Then
                Call PopulateCurrentValue(ComboBoxMinimum.Text, ComboBoxMaximum.Text, ComboBoxMinimum.Text)
            Else
                Call PopulateCurrentValue(ComboBoxMinimum.Text, ComboBoxMaximum.Text, _PresentationProperties.CounterValue)
            End If

            With ComboBoxHideAfterSeconds
                Dim i As Integer
                For i = 1 To 180
                    .Items.Add(CreateRibbonDropDownItem)
                    .Items.Last.Label = i.ToString
                Next
                ' The Integer 10 is converted implicitly to the combo text and is the default idle
                ' time in seconds.
                .Text = 10
            End With

            ' The path is the user's Documents folder, then the company and program folders, then
            ' cp.mdb. Saving to the database is switched on only if that file exists, and Database
            ' is overwritten only in that case, so an earlier path is kept otherwise.
            Dim mdbfile As String = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & _ProgramCompany & "\" & _ProgramName & "\cp.mdb"
            If (Not _PresentationProperties Is Nothing) Then
                _PresentationProperties.SaveToDatabase = File.Exists(mdbfile)
                If (File.Exists(mdbfile)) Then
                    _PresentationProperties.Database = mdbfile
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Ribbon items must be created through the ribbon's Factory, so every list entry in this class
    ''' goes through this helper.
    ''' </summary>
    Private Function CreateRibbonDropDownItem() As RibbonDropDownItem
        Return (Me.Factory.CreateRibbonDropDownItem)
    End Function

#Region "Properties"
    ''' <summary>
    ''' The item list is always rebuilt as 0 and 1, whatever value is given, so Text can end up
    ''' holding a value that is not among the items.
    ''' </summary>
    Public WriteOnly Property Minimum() As Integer
        Set(ByVal value As Integer)
            With ComboBoxMinimum
                .Items.Clear()
                For i As Integer = 0 To 1
                    .Items.Add(CreateRibbonDropDownItem)
                    .Items.Last.Label = i.ToString
                Next
                .Text = value
            End With
        End Set
    End Property
    Public WriteOnly Property Maximum() As Integer
        Set(ByVal value As Integer)
            With (ComboBoxMaximum)
                .Items.Clear()
                ' The list runs from the stored CounterMinimumValue up to value; for example,
                ' minimum 1 and value 5 gives items 1 to 5, while a value below the minimum leaves
                ' the list empty.
                For i As Integer = _PresentationProperties.CounterMinimumValue To value
                    .Items.Add(CreateRibbonDropDownItem)
                    .Items.Last.Label = i.ToString
                Next
                .Text = value
            End With
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the current-value list from the current minimum and maximum texts, then stores
    ''' value as CounterValue when presentation properties exist.
    ''' </summary>
    Public WriteOnly Property Current() As Integer
        Set(ByVal value As Integer)
            With ComboBoxCurrentValue
                Call PopulateCurrentValue(ComboBoxMinimum.Text, ComboBoxMaximum.Text, value)
            End With
            If (Not _PresentationProperties Is Nothing) Then _PresentationProperties.CounterValue = value
        End Set
    End Property

    ''' <summary>
    ''' This setter and the ones below only change the control; writing back to
    ''' _PresentationProperties happens in the matching Click or TextChanged handler.
    ''' </summary>
    Public WriteOnly Property ResetCounterWhenSlideShowStarts() As Boolean
        Set(ByVal value As Boolean)
            With CheckBoxResetCounterAtSlideShowStart
                .Checked = value
            End With
        End Set
    End Property
    Public WriteOnly Property SaveToDatabase() As Boolean
        Set(ByVal value As Boolean)
            With CheckBoxSaveToDatabase
                .Checked = value
            End With
        End Set
    End Property

    Public WriteOnly Property HideCounterSlidesAfterIdleTime() As Boolean
        Set(ByVal value As Boolean)
            With CheckBoxHideCounterSlidesAfterIdleTime
                .Checked = value
            End With
        End Set
    End Property
    Public WriteOnly Property HideCounterSlidesAfter() As Integer
        Set(ByVal value As Integer)
            With ComboBoxHideAfterSeconds
                .Text = value
            End With
        End Set
    End Property
    Public WriteOnly Property OnUpdateJumpToFirstCounterSlide() As Boolean
        Set(ByVal value As Boolean)
            With CheckBoxOnCounterUpdateJumpToFirstSlide
                .Checked = value
            End With
        End Set
    End Property
    Public WriteOnly Property PlayNotificationSound() As Boolean
        Set(ByVal value As Boolean)
            With CheckBoxPlayNotificationSound
                .Checked = value
            End With
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Checking the box marks the selected shape as a counter and applies the counter to it. If the
    ''' presentation then reports no counters, WriteFirstCounter is called. Unchecking only clears
    ''' the shape's flag.
    ''' </summary>
    Private Sub CheckBoxUseAsCounter_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles CheckBoxUseAsCounter.Click
        If (Not _PresentationProperties Is Nothing) AndAlso (Not _ShapeProperties Is Nothing) Then
            _ShapeProperties.CounterPointEnabled = CheckBoxUseAsCounter.Checked
            If CheckBoxUseAsCounter.Checked Then
                _PresentationProperties.ApplyCounter(_ShapeProperties.Shape)
                If (_PresentationProperties.NumberOfCounters = 0) Then
                    _PresentationProperties.WriteFirstCounter()
                End If
            End If
        End If
        EventHandler.SetControls()
    End Sub
    Private Sub CheckBoxHideCounterSlidesAfterIdleTime_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles CheckBoxHideCounterSlidesAfterIdleTime.Click
        If (Not _PresentationProperties Is Nothing) Then
            _PresentationProperties.HideCounterSlidesAfterIdleTime = CheckBoxHideCounterSlidesAfterIdleTime.Checked
            If (CheckBoxHideCounterSlidesAfterIdleTime.Checked = False) Then
                ' Turning idle hiding off unhides every slide of the active presentation. The
                ' comparison with msoFalse skips slides that are already visible, so they are not
                ' written again.
                For Each oSlide As Slide In Globals.CP10.Application.ActivePresentation.Slides()
                    If (oSlide.SlideShowTransition.Hidden <> MsoTriState.msoFalse) Then oSlide.SlideShowTransition.Hidden = MsoTriState.msoFalse
                Next
            End If
        End If
        EventHandler.SetControls()
    End Sub
    Private Sub CheckBoxOnCounterUpdateJumpToFirstSlide_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles CheckBoxOnCounterUpdateJumpToFirstSlide.Click
        If (Not _PresentationProperties Is Nothing) Then
            _PresentationProperties.OnUpdateJumpToFirstCounterSlide = CheckBoxOnCounterUpdateJumpToFirstSlide.Checked
        End If
        EventHandler.SetControls()
    End Sub
    Private Sub CheckBoxPlayNotificationSound_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles CheckBoxPlayNotificationSound.Click
        If (Not _PresentationProperties Is Nothing) Then
            _PresentationProperties.PlayNotificationSound = CheckBoxPlayNotificationSound.Checked
        End If
        EventHandler.SetControls()
    End Sub
    Private Sub CheckBoxResetCounterAtSlideShowStart_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles CheckBoxResetCounterAtSlideShowStart.Click
        If (Not _PresentationProperties Is Nothing) Then
            _PresentationProperties.ResetCounterWhenSlideShowStarts = CheckBoxResetCounterAtSlideShowStart.Checked
        End If
        EventHandler.SetControls()
    End Sub
    Private Sub CheckBoxSaveToDatabase_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles CheckBoxSaveToDatabase.Click
        If (Not _PresentationProperties Is Nothing) Then
            _PresentationProperties.SaveToDatabase = CheckBoxSaveToDatabase.Checked
        End If
        EventHandler.SetControls()
    End Sub

    ''' <summary>
    ''' A new minimum raises CounterValue to that minimum when the value falls below it, then
    ''' rebuilds the list. For example, moving the minimum from 0 to 1 while the value is 0 sets the
    ''' value to 1.
    ''' </summary>
    Private Sub ComboBoxMinimum_TextChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ComboBoxMinimum.TextChanged
        If (Not _PresentationProperties Is Nothing) AndAlso (IsNumeric(ComboBoxMinimum.Text)) Then
            _PresentationProperties.CounterMinimumValue = ComboBoxMinimum.Text
            If (_PresentationProperties.CounterValue < _PresentationProperties.CounterMinimumValue) Then
                _PresentationProperties.CounterValue = _PresentationProperties.CounterMinimumValue
            End If
            Call PopulateCurrentValue(ComboBoxMinimum.Text, ComboBoxMaximum.Text, _PresentationProperties.CounterValue)
        End If
    End Sub
    ''' <summary>
    ''' A value above the new maximum is reset to the minimum, not clamped to the maximum. For
    ''' example, with minimum 0, lowering the maximum from 99 to 10 while the value is 25 sets the
    ''' value to 0.
    ''' </summary>
    Private Sub ComboBoxMaximum_TextChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ComboBoxMaximum.TextChanged
        If (Not _PresentationProperties Is Nothing) AndAlso (IsNumeric(ComboBoxMaximum.Text)) Then
            _PresentationProperties.CounterMaximumValue = ComboBoxMaximum.Text
            If (_PresentationProperties.CounterValue > _PresentationProperties.CounterMaximumValue) Then
                _PresentationProperties.CounterValue = _PresentationProperties.CounterMinimumValue
            End If
            Call PopulateCurrentValue(ComboBoxMinimum.Text, ComboBoxMaximum.Text, _PresentationProperties.CounterValue)
        End If
    End Sub
    ''' <summary>
    ''' The dialog starts at the current database path, and cancelling leaves Database unchanged.
    ''' SaveToDatabase is not touched here.
    ''' </summary>
    Private Sub ButtonSetDatabase_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonSetDatabase.Click
        If (Not _PresentationProperties Is Nothing) Then
            Dim openFileDialog As New OpenFileDialog
            With (openFileDialog)
                .Title = "Select database for a shared counter"
                .Multiselect = False
                .FileName = _PresentationProperties.Database
                .Filter = "Microsoft Access databases|*.mdb;*.mde;*.accdb|All Files|*.*"
                If (.ShowDialog = DialogResult.OK) Then _PresentationProperties.Database = .FileName
            End With
        End If
        EventHandler.SetControls()
    End Sub
    Private Sub ComboBoxHideAfterSeconds_TextChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ComboBoxHideAfterSeconds.TextChanged
        ' Non-numeric text and values of 0 or less are ignored, so the previous
        ' HideCounterSlidesAfter stays in force.
        If (Not _PresentationProperties Is Nothing) AndAlso (IsNumeric(ComboBoxHideAfterSeconds.Text) AndAlso (CInt(ComboBoxHideAfterSeconds.Text) > 0)) Then
            _PresentationProperties.HideCounterSlidesAfter = CInt(ComboBoxHideAfterSeconds.Text)
        End If
    End Sub
    Private Sub ButtonSetSound_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonSetSound.Click
        If (Not _PresentationProperties Is Nothing) Then
            Dim openFileDialog As New OpenFileDialog
            With (openFileDialog)
                .Title = "Select notification sound"
                .Multiselect = False
                ' InitialDirectory is set only when the stored sound file exists; otherwise the
                ' dialog opens in its default folder.
                If (File.Exists(_PresentationProperties.NotificationSound)) Then .InitialDirectory = Path.GetDirectoryName(_PresentationProperties.NotificationSound)
                .FileName = _PresentationProperties.NotificationSound
                .Filter = "Sound files|*.wav;*.mp3|All Files|*.*"
                If (.ShowDialog = DialogResult.OK) Then _PresentationProperties.NotificationSound = .FileName
            End With
        End If
        EventHandler.SetControls()
    End Sub

    ''' <summary>
    ''' Swapping the bounds keeps the list ascending even when the arguments are reversed. For
    ''' example, min 5 and max 2 gives items 2 to 5, and equal bounds give a single item.
    ''' </summary>
    Private Sub PopulateCurrentValue(ByVal min As Integer, ByVal max As Integer, ByVal current As Integer)
        If (min > max) Then
            Dim tmp As Integer = min
            min = max
            max = tmp
        End If
        With (ComboBoxCurrentValue)
            Dim i As Integer
            .Items.Clear()
            For i = min To max
                .Items.Add(CreateRibbonDropDownItem)
                .Items.Last.Label = i.ToString
            Next
            ' A current value outside the range selects the first item, which after the swap is
            ' always the lower bound.
            If ((min <= current) And (current <= max)) Then
                .Text = current
            Else
                .Text = .Items.First.Label
            End If
        End With
    End Sub
    Private Sub ComboBoxCurrentValue_TextChanged(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ComboBoxCurrentValue.TextChanged
        If (Not _PresentationProperties Is Nothing) AndAlso (IsNumeric(ComboBoxCurrentValue.Text)) Then
            ' Range checks use the stored minimum and maximum, not the combo texts. Any entry
            ' outside that range is replaced by the minimum before it is stored. For example, with
            ' range 0 to 10, entering 12 sets both the text and CounterValue to 0.
            If CInt(ComboBoxCurrentValue.Text) > _PresentationProperties.CounterMaximumValue Then ComboBoxCurrentValue.Text = _PresentationProperties.CounterMinimumValue
            If CInt(ComboBoxCurrentValue.Text) < _PresentationProperties.CounterMinimumValue Then ComboBoxCurrentValue.Text = _PresentationProperties.CounterMinimumValue
            _PresentationProperties.CounterValue = ComboBoxCurrentValue.Text
        End If
    End Sub

    ''' <summary>
    ''' A missing sound file produces a message naming the path, and any exception raised during
    ''' playback is shown in a message box instead of propagating. A Nothing path skips the whole
    ''' test.
    ''' </summary>
    Private Sub ButtonTestSound_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles ButtonTestSound.Click
        Try
            If (Not _PresentationProperties Is Nothing) AndAlso (Not _PresentationProperties.NotificationSound Is Nothing) Then
                If (File.Exists(_PresentationProperties.NotificationSound)) Then
                    My.Computer.Audio.Play(_PresentationProperties.NotificationSound)
                Else
                    MsgBox("Could not find notification sound " & _PresentationProperties.NotificationSound & "! ", MsgBoxStyle.Exclamation, _ProgramName)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
        End Try
    End Sub
End Class
