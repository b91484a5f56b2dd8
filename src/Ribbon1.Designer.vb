Partial Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Ribbon1))
        Me.TabCounterPoint = Me.Factory.CreateRibbonTab
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.CheckBoxUseAsCounter = Me.Factory.CreateRibbonCheckBox
        Me.CheckBoxResetCounterAtSlideShowStart = Me.Factory.CreateRibbonCheckBox
        Me.Separator1 = Me.Factory.CreateRibbonSeparator
        Me.ComboBoxMinimum = Me.Factory.CreateRibbonComboBox
        Me.ComboBoxMaximum = Me.Factory.CreateRibbonComboBox
        Me.ComboBoxCurrentValue = Me.Factory.CreateRibbonComboBox
        Me.Separator4 = Me.Factory.CreateRibbonSeparator
        Me.CheckBoxSaveToDatabase = Me.Factory.CreateRibbonCheckBox
        Me.ButtonSetDatabase = Me.Factory.CreateRibbonButton
        Me.Group4 = Me.Factory.CreateRibbonGroup
        Me.ButtonSound = Me.Factory.CreateRibbonButton
        Me.CheckBoxPlayNotificationSound = Me.Factory.CreateRibbonCheckBox
        Me.ButtonSetSound = Me.Factory.CreateRibbonButton
        Me.ButtonTestSound = Me.Factory.CreateRibbonButton
        Me.Group2 = Me.Factory.CreateRibbonGroup
        Me.CheckBoxHideCounterSlidesAfterIdleTime = Me.Factory.CreateRibbonCheckBox
        Me.ComboBoxHideAfterSeconds = Me.Factory.CreateRibbonComboBox
        Me.CheckBoxOnCounterUpdateJumpToFirstSlide = Me.Factory.CreateRibbonCheckBox
        Me.Group3 = Me.Factory.CreateRibbonGroup
        Me.ButtonMiscWebsite = Me.Factory.CreateRibbonButton
        Me.ButtonMiscHelp = Me.Factory.CreateRibbonButton
        Me.ButtonMiscCheckForUpdates = Me.Factory.CreateRibbonButton
        Me.ButtonMiscAbout = Me.Factory.CreateRibbonButton
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.TabCounterPoint.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.Group4.SuspendLayout()
        Me.Group2.SuspendLayout()
        Me.Group3.SuspendLayout()
        Me.Tab1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabCounterPoint
        '
        Me.TabCounterPoint.Groups.Add(Me.Group1)
        Me.TabCounterPoint.Groups.Add(Me.Group4)
        Me.TabCounterPoint.Groups.Add(Me.Group2)
        Me.TabCounterPoint.Groups.Add(Me.Group3)
        Me.TabCounterPoint.Label = "CounterPoint"
        Me.TabCounterPoint.Name = "TabCounterPoint"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.CheckBoxUseAsCounter)
        Me.Group1.Items.Add(Me.CheckBoxResetCounterAtSlideShowStart)
        Me.Group1.Items.Add(Me.Separator1)
        Me.Group1.Items.Add(Me.ComboBoxMinimum)
        Me.Group1.Items.Add(Me.ComboBoxMaximum)
        Me.Group1.Items.Add(Me.ComboBoxCurrentValue)
        Me.Group1.Items.Add(Me.Separator4)
        Me.Group1.Items.Add(Me.CheckBoxSaveToDatabase)
        Me.Group1.Items.Add(Me.ButtonSetDatabase)
        Me.Group1.Label = "Settings"
        Me.Group1.Name = "Group1"
        '
        'CheckBoxUseAsCounter
        '
        Me.CheckBoxUseAsCounter.Label = "Use shape as counter"
        Me.CheckBoxUseAsCounter.Name = "CheckBoxUseAsCounter"
        '
        'CheckBoxResetCounterAtSlideShowStart
        '
        Me.CheckBoxResetCounterAtSlideShowStart.Label = "Reset counter when slide show starts"
        Me.CheckBoxResetCounterAtSlideShowStart.Name = "CheckBoxResetCounterAtSlideShowStart"
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        '
        'ComboBoxMinimum
        '
        Me.ComboBoxMinimum.Label = "Minimum:"
        Me.ComboBoxMinimum.Name = "ComboBoxMinimum"
        Me.ComboBoxMinimum.SizeString = "99999"
        Me.ComboBoxMinimum.Text = Nothing
        '
        'ComboBoxMaximum
        '
        Me.ComboBoxMaximum.Label = "Maximum:"
        Me.ComboBoxMaximum.Name = "ComboBoxMaximum"
        Me.ComboBoxMaximum.SizeString = "99999"
        Me.ComboBoxMaximum.Text = Nothing
        '
        'ComboBoxCurrentValue
        '
        Me.ComboBoxCurrentValue.Label = "Current:"
        Me.ComboBoxCurrentValue.Name = "ComboBoxCurrentValue"
        Me.ComboBoxCurrentValue.SizeString = "99999"
        Me.ComboBoxCurrentValue.Text = Nothing
        '
        'Separator4
        '
        Me.Separator4.Name = "Separator4"
        '
        'CheckBoxSaveToDatabase
        '
        Me.CheckBoxSaveToDatabase.Label = "Save to database"
        Me.CheckBoxSaveToDatabase.Name = "CheckBoxSaveToDatabase"
        '
        'ButtonSetDatabase
        '
        Me.ButtonSetDatabase.Label = "Set database"
        Me.ButtonSetDatabase.Name = "ButtonSetDatabase"
        '
        'Group4
        '
        Me.Group4.Items.Add(Me.ButtonSound)
        Me.Group4.Items.Add(Me.CheckBoxPlayNotificationSound)
        Me.Group4.Items.Add(Me.ButtonSetSound)
        Me.Group4.Items.Add(Me.ButtonTestSound)
        Me.Group4.Label = "Sound"
        Me.Group4.Name = "Group4"
        '
        'ButtonSound
        '
        Me.ButtonSound.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonSound.Label = "Settings"
        Me.ButtonSound.Name = "ButtonSound"
        Me.ButtonSound.OfficeImageId = "AudioInsert"
        Me.ButtonSound.ShowImage = True
        '
        'CheckBoxPlayNotificationSound
        '
        Me.CheckBoxPlayNotificationSound.Label = "Play notification sound"
        Me.CheckBoxPlayNotificationSound.Name = "CheckBoxPlayNotificationSound"
        '
        'ButtonSetSound
        '
        Me.ButtonSetSound.Label = "Set sound"
        Me.ButtonSetSound.Name = "ButtonSetSound"
        '
        'ButtonTestSound
        '
        Me.ButtonTestSound.Label = "Test"
        Me.ButtonTestSound.Name = "ButtonTestSound"
        '
        'Group2
        '
        Me.Group2.Items.Add(Me.CheckBoxHideCounterSlidesAfterIdleTime)
        Me.Group2.Items.Add(Me.ComboBoxHideAfterSeconds)
        Me.Group2.Items.Add(Me.CheckBoxOnCounterUpdateJumpToFirstSlide)
        Me.Group2.Label = "Behavior"
        Me.Group2.Name = "Group2"
        '
        'CheckBoxHideCounterSlidesAfterIdleTime
        '
        Me.CheckBoxHideCounterSlidesAfterIdleTime.Label = "Hide counter slides after idle time"
        Me.CheckBoxHideCounterSlidesAfterIdleTime.Name = "CheckBoxHideCounterSlidesAfterIdleTime"
        '
        'ComboBoxHideAfterSeconds
        '
        Me.ComboBoxHideAfterSeconds.Label = "Hide after seconds:"
        Me.ComboBoxHideAfterSeconds.Name = "ComboBoxHideAfterSeconds"
        Me.ComboBoxHideAfterSeconds.SizeString = "99999"
        Me.ComboBoxHideAfterSeconds.Text = Nothing
        '
        'CheckBoxOnCounterUpdateJumpToFirstSlide
        '
        Me.CheckBoxOnCounterUpdateJumpToFirstSlide.Label = "On update jump to first counter slide"
        Me.CheckBoxOnCounterUpdateJumpToFirstSlide.Name = "CheckBoxOnCounterUpdateJumpToFirstSlide"
        '
        'Group3
        '
        Me.Group3.Items.Add(Me.ButtonMiscWebsite)
        Me.Group3.Items.Add(Me.ButtonMiscHelp)
        Me.Group3.Items.Add(Me.ButtonMiscCheckForUpdates)
        Me.Group3.Items.Add(Me.ButtonMiscAbout)
        Me.Group3.Label = "Miscellaneous"
        Me.Group3.Name = "Group3"
        '
        'ButtonMiscWebsite
        '
        Me.ButtonMiscWebsite.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonMiscWebsite.Image = My.Resources.Resources.website
        Me.ButtonMiscWebsite.Label = "Website"
        Me.ButtonMiscWebsite.Name = "ButtonMiscWebsite"
        Me.ButtonMiscWebsite.ShowImage = True
        '
        'ButtonMiscHelp
        '
        Me.ButtonMiscHelp.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonMiscHelp.Image = My.Resources.Resources.help
        Me.ButtonMiscHelp.Label = "Help"
        Me.ButtonMiscHelp.Name = "ButtonMiscHelp"
        Me.ButtonMiscHelp.ShowImage = True
        '
        'ButtonMiscCheckForUpdates
        '
        Me.ButtonMiscCheckForUpdates.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonMiscCheckForUpdates.Image = My.Resources.Resources.checkforupdate
        Me.ButtonMiscCheckForUpdates.Label = "Check for updates"
        Me.ButtonMiscCheckForUpdates.Name = "ButtonMiscCheckForUpdates"
        Me.ButtonMiscCheckForUpdates.ShowImage = True
        '
        'ButtonMiscAbout
        '
        Me.ButtonMiscAbout.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.ButtonMiscAbout.Image = CType(resources.GetObject("ButtonMiscAbout.Image"), System.Drawing.Image)
        Me.ButtonMiscAbout.Label = "About"
        Me.ButtonMiscAbout.Name = "ButtonMiscAbout"
        Me.ButtonMiscAbout.ShowImage = True
        '
        'Tab1
        '
        Me.Tab1.Label = "Tab1"
        Me.Tab1.Name = "Tab1"
        '
        'Ribbon1
        '
        Me.Name = "Ribbon1"
        Me.RibbonType = "Microsoft.PowerPoint.Presentation"
        Me.Tabs.Add(Me.TabCounterPoint)
        Me.TabCounterPoint.ResumeLayout(False)
        Me.TabCounterPoint.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.Group4.ResumeLayout(False)
        Me.Group4.PerformLayout()
        Me.Group2.ResumeLayout(False)
        Me.Group2.PerformLayout()
        Me.Group3.ResumeLayout(False)
        Me.Group3.PerformLayout()
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabCounterPoint As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Group3 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents CheckBoxUseAsCounter As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents CheckBoxResetCounterAtSlideShowStart As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents Separator1 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents ComboBoxMinimum As Microsoft.Office.Tools.Ribbon.RibbonComboBox
    Friend WithEvents ComboBoxMaximum As Microsoft.Office.Tools.Ribbon.RibbonComboBox
    Friend WithEvents Separator4 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents CheckBoxSaveToDatabase As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents ButtonSetDatabase As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents CheckBoxHideCounterSlidesAfterIdleTime As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents ComboBoxHideAfterSeconds As Microsoft.Office.Tools.Ribbon.RibbonComboBox
    Friend WithEvents Group2 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents CheckBoxOnCounterUpdateJumpToFirstSlide As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents ButtonMiscWebsite As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonMiscHelp As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonMiscCheckForUpdates As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonMiscAbout As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group4 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ComboBoxCurrentValue As Microsoft.Office.Tools.Ribbon.RibbonComboBox
    Friend WithEvents ButtonSound As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents CheckBoxPlayNotificationSound As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents ButtonSetSound As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents ButtonTestSound As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
