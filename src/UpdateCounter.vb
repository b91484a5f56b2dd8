''' <summary>
''' A dialog that lets the user choose an integer in NumericUpDown1 between caller-set bounds, and
''' confirms itself as OK after a few seconds without activity. StartTime marks the last activity,
''' and each value change, key press and mouse move resets it. On each tick, Timer1 compares the
''' current time with StartTime. OK, Cancel and the timeout all set DialogResult and hide the form
''' instead of closing it, so the caller can still read CurrentValue. Load, Shown and LostFocus
''' bring the form to the front and activate it, and ignore any errors from doing so.
''' </summary>
Public Class UpdateCounter

    ''' <summary>
    ''' The idle count starts when the form is created, before any activity is seen.
    ''' </summary>
    Private StartTime As Date = Now

    Public WriteOnly Property Minimum As Integer
        Set(value As Integer)
            NumericUpDown1.Minimum = value
        End Set
    End Property

    Public WriteOnly Property Maximum As Integer
        Set(value As Integer)
            NumericUpDown1.Maximum = value
        End Set
    End Property

    Public Property CurrentValue As Integer
        Get
            Return Convert.ToInt32(NumericUpDown1.Value)
        End Get
        Set(value As Integer)
            ' An out-of-range value on either side resets to Minimum instead of being clamped, so
            ' with bounds 1 to 10, setting 15 gives 1.
            If value > NumericUpDown1.Maximum Then
                NumericUpDown1.Value = NumericUpDown1.Minimum
            ElseIf value < NumericUpDown1.Minimum Then
                NumericUpDown1.Value = NumericUpDown1.Minimum
            Else
                NumericUpDown1.Value = value
            End If
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Hiding keeps the instance alive, so the chosen value can still be read.
        Me.Hide()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub NumericUpDown1_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDown1.ValueChanged
        StartTime = Now
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim interval As TimeSpan = (Now.Subtract(StartTime))
        ' Seconds is the seconds part of the span, so 6 seconds with no activity gives 6 and the
        ' dialog confirms as OK.
        If interval.Seconds > 5 Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Hide()
        End If

    End Sub

    Private Sub UpdateCounter_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        StartTime = Now
    End Sub

    Private Sub UpdateCounter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any failure to bring the form forward is skipped silently.
        On Error Resume Next
        Me.BringToFront()
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Pulls the form back to the front whenever it loses focus.
    ''' </summary>
    Private Sub UpdateCounter_LostFocus(sender As Object, e As EventArgs) Handles Me.LostFocus

        On Error Resume Next
        Me.BringToFront()
        Me.Activate()

    End Sub

    Private Sub UpdateCounter_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        StartTime = Now
    End Sub

    Private Sub UpdateCounter_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        On Error Resume Next
        Me.BringToFront()
        Me.Activate()
    End Sub

End Class
