' The start: an example host doing PowerPoint's part for the add-in. It creates the PowerPoint
' stand-in with a new presentation, loads CP10 through the runtime stand-in as PowerPoint loads an
' add-in, activates the presentation's window, then takes one user action a line from standard
' input and prints what changed. The windows the add-in opens are answered from standard input too.

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Ribbon

''' <summary>
''' Drives the loaded add-in from the console. Main reads one line at a time and Act carries it out
''' on the presentation or the ribbon. Main compares the lines Snapshot returns before and after, so
''' only entries that are new or whose text changed get printed. A Forms timer calls AnswerWindows,
''' which reads answers for an open dialog from the same console, nested inside whichever action
''' opened that dialog. Controls and Find reach the ribbon only through the Ribbon field, which Main
''' fills before the first command.
''' </summary>
Module Program
    Private ReadOnly PowerPoint As New Microsoft.Office.Interop.PowerPoint.Application
    Private Presentation As Presentation
    Private Ribbon As RibbonBase
    ''' <summary>
    ''' True from the moment a button press is queued until it runs; AnswerWindows returns at once
    ''' meanwhile, since the same dialog is still open and would otherwise be prompted again.
    ''' </summary>
    Private Pressing As Boolean

    Private Const Help As String = "actions: slide [title] | textbox SLIDE TEXT | shape SLIDE [TEXT] | line SLIDE | select SLIDE SHAPE | " &
        "click CONTROL | type CONTROL TEXT | start | wait SECONDS | end | slides | show | ribbon | quit"

    <STAThread>
    Sub Main()
        ' A Forms timer ticks only while this thread pumps messages, that is inside a modal
        ' dialog's own loop or during the wait action's DoEvents, and not while Main blocks in
        ' ReadLine.
        Dim windows As New Timer With {.Interval = 100}
        AddHandler windows.Tick, AddressOf AnswerWindows
        windows.Start()
        Presentation = PowerPoint.Presentations.Add()
        Dim addIn As AddInBase = AddInBase.Load(Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CP10.dll")), PowerPoint)
        ' Only the first ribbon the add-in created is driven.
        Ribbon = addIn.Ribbons(0)
        ' Activate makes this window the active one and raises WindowActivate, so handlers the
        ' add-in attached at startup see a presentation before the first command.
        Presentation.Windows(1).Activate()
        Console.WriteLine("CP10 is loaded. " & Help)
        Do
            Console.Write("> ")
            Dim line As String = Console.ReadLine()
            ' End of input counts as quit, so the add-in is still unloaded when piped input runs
            ' out.
            If line Is Nothing OrElse line.Trim() = "quit" Then Exit Do
            Dim before As List(Of String) = Snapshot()
            Try
                ' A limit of three keeps the rest of the line together: "textbox 1 Hello world"
                ' gives "textbox", "1" and "Hello world".
                Act(line.Trim().Split({" "c}, 3))
            Catch ex As Exception
                Console.WriteLine("  not done: " & ex.Message)
            End Try
            ' Except compares whole strings and yields distinct ones, so a changed entry prints in
            ' its new form and a removed one prints nothing; adding a second slide to a one-slide
            ' deck prints just "slide 2".
            For Each changed In Snapshot().Except(before)
                Console.WriteLine("  " & changed)
            Next
        Loop
        addIn.Unload()
    End Sub

    Private Sub Act(words() As String)
        Select Case words(0)
            Case "slide"
                ' The slide goes at the end; only a second word of exactly "title" gives the title
                ' layout.
                Presentation.Slides.Add(Presentation.Slides.Count + 1, If(words.Length > 1 AndAlso words(1) = "title", PpSlideLayout.ppLayoutTitleOnly, PpSlideLayout.ppLayoutBlank))
            Case "textbox"
                ' The slide number stays text and the collection's indexer turns it into a
                ' position; without a third word, words(2) is out of range and the action is
                ' reported as not done.
                Presentation.Slides(words(1)).Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 10, 10, 200, 50).TextFrame.TextRange.Text = words(2)
            Case "shape"
                Presentation.Slides(words(1)).Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 10, 10, 200, 50).TextFrame.TextRange.Text = If(words.Length > 2, words(2), "")
            Case "line"
                Presentation.Slides(words(1)).Shapes.AddLine(10, 10, 200, 50)
            Case "select"
                ' The shape is picked by its one-based place on the slide, the same number
                ' Snapshot prints after "shape".
                Presentation.Slides(words(1)).Shapes(words(2)).Select()
            Case "click"
                Dim control As RibbonControl = Find(words(1))
                ' Only a notice: the click still goes through, and the ribbon control itself
                ' ignores it when disabled.
                If Not control.Enabled Then Console.WriteLine("  " & words(1) & " is disabled")
                ' Late-bound because the button and the check box each declare PerformClick and
                ' RibbonControl does not; naming a control without it, such as a combo box, fails
                ' at run time.
                CObj(control).PerformClick()
            Case "type"
                ' Find returns the base type, so naming anything but a combo box fails the
                ' conversion here.
                Dim combo As RibbonComboBox = Find(words(1))
                If Not combo.Enabled Then Console.WriteLine("  " & words(1) & " is disabled")
                combo.TypeText(If(words.Length > 2, words(2), ""))
            Case "start"
                Presentation.SlideShowSettings.Run()
            Case "wait"
                ' Pumping messages every 50 ms lets Forms timers, the dialog timer included, tick
                ' while the clock runs; "wait 1.5" pumps for about one and a half seconds.
                Dim until As Date = Now.AddSeconds(CDbl(words(1)))
                Do While Now < until
                    System.Windows.Forms.Application.DoEvents()
                    Threading.Thread.Sleep(50)
                Loop
            Case "end"
                Presentation.SlideShowWindow.View.Exit()
            Case "slides", "show", "ribbon"
                ' TrimEnd turns "slides" into the "slide" prefix and leaves "show" and "ribbon"
                ' alone, so the slides action also lists the "slide N shape M" lines.
                For Each shown In Snapshot().Where(Function(s) s.StartsWith(words(0).TrimEnd("s"c)))
                    Console.WriteLine("  " & shown)
                Next
            Case Else
                Console.WriteLine(Help)
        End Select
    End Sub

    Private Function Find(name As String) As RibbonControl
        Return Controls().First(Function(c) c.Name = name)
    End Function

    Private Function Controls() As IEnumerable(Of RibbonControl)
        ' Only items inside groups count, not the tabs or groups themselves; separators are left
        ' out, so they are neither shown nor findable.
        Return Ribbon.Tabs.SelectMany(Function(t) t.Groups).SelectMany(Function(g) g.Items).Where(Function(c) Not TypeOf c Is RibbonSeparator)
    End Function

    ''' <summary>What the user can see: the slides with their shapes, the show and the ribbon.</summary>
    Private Function Snapshot() As List(Of String)
        Dim seen As New List(Of String)
        For Each sld As Slide In Presentation.Slides
            seen.Add("slide " & sld.SlideIndex & If(sld.SlideShowTransition.Hidden = MsoTriState.msoTrue, " hidden", ""))
            For Each shp As Shape In sld.Shapes
                Dim text As String = If(shp.HasTextFrame = MsoTriState.msoTrue, " """ & shp.TextFrame.TextRange.Text & """", "")
                Dim tags As String = String.Concat(Enumerable.Range(1, shp.Tags.Count).Select(Function(i) " " & shp.Tags.Name(i) & "=" & shp.Tags.Value(i)))
                ' IndexOf on a fresh list gives the one-based position: the second shape on slide
                ' 1 prints as "slide 1 shape 2" followed by its type.
                seen.Add("slide " & sld.SlideIndex & " shape " & sld.Shapes.Cast(Of Shape).ToList().IndexOf(shp) + 1 & " " & shp.Type.ToString() & text & tags)
            Next
        Next
        Dim show As SlideShowWindow = Presentation.SlideShowWindow
        If show Is Nothing Then
            seen.Add("show: not running")
        Else
            seen.Add("show: on slide " & show.View.CurrentShowPosition & ", " & Presentation.SlideShowSettings.ShowType.ToString() & ", pointer " & show.View.PointerType.ToString())
        End If
        For Each c In Controls()
            Dim state As String = If(c.Enabled, "enabled", "disabled")
            If TypeOf c Is RibbonCheckBox Then state &= If(CType(c, RibbonCheckBox).Checked, ", checked", ", unchecked")
            If TypeOf c Is RibbonComboBox Then state &= ", text " & CType(c, RibbonComboBox).Text
            seen.Add("ribbon " & c.Name & ": " & state)
        Next
        Return seen
    End Function

    ''' <summary>
    ''' The window on top is shown on the console: its title, message, named fields and buttons. The
    ''' person answers with a button's text or name, "file PATH" in a file dialog, or "set NAME VALUE"
    ''' for a named field; at the end of the input the first button is pressed.
    ''' </summary>
    Private Sub AnswerWindows(sender As Object, e As EventArgs)
        ' OpenForms lists forms in the order they opened, so the last visible one whose
        ' DialogResult is still None is taken as the dialog on top.
        Dim window = System.Windows.Forms.Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.DialogResult = DialogResult.None)
        If window Is Nothing OrElse Pressing Then Return
        ' A non-public field read by reflection; on a form without it, message is Nothing and only
        ' the title is printed.
        Dim message = window.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim buttons = AllControls(window).OfType(Of Button)().Where(Function(b) b.Visible).ToList()
        ' Every named control that is neither a button nor a layout table counts as a field.
        Dim fields = AllControls(window).Where(Function(c) c.Name <> "" AndAlso Not TypeOf c Is Button AndAlso Not TypeOf c Is TableLayoutPanel).ToList()
        Console.WriteLine("  [window] " & window.Text & ": " & If(message Is Nothing, "", message.GetValue(window)))
        For Each field In fields
            Dim checkable = TryCast(field, CheckBox)
            Dim radio = TryCast(field, RadioButton)
            Console.WriteLine("    " & field.Name & ": " & If(checkable IsNot Nothing, checkable.Checked.ToString(), If(radio IsNot Nothing, radio.Checked.ToString(), field.Text.Replace(vbCrLf, " / "))))
        Next
        Console.WriteLine("    buttons: " & String.Join(", ", buttons.Select(Function(b) b.Text & If(b.Name = "", "", " (" & b.Name & ")"))))
        Do
            Console.Write("  answer> ")
            ' At end of input ReadLine gives Nothing, which becomes the first button's text, so
            ' the dialog is dismissed rather than prompted forever.
            Dim answer As String = If(Console.ReadLine(), buttons(0).Text).Trim()
            Dim words() As String = answer.Split({" "c}, 3)
            ' A button matches by exact text, or by name only when the name is not empty, so an
            ' empty answer cannot match an unnamed button.
            Dim pressed As Button = buttons.FirstOrDefault(Function(b) b.Text = answer OrElse (b.Name <> "" AndAlso b.Name = answer))
            If words(0) = "file" AndAlso words.Length > 1 Then
                ' Everything after "file " goes into the first editable ComboBox of exactly that
                ' type, so subclasses are passed over; the loop then asks again, since a button
                ' still has to be pressed.
                AllControls(window).OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = answer.Substring(5)
            ElseIf words(0) = "set" AndAlso words.Length = 3 AndAlso fields.Any(Function(f) f.Name = words(1)) Then
                Dim field = fields.First(Function(f) f.Name = words(1))
                If TypeOf field Is CheckBox Then
                    CType(field, CheckBox).Checked = CBool(words(2))
                ElseIf TypeOf field Is RadioButton Then
                    CType(field, RadioButton).Checked = CBool(words(2))
                ElseIf TypeOf field Is NumericUpDown Then
                    CType(field, NumericUpDown).Value = CDec(words(2))
                Else
                    field.Text = words(2)
                End If
            ElseIf pressed IsNot Nothing Then
                ' Pressed once this tick is over, so a window that the press opens is answered too.
                Pressing = True
                window.BeginInvoke(New MethodInvoker(
                    Sub()
                        ' Cleared before the click, not after: a dialog the click opens keeps
                        ' PerformClick running until it closes, and the next tick must be free to
                        ' answer it.
                        Pressing = False
                        pressed.PerformClick()
                    End Sub))
                Exit Do
            Else
                Console.WriteLine("    answer with a button's text or name, file PATH or set NAME VALUE")
            End If
        Loop
    End Sub

    Private Function AllControls(parent As Control) As IEnumerable(Of Control)
        ' Depth first, each control before its children, so fields and buttons in nested panels
        ' are found too.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function
End Module
