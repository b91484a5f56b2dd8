' Keeps a numeric counter for one PowerPoint presentation and pushes each new value to the text of
' counter-enabled shapes, to a ribbon combo box and, when enabled, to a one-row database table
' through OLE DB. All settings live as presentation tags under one shared name prefix. They are
' read through TagExists and ReadTag and written through WriteTag, and each getter returns a
' default when its tag is absent. IncrementValue and DecrementValue wrap the counter between the
' stored minimum and maximum, then go through the CounterValue setter and PlayNotification, which
' may play a sound on a background thread. BeginSlideShow must run before a show so the setter can
' use its cached shape list, and EndSlideShow returns the setter to scanning every slide.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Threading
Imports System.IO
Imports System.Data.OleDb

Public Class CounterPointPresentation

    Private _Presentation As Microsoft.Office.Interop.PowerPoint.Presentation
    ''' <summary>
    ''' This initializer runs before New assigns _Presentation, so TagExists sees Nothing and it
    ''' gives 0. New sets the counter again to the minimum that the presentation stores.
    ''' </summary>
    Private _CounterValue As Integer = CounterMinimumValue()
    ''' <summary>
    ''' Holds the thread of the last delayed announcement so PlaySound can abort it before starting
    ''' another.
    ''' </summary>
    Private _Announcement As Thread
    ''' <summary>
    ''' Set by BeginSlideShow and cleared by EndSlideShow; together with _cpshapes it decides which
    ''' shapes the CounterValue setter updates.
    ''' </summary>
    Private _SlideShowRunning As Boolean
    ''' <summary>
    ''' Counter shapes collected when a show begins; Nothing outside a show.
    ''' </summary>
    Private _cpshapes As List(Of PowerPoint.Shape)

    Public Sub New(ByVal Presentation As Microsoft.Office.Interop.PowerPoint.Presentation)
        _Presentation = Presentation
        _CounterValue = CounterMinimumValue()
    End Sub

    ''' <summary>
    ''' Returns True as soon as any shape on any slide reports counter support. If the scan throws,
    ''' the exception is swallowed and the function ends without a Return, so VB gives the default
    ''' False.
    ''' </summary>
    Public Function CounterPointEnabled() As Boolean
        Try
            For Each sld As Microsoft.Office.Interop.PowerPoint.Slide In _Presentation.Slides
                For Each shp As Microsoft.Office.Interop.PowerPoint.Shape In sld.Shapes
                    Dim cpshape As New CounterPointShape(shp)
                    If cpshape.CounterPointEnabled Then
                        Return True
                    End If
                Next
            Next
            Return False
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Removes every tag whose name carries the shared prefix and leaves other tags. The loop runs
    ''' from the last index down because each Delete shifts later tags down by one: going forward
    ''' over tags A, B, C and deleting B would move C to index 2 and skip it.
    ''' </summary>
    Public Sub Clear()
        Dim i As Integer
        Dim Name As String

        For i = _Presentation.Tags.Count To 1 Step -1
            Name = _Presentation.Tags.Name(i)
            If Name.StartsWith("PRESENTATIONPOINT COUNTERPOINT ") Then
                _Presentation.Tags.Delete(Name)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Scans tags by index and returns the matching value as a String typed Object, which the
    ''' property getters convert implicitly to Integer, Boolean or Double. Returns Nothing when no
    ''' tag matches.
    ''' </summary>
    Private Function ReadTag(TagName As String) As Object
        Dim Value As String
        Dim Name As String
        Dim Count As Integer
        Dim i As Integer
        Dim TryAgainLater As Boolean

        TryAgainLater = True
        ' When a COM call fails with the busy-server message, the whole scan restarts at once from
        ' index 1; any other exception goes to the caller.
        Do While TryAgainLater
            Try
                Count = _Presentation.Tags.Count
                For i = 1 To Count
                    Name = _Presentation.Tags.Name(i)
                    Value = _Presentation.Tags.Value(i)
                    ' Names are compared against the uppercased argument, so callers may pass a
                    ' tag name in any case.
                    If Name = TagName.ToUpper() Then
                        Return Value
                    End If
                Next
                TryAgainLater = False
            Catch ex As Exception
                If Not ex.message.contains("RPC_E_SERVERCALL_RETRYLATER") Then
                    Throw ex
                End If
            End Try
        Loop

        Return Nothing

    End Function

    ''' <summary>
    ''' Uses the same match as ReadTag but without the retry, so a busy-server exception here
    ''' reaches the caller.
    ''' </summary>
    Private Function TagExists(TagName As String) As Boolean
        Dim Name As String
        Dim Count As Integer
        Dim i As Integer

        If _Presentation IsNot Nothing Then
            Count = _Presentation.Tags.Count
            For i = 1 To Count
                Name = _Presentation.Tags.Name(i)
                If Name = TagName.ToUpper() Then
                    Return True
                End If
            Next
        End If
        Return False

    End Function

    ''' <summary>
    ''' Deletes any tag of that name first, then adds it with the new value. Numeric arguments
    ''' arrive as strings by implicit conversion; Booleans go through CInt first, so True is stored
    ''' as -1 and False as 0, which the getters turn back into Booleans.
    ''' </summary>
    Private Sub WriteTag(TagName As String, TagValue As String)
        If TagExists(TagName) Then
            _Presentation.Tags.Delete(TagName)
        End If
        _Presentation.Tags.Add(TagName, TagValue)

    End Sub

    ''' <summary>
    ''' With no stored tags the counter runs from 0 here to 99 in CounterMaximumValue. Each read
    ''' rescans the presentation tags.
    ''' </summary>
    Public Property CounterMinimumValue As Integer
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT COUNTERMINIMUMVALUE") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT COUNTERMINIMUMVALUE")
            Else
                Return 0
            End If
        End Get
        Set(value As Integer)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT COUNTERMINIMUMVALUE", value)
            ' Raising the minimum pulls the counter up to it, and the counter shapes show it. The
            ' maximum is not checked here.
            If _CounterValue < value Then CounterValue = value
        End Set
    End Property

    Public Property CounterMaximumValue As Integer
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT COUNTERMAXIMUMVALUE") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT COUNTERMAXIMUMVALUE")
            Else
                Return 99
            End If
        End Get
        Set(value As Integer)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT COUNTERMAXIMUMVALUE", value)
            ' Lowering the maximum below the current counter resets it to the minimum, not to the
            ' new maximum. For example, with the counter at 80 and the maximum set to 50, the
            ' counter becomes the minimum, and the counter shapes show it.
            If _CounterValue > value Then CounterValue = CounterMinimumValue()
        End Set
    End Property

    ''' <summary>
    ''' LoadToRibbon reads this and then starts the ribbon at the minimum instead of a saved value.
    ''' </summary>
    Public Property ResetCounterWhenSlideShowStarts As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT RESETCOUNTERWHENSLIDESHOWSTARTS") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT RESETCOUNTERWHENSLIDESHOWSTARTS")
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT RESETCOUNTERWHENSLIDESHOWSTARTS", CInt(value))
        End Set
    End Property

    ''' <summary>
    ''' When True and the Database file exists, the CounterValue setter writes every new value to it
    ''' and LoadToRibbon reads the starting value from it.
    ''' </summary>
    Public Property SaveToDatabase As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT SAVETODATABASE") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT SAVETODATABASE")
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT SAVETODATABASE", CInt(value))
        End Set
    End Property

    ''' <summary>
    ''' A stored tag wins even if its file is gone. Without a tag, the getter falls back to cp.mdb
    ''' in the documents folder and returns an empty string when that file is absent, so callers
    ''' check File.Exists before use.
    ''' </summary>
    Public Property Database As String
        Get
            Dim Path As String

            If TagExists("PRESENTATIONPOINT COUNTERPOINT DATABASE") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT DATABASE")
            Else
                Path = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & _ProgramCompany & "\" & _ProgramName & "\cp.mdb"
                If File.Exists(Path) Then
                    Return Path
                Else
                    Return ""
                End If
            End If
        End Get
        Set(value As String)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT DATABASE", value)
        End Set
    End Property

    Public Property HideCounterSlidesAfterIdleTime As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTERIDLETIME") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTERIDLETIME")
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTERIDLETIME", CInt(value))
        End Set
    End Property

    Public Property HideCounterSlidesAfter As Integer
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTER") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTER")
            Else
                Return 0
            End If
        End Get
        Set(value As Integer)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTER", value)
        End Set
    End Property

    Public Property OnUpdateJumpToFirstCounterSlide As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT ONUPDATEJUMPTOFIRSTCOUNTERSLIDE") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT ONUPDATEJUMPTOFIRSTCOUNTERSLIDE")
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT ONUPDATEJUMPTOFIRSTCOUNTERSLIDE", CInt(value))
        End Set
    End Property

    Public Property PlayAudio As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT PLAYAUDIO") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT PLAYAUDIO")
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT PLAYAUDIO", CInt(value))
        End Set
    End Property

    Public Property PlayNotificationSound As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT PLAYNOTIFICATIONSOUND") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT PLAYNOTIFICATIONSOUND")
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT PLAYNOTIFICATIONSOUND", CInt(value))
            ' Also stores the opposite value under the number-notification tag, keeping the two
            ' modes exclusive: setting this True stores 0 for the number flag.
            WriteTag("PRESENTATIONPOINT COUNTERPOINT PLAYNUMBERNOTIFICATION", CInt(Not value))
        End Set
    End Property

    Public Property NotificationSound As String
        Get
            Dim Path As String

            If TagExists("PRESENTATIONPOINT COUNTERPOINT NOTIFICATIONSOUND") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT NOTIFICATIONSOUND")
            Else
                Path = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & _ProgramCompany & "\" & _ProgramName & "\notify.wav"
                If File.Exists(Path) Then
                    Return Path
                Else
                    Return ""
                End If
            End If
        End Get
        Set(value As String)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT NOTIFICATIONSOUND", value)
        End Set
    End Property

    Public Property PlayNumberNotification As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT PLAYNUMBERNOTIFICATION") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT PLAYNUMBERNOTIFICATION")
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT PLAYNUMBERNOTIFICATION", CInt(value))
            ' Mirror of the PlayNotificationSound setter: setting this True stores 0 for the sound
            ' flag.
            WriteTag("PRESENTATIONPOINT COUNTERPOINT PLAYNOTIFICATIONSOUND", CInt(Not value))
        End Set
    End Property

    ''' <summary>
    ''' The folder is expected to hold one file per counter value, such as 7.wav; see
    ''' PlayNotification. Without a tag, the getter falls back to a numbers subfolder of the
    ''' documents folder, or an empty string when that folder is absent.
    ''' </summary>
    Public Property PlayNumberNotificationFolder As String
        Get
            Dim Path As String

            If TagExists("PRESENTATIONPOINT COUNTERPOINT NUMBERNOTIFICATIONFOLDER") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT NUMBERNOTIFICATIONFOLDER")
            Else
                Path = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & _ProgramCompany & "\" & _ProgramName & "\numbers\"
                If Directory.Exists(Path) Then
                    Return Path
                Else
                    Return ""
                End If
            End If
        End Get
        Set(value As String)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT NUMBERNOTIFICATIONFOLDER", value)
        End Set
    End Property

    ''' <summary>
    ''' The tag names here and in AnnouncementDelay must keep their spelling as written, or values
    ''' already stored in presentations would no longer be found.
    ''' </summary>
    Public Property UseAnnouncementDelay As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT USEANNOUCENEMENTDELAY") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT USEANNOUCENEMENTDELAY")
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT USEANNOUCENEMENTDELAY", CInt(value))
        End Set
    End Property

    ''' <summary>
    ''' Passed to SoundThread.Delay and used as milliseconds by Thread.Sleep after CInt rounding, so
    ''' 1500 waits one and a half seconds.
    ''' </summary>
    Public Property AnnouncementDelay As Double
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT ANNOUCENEMENTDELAY") Then
                Return ReadTag("PRESENTATIONPOINT COUNTERPOINT ANNOUCENEMENTDELAY")
            Else
                Return 0
            End If
        End Get
        Set(value As Double)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT ANNOUCENEMENTDELAY", value)
        End Set
    End Property

    ''' <summary>
    ''' Carries the sound path and delay into a background thread, because the thread is started on
    ''' a parameterless method. Start waits, stops any playing sound and plays the file, and it
    ''' swallows errors inside the thread.
    ''' </summary>
    Private Class SoundThread
        Public Sound As String
        Public Delay As Double

        Public Sub New()

        End Sub

        Public Sub Start()
            Try
                Thread.Sleep(CInt(Delay))
                My.Computer.Audio.Stop()
                My.Computer.Audio.Play(Sound)
            Catch ex As Exception
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' BeginSlideShow and the CounterValue setter accept any shape with a text frame, but this
    ''' count includes only text boxes and SmartArt that report counter support.
    ''' </summary>
    Public Function NumberOfCounters() As Integer
        Dim n As Integer = 0

        For Each sld As PowerPoint.Slide In _Presentation.Slides
            For Each shp As PowerPoint.Shape In sld.Shapes
                If (shp.Type = MsoShapeType.msoTextBox Or shp.Type = MsoShapeType.msoSmartArt) Then
                    Dim cpshape As New CounterPointShape(shp)
                    If cpshape.CounterPointEnabled Then
                        n += 1
                    End If
                End If
            Next
        Next

        Return n
    End Function

    Public Sub WriteFirstCounter()

    End Sub

    ''' <summary>
    ''' Caches counter shapes once so that each value change during the show touches only them
    ''' instead of every shape. _SlideShowRunning is set before the scan; if the scan throws, the
    ''' exception is swallowed and the setter uses whatever shapes were already collected.
    ''' </summary>
    Public Sub BeginSlideShow()
        Try
            _SlideShowRunning = True
            _cpshapes = New List(Of PowerPoint.Shape)
            For Each sld As PowerPoint.Slide In _Presentation.Slides
                For Each shp As PowerPoint.Shape In sld.Shapes
                    If shp.HasTextFrame Then
                        Dim cpshape As New CounterPointShape(shp)
                        If cpshape.CounterPointEnabled Then
                            _cpshapes.Add(shp)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Dropping the cache makes the CounterValue setter scan all slides again.
    ''' </summary>
    Public Sub EndSlideShow()
        Try
            _SlideShowRunning = False
            _cpshapes = Nothing
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the current counter into one shape's text, with the Integer converted to its decimal
    ''' string. Shapes without a text frame are left alone.
    ''' </summary>
    Public Sub ApplyCounter(shape As Microsoft.Office.Interop.PowerPoint.Shape)
        If shape.HasTextFrame Then
            shape.TextFrame.TextRange.Text = _CounterValue
        End If
    End Sub
    ''' <summary>
    ''' The setter does not check the value against the minimum or maximum; IncrementValue and
    ''' DecrementValue wrap before they assign it. It updates the ribbon, then the shapes, then the
    ''' database.
    ''' </summary>
    Public Property CounterValue As Integer
        Get
            Return _CounterValue
        End Get
        Set(value As Integer)
            _CounterValue = value

            Globals.Ribbons.Ribbon1.ComboBoxCurrentValue.Text = value

            ' During a show only the cached shapes are updated; otherwise every slide is scanned
            ' and each shape is wrapped to test counter support.
            If _SlideShowRunning And _cpshapes IsNot Nothing Then
                For Each shp In _cpshapes
                    ' Text is written only when it differs, so shapes that already show the value
                    ' are not edited.
                    If shp.TextFrame.TextRange.Text <> value.ToString() Then
                        shp.TextFrame.TextRange.Text = value.ToString()
                    End If
                Next
            Else
                For Each sld As PowerPoint.Slide In _Presentation.Slides
                    For Each shp As PowerPoint.Shape In sld.Shapes
                        If shp.HasTextFrame Then
                            Dim cpshape As New CounterPointShape(shp)
                            If cpshape.CounterPointEnabled Then
                                If shp.TextFrame.TextRange.Text <> value.ToString() Then
                                    shp.TextFrame.TextRange.Text = value.ToString()
                                End If
                            End If
                        End If
                    Next
                Next
            End If


            ' The write runs only when saving is on and the database file exists; otherwise the
            ' new value is kept only in the presentation and ribbon.
            If SaveToDatabase AndAlso File.Exists(Database) Then

                Try

                    Dim con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Database & ";")
                    Dim dt As DataTable
                    Dim da As OleDbDataAdapter
                    Dim dr As DataRow
                    Dim cb As OleDbCommandBuilder
                    Dim cmd As New OleDbCommand()

                    con.Open()
                    cmd.Connection = con
                    cmd.CommandType = CommandType.Text
                    ' Only the first row of TblCounter is used, and its Value column holds the
                    ' counter.
                    cmd.CommandText = "SELECT TOP 1 * FROM [TblCounter]"
                    dt = New DataTable()
                    da = New OleDbDataAdapter(cmd)
                    ' The command builder generates the INSERT and UPDATE that da.Update runs,
                    ' with bracket quoting for names. FillSchema loads the key information the
                    ' builder needs to produce an UPDATE for an existing row.
                    cb = New OleDbCommandBuilder(da)
                    cb.QuotePrefix = "["
                    cb.QuoteSuffix = "]"
                    da.FillSchema(dt, SchemaType.Source)
                    da.Fill(dt)

                    ' An empty table gets its first row here, and later calls update that row.
                    If dt.Rows.Count = 0 Then
                        dr = dt.NewRow()
                        dr("Value") = value
                        dt.Rows.Add(dr)
                        da.Update(dt)
                    Else
                        dr = dt.Rows(0)
                        ' The update is skipped when the stored value already matches. A null
                        ' value matches nothing.
                        If IsDBNull(dr("Value")) OrElse dr("value") <> value Then
                            dr("Value") = value
                            da.Update(dt)
                        End If
                    End If

                    con.Close()
                    cmd.Dispose()
                    da.Dispose()
                    cb.Dispose()
                    dt.Dispose()
                    con.Dispose()

                Catch ex As Exception
                    ' Static keeps this flag across calls on this object, so a failing database
                    ' shows one message and then fails quietly for later values.
                    Static MessageShown As Boolean
                    If Not MessageShown Then
                        MessageShown = True
                        MsgBox("Could not write counter to database " & Database & "! " & ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
                    End If
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Steps up and wraps past the maximum: with the defaults 0 and 99, a counter at 99 becomes
    ''' 100, is logged as 100, then resets to 0. Assigning CounterValue runs the setter so shapes,
    ''' ribbon and database follow, and PlayNotification then announces the new value.
    ''' </summary>
    Public Function IncrementValue() As Integer
        Try
            _CounterValue += 1
            PPLIB.Logging.LogMessageToFile("Counter: " & _CounterValue)
            If _CounterValue > CounterMaximumValue() Then
                _CounterValue = CounterMinimumValue()
            End If
            CounterValue = _CounterValue
            PlayNotification()
            Return _CounterValue
        Catch ex As Exception
            ' Any exception is swallowed, and the function returns the counter as it stands.
            Return _CounterValue
        End Try
    End Function

    ''' <summary>
    ''' Mirror of IncrementValue: with the defaults, a counter at 0 becomes -1, is logged as -1 and
    ''' wraps to 99. Exceptions are swallowed and the current value is returned.
    ''' </summary>
    Public Function DecrementValue() As Integer
        Try
            _CounterValue -= 1
            PPLIB.Logging.LogMessageToFile("Counter: " & _CounterValue)
            If _CounterValue < CounterMinimumValue() Then
                _CounterValue = CounterMaximumValue()
            End If
            CounterValue = _CounterValue
            PlayNotification()
            Return _CounterValue
        Catch ex As Exception
            Return _CounterValue
        End Try
    End Function

    ''' <summary>
    ''' Does nothing unless PlayAudio is set. The single notification sound takes precedence over
    ''' the per-number sound, which needs both its flag and an existing folder. Errors appear in a
    ''' message box.
    ''' </summary>
    Friend Sub PlayNotification()
        Try
            If PlayAudio Then
                If PlayNotificationSound Then
                    If File.Exists(NotificationSound) Then
                        PlaySound(NotificationSound)
                    End If
                Else
                    If PlayNumberNotification Then
                        If Directory.Exists(PlayNumberNotificationFolder) Then
                            Dim Folder As String, Path As String
                            Folder = PlayNumberNotificationFolder()
                            ' The separator is added when missing, so with a folder ending in
                            ' numbers and a counter of 7, the file sought is numbers\7.wav inside
                            ' it. If that file does not exist, nothing plays.
                            If Not Folder.EndsWith("\") Then Folder = Folder & "\"
                            Path = Folder & CounterValue & ".wav"
                            If File.Exists(Path) Then PlaySound(Path)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox("Could not play file: " & ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
        End Try
    End Sub

    ''' <summary>
    ''' Plays at once when the announcement delay is off. When it is on, the sound plays on a new
    ''' thread that sleeps first.
    ''' </summary>
    Private Sub PlaySound(s As String)
        LogMessageToFile("PlaySound: " & s)
        If File.Exists(s) Then
            If UseAnnouncementDelay = True Then
                If _Announcement IsNot Nothing Then
                    ' Aborting the previous announcement thread cancels a sound still waiting out
                    ' its delay, so rapid changes announce only the latest value.
                    _Announcement.Abort()
                End If
                Dim st As New SoundThread
                st.Delay = AnnouncementDelay
                st.Sound = s
                _Announcement = New Thread(AddressOf st.Start)
                _Announcement.Priority = ThreadPriority.Normal
                _Announcement.Start()
            Else
                ' Stopping first ends any sound already playing before the new one starts.
                My.Computer.Audio.Stop()
                My.Computer.Audio.Play(s)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the ribbon's starting value in a fixed order: the minimum when reset-on-start is set,
    ''' else the first database row when saving to a database, else the text of counter shapes. If
    ''' none of these yields a value, .Current is not assigned here.
    ''' </summary>
    Friend Sub LoadToRibbon()
        With Globals.Ribbons.Ribbon1
            .Minimum = CounterMinimumValue()
            .Maximum = CounterMaximumValue()

            If ResetCounterWhenSlideShowStarts Then
                .Current = CounterMinimumValue()
            Else
                If SaveToDatabase Then

                    If File.Exists(Database) Then

                        Try
                            Dim con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Database & ";")
                            Dim dt As DataTable
                            Dim da As OleDbDataAdapter
                            Dim cmd As New OleDbCommand()
                            con.Open()
                            cmd.Connection = con
                            cmd.CommandType = CommandType.Text
                            cmd.CommandText = "SELECT TOP 1 * FROM [TblCounter]"
                            dt = New DataTable()
                            da = New OleDbDataAdapter(cmd)
                            da.FillSchema(dt, SchemaType.Source)
                            da.Fill(dt)
                            ' A missing row or a null Value leaves .Current unchanged.
                            If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("Value")) Then
                                .Current = dt.Rows(0)("Value")
                            End If
                            con.Close()
                            cmd.Dispose()
                            da.Dispose()
                            dt.Dispose()
                            con.Dispose()
                        Catch ex As Exception
                            ' This Static flag is separate from the one in the CounterValue
                            ' setter, so a read failure and a write failure each show their own
                            ' message once per object.
                            Static MessageShown As Boolean
                            If Not MessageShown Then
                                MessageShown = True
                                MsgBox("Could not read counter from database " & Database & "! " & ex.Message, MsgBoxStyle.Exclamation, _ProgramName)
                            End If
                        End Try

                    End If

                Else

                    ' The loop does not stop at the first match, so with several numeric counter
                    ' shapes the last one scanned sets .Current. Shapes with non-numeric text are
                    ' skipped.
                    For Each sld As PowerPoint.Slide In _Presentation.Slides
                        For Each shp As PowerPoint.Shape In sld.Shapes
                            Dim cpshape As New CounterPointShape(shp)
                            If cpshape.CounterPointEnabled Then
                                If shp.HasTextFrame Then
                                    If IsNumeric(shp.TextFrame.TextRange.Text) Then
                                        .Current = CInt(shp.TextFrame.TextRange.Text)
                                    End If
                                End If
                            End If
                        Next
                    Next

                End If
            End If
            ' The flags are copied after the starting value is chosen, and each one is read from
            ' the presentation's tags.
            .ResetCounterWhenSlideShowStarts = ResetCounterWhenSlideShowStarts()
            .SaveToDatabase = SaveToDatabase()
            .HideCounterSlidesAfterIdleTime = HideCounterSlidesAfterIdleTime()
            .HideCounterSlidesAfter = HideCounterSlidesAfter()
            .OnUpdateJumpToFirstCounterSlide = OnUpdateJumpToFirstCounterSlide()
            .PlayNotificationSound = PlayNotificationSound()

        End With

    End Sub



End Class
