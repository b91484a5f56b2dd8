Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSoundSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(frmSoundSettings))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.CheckBoxUseSoundNotification = New System.Windows.Forms.CheckBox()
        Me.RadioButtonPlaySingleSound = New System.Windows.Forms.RadioButton()
        Me.RadioButtonPlayCounterSound = New System.Windows.Forms.RadioButton()
        Me.TextBoxSound = New System.Windows.Forms.TextBox()
        Me.ButtonBrowseSound = New System.Windows.Forms.Button()
        Me.LabelSound = New System.Windows.Forms.Label()
        Me.ButtonTestSound = New System.Windows.Forms.Button()
        Me.LabelFolder = New System.Windows.Forms.Label()
        Me.ButtonBrowseFolder = New System.Windows.Forms.Button()
        Me.TextBoxFolder = New System.Windows.Forms.TextBox()
        Me.ButtonFolderTest = New System.Windows.Forms.Button()
        Me.CheckBoxUseDelay = New System.Windows.Forms.CheckBox()
        Me.NumericUpDownDelay = New System.Windows.Forms.NumericUpDown()
        Me.LabelDelayMilliSeconds = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.NumericUpDownDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(458, 294)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 11
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'CheckBoxUseSoundNotification
        '
        Me.CheckBoxUseSoundNotification.AutoSize = True
        Me.CheckBoxUseSoundNotification.Location = New System.Drawing.Point(12, 12)
        Me.CheckBoxUseSoundNotification.Name = "CheckBoxUseSoundNotification"
        Me.CheckBoxUseSoundNotification.Size = New System.Drawing.Size(149, 17)
        Me.CheckBoxUseSoundNotification.TabIndex = 0
        Me.CheckBoxUseSoundNotification.Text = "Use notification sounds"
        Me.CheckBoxUseSoundNotification.UseVisualStyleBackColor = True
        '
        'RadioButtonPlaySingleSound
        '
        Me.RadioButtonPlaySingleSound.AutoSize = True
        Me.RadioButtonPlaySingleSound.Location = New System.Drawing.Point(32, 35)
        Me.RadioButtonPlaySingleSound.Name = "RadioButtonPlaySingleSound"
        Me.RadioButtonPlaySingleSound.Size = New System.Drawing.Size(307, 17)
        Me.RadioButtonPlaySingleSound.TabIndex = 1
        Me.RadioButtonPlaySingleSound.TabStop = True
        Me.RadioButtonPlaySingleSound.Text = "Play this notification sound when the number changes"
        Me.RadioButtonPlaySingleSound.UseVisualStyleBackColor = True
        '
        'RadioButtonPlayCounterSound
        '
        Me.RadioButtonPlayCounterSound.AutoSize = True
        Me.RadioButtonPlayCounterSound.Location = New System.Drawing.Point(32, 118)
        Me.RadioButtonPlayCounterSound.Name = "RadioButtonPlayCounterSound"
        Me.RadioButtonPlayCounterSound.Size = New System.Drawing.Size(351, 17)
        Me.RadioButtonPlayCounterSound.TabIndex = 5
        Me.RadioButtonPlayCounterSound.TabStop = True
        Me.RadioButtonPlayCounterSound.Text = "Play an individual audio file based on the current counter value"
        Me.RadioButtonPlayCounterSound.UseVisualStyleBackColor = True
        '
        'TextBoxSound
        '
        Me.TextBoxSound.Location = New System.Drawing.Point(110, 58)
        Me.TextBoxSound.Multiline = True
        Me.TextBoxSound.Name = "TextBoxSound"
        Me.TextBoxSound.Size = New System.Drawing.Size(411, 51)
        Me.TextBoxSound.TabIndex = 2
        '
        'ButtonBrowseSound
        '
        Me.ButtonBrowseSound.Location = New System.Drawing.Point(527, 57)
        Me.ButtonBrowseSound.Name = "ButtonBrowseSound"
        Me.ButtonBrowseSound.Size = New System.Drawing.Size(75, 23)
        Me.ButtonBrowseSound.TabIndex = 3
        Me.ButtonBrowseSound.Text = "Browse"
        Me.ButtonBrowseSound.UseVisualStyleBackColor = True
        '
        'LabelSound
        '
        Me.LabelSound.AutoSize = True
        Me.LabelSound.Location = New System.Drawing.Point(48, 61)
        Me.LabelSound.Name = "LabelSound"
        Me.LabelSound.Size = New System.Drawing.Size(44, 13)
        Me.LabelSound.TabIndex = 7
        Me.LabelSound.Text = "Sound:"
        '
        'ButtonTestSound
        '
        Me.ButtonTestSound.Location = New System.Drawing.Point(527, 86)
        Me.ButtonTestSound.Name = "ButtonTestSound"
        Me.ButtonTestSound.Size = New System.Drawing.Size(75, 23)
        Me.ButtonTestSound.TabIndex = 4
        Me.ButtonTestSound.Text = "Test"
        Me.ButtonTestSound.UseVisualStyleBackColor = True
        '
        'LabelFolder
        '
        Me.LabelFolder.AutoSize = True
        Me.LabelFolder.Location = New System.Drawing.Point(48, 144)
        Me.LabelFolder.Name = "LabelFolder"
        Me.LabelFolder.Size = New System.Drawing.Size(43, 13)
        Me.LabelFolder.TabIndex = 11
        Me.LabelFolder.Text = "Folder:"
        '
        'ButtonBrowseFolder
        '
        Me.ButtonBrowseFolder.Location = New System.Drawing.Point(527, 140)
        Me.ButtonBrowseFolder.Name = "ButtonBrowseFolder"
        Me.ButtonBrowseFolder.Size = New System.Drawing.Size(75, 23)
        Me.ButtonBrowseFolder.TabIndex = 7
        Me.ButtonBrowseFolder.Text = "Browse"
        Me.ButtonBrowseFolder.UseVisualStyleBackColor = True
        '
        'TextBoxFolder
        '
        Me.TextBoxFolder.Location = New System.Drawing.Point(110, 141)
        Me.TextBoxFolder.Multiline = True
        Me.TextBoxFolder.Name = "TextBoxFolder"
        Me.TextBoxFolder.Size = New System.Drawing.Size(411, 51)
        Me.TextBoxFolder.TabIndex = 6
        '
        'ButtonFolderTest
        '
        Me.ButtonFolderTest.Location = New System.Drawing.Point(527, 169)
        Me.ButtonFolderTest.Name = "ButtonFolderTest"
        Me.ButtonFolderTest.Size = New System.Drawing.Size(75, 23)
        Me.ButtonFolderTest.TabIndex = 8
        Me.ButtonFolderTest.Text = "Test"
        Me.ButtonFolderTest.UseVisualStyleBackColor = True
        '
        'CheckBoxUseDelay
        '
        Me.CheckBoxUseDelay.AutoSize = True
        Me.CheckBoxUseDelay.Location = New System.Drawing.Point(32, 204)
        Me.CheckBoxUseDelay.Name = "CheckBoxUseDelay"
        Me.CheckBoxUseDelay.Size = New System.Drawing.Size(189, 17)
        Me.CheckBoxUseDelay.TabIndex = 9
        Me.CheckBoxUseDelay.Text = "Use an announcement delay of:"
        Me.CheckBoxUseDelay.UseVisualStyleBackColor = True
        '
        'NumericUpDownDelay
        '
        Me.NumericUpDownDelay.Location = New System.Drawing.Point(227, 203)
        Me.NumericUpDownDelay.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.NumericUpDownDelay.Name = "NumericUpDownDelay"
        Me.NumericUpDownDelay.Size = New System.Drawing.Size(74, 22)
        Me.NumericUpDownDelay.TabIndex = 10
        Me.NumericUpDownDelay.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.NumericUpDownDelay.Value = New Decimal(New Integer() {500, 0, 0, 0})
        '
        'LabelDelayMilliSeconds
        '
        Me.LabelDelayMilliSeconds.AutoSize = True
        Me.LabelDelayMilliSeconds.Location = New System.Drawing.Point(307, 205)
        Me.LabelDelayMilliSeconds.Name = "LabelDelayMilliSeconds"
        Me.LabelDelayMilliSeconds.Size = New System.Drawing.Size(70, 13)
        Me.LabelDelayMilliSeconds.TabIndex = 16
        Me.LabelDelayMilliSeconds.Text = "milliseconds"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(31, 239)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(573, 43)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'frmSoundSettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(616, 335)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LabelDelayMilliSeconds)
        Me.Controls.Add(Me.NumericUpDownDelay)
        Me.Controls.Add(Me.CheckBoxUseDelay)
        Me.Controls.Add(Me.ButtonFolderTest)
        Me.Controls.Add(Me.LabelFolder)
        Me.Controls.Add(Me.ButtonBrowseFolder)
        Me.Controls.Add(Me.TextBoxFolder)
        Me.Controls.Add(Me.ButtonTestSound)
        Me.Controls.Add(Me.LabelSound)
        Me.Controls.Add(Me.ButtonBrowseSound)
        Me.Controls.Add(Me.TextBoxSound)
        Me.Controls.Add(Me.RadioButtonPlayCounterSound)
        Me.Controls.Add(Me.RadioButtonPlaySingleSound)
        Me.Controls.Add(Me.CheckBoxUseSoundNotification)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSoundSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sound settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.NumericUpDownDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents CheckBoxUseSoundNotification As CheckBox
    Friend WithEvents RadioButtonPlaySingleSound As RadioButton
    Friend WithEvents RadioButtonPlayCounterSound As RadioButton
    Friend WithEvents TextBoxSound As TextBox
    Friend WithEvents ButtonBrowseSound As Button
    Friend WithEvents LabelSound As Label
    Friend WithEvents ButtonTestSound As Button
    Friend WithEvents LabelFolder As Label
    Friend WithEvents ButtonBrowseFolder As Button
    Friend WithEvents TextBoxFolder As TextBox
    Friend WithEvents ButtonFolderTest As Button
    Friend WithEvents CheckBoxUseDelay As CheckBox
    Friend WithEvents NumericUpDownDelay As NumericUpDown
    Friend WithEvents LabelDelayMilliSeconds As Label
    Friend WithEvents Label5 As Label
End Class
