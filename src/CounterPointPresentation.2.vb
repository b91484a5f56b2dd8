' Keeps one integer counter for a PowerPoint presentation and stores its settings as presentation
' tags whose names start with PRESENTATIONPOINT COUNTERPOINT. Each setting property reads its tag
' through TagExists and ReadTag, falls back to a fixed default, and writes through WriteTag.
' Assigning CounterValue copies the number into the text of each shape that CounterPointShape
' reports as enabled. When SaveToDatabase is on and the database file exists, it also writes the
' number to the Value column of the first row of TblCounter in an Access file. IncrementValue and
' DecrementValue step the private field, wrap it between the stored minimum and maximum, then
' assign through CounterValue and play the notification sound. LoadToRibbon copies the limits, a
' starting value and the flags into Ribbon1.
Imports System.Data.OleDb
Imports System.IO
Imports PresentationPoint.Library
Imports Office = Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Public Class CounterPointPresentation

    ''' <summary>
    ''' The presentation whose tags hold the settings and whose slides hold the counter shapes; only
    ''' the constructor sets it.
    ''' </summary>
    Private _Presentation As PowerPoint.Presentation
    ''' <summary>
    ''' This initializer runs before the constructor sets _Presentation, so TagExists sees Nothing
    ''' and it gives 0. The constructor sets the counter again to the stored minimum.
    ''' </summary>
    Private _CounterValue As Integer = CounterMinimumValue

    ''' <summary>
    ''' The slide scans and tag writes below use _Presentation with no Nothing check, so they need a
    ''' live presentation; the tag getters fall back to their defaults when it is Nothing.
    ''' </summary>
    Public Sub New(ByVal Presentation As PowerPoint.Presentation)
        _Presentation = Presentation
        _CounterValue = CounterMinimumValue
    End Sub

    ''' <summary>
    ''' Stops at the first enabled shape found in slide order. Any exception from the scan is caught
    ''' and the function ends without a Return, so it gives the Boolean default False.
    ''' </summary>
    Public Function CounterPointEnabled() As Boolean
        Try
            For Each slide As PowerPoint.Slide In _Presentation.Slides
                For Each shape As PowerPoint.Shape In slide.Shapes
                    Dim cps As New CounterPointShape(shape)
                    If cps.CounterPointEnabled = True Then
                        Return True
                    End If
                Next
            Next
            Return False
        Catch
        End Try
    End Function

    ''' <summary>
    ''' Walks the tag indexes from the last down to 1, so deleting a tag never shifts an index still
    ''' to be visited. Only tags with the COUNTERPOINT prefix are removed, and every setting getter
    ''' then returns its default.
    ''' </summary>
    Public Sub Clear()
        Dim Count As Integer = _Presentation.Tags.Count
        Dim TagName As String
        Do Until Count < 1
            TagName = _Presentation.Tags.Name(Count)
            If TagName.StartsWith("PRESENTATIONPOINT COUNTERPOINT ") = True Then
                _Presentation.Tags.Delete(TagName)
            End If
            Count -= 1
        Loop
    End Sub

    ''' <summary>
    ''' Scans every tag index, matches against the upper-cased requested name, and returns the value
    ''' as a string, or Nothing when no tag matches.
    ''' </summary>
    Private Function ReadTag(ByVal TagName As String) As Object
        Dim Stop_ As Boolean = True
        ' The whole scan starts again from index 1 each time PowerPoint answers with an
        ' RPC_E_SERVERCALL_RETRYLATER message; any other exception goes back to the caller.
        Do While Stop_ = True
            Try
                For i As Integer = 1 To _Presentation.Tags.Count
                    Dim n As String = _Presentation.Tags.Name(i)
                    Dim v As String = _Presentation.Tags.Value(i)
                    If n = TagName.ToUpper Then
                        Return v
                    End If
                Next
                Stop_ = False
            Catch ex As Exception
                If ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER") = True Then
                Else
                    Throw ex
                End If
            End Try
        Loop
        Return Nothing
    End Function

    ''' <summary>
    ''' Same scan as ReadTag but without the retry. It returns False when there is no presentation,
    ''' which lets the field initializer and the getters run before the constructor sets it.
    ''' </summary>
    Private Function TagExists(ByVal TagName As String) As Boolean
        If _Presentation Is Nothing = False Then
            For i As Integer = 1 To _Presentation.Tags.Count
                Dim n As String = _Presentation.Tags.Name(i)
                Dim v As String = _Presentation.Tags.Value(i)
                If n = TagName.ToUpper Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Removes the old tag of that name first, then adds the new value under the same name.
    ''' </summary>
    Private Sub WriteTag(ByVal TagName As String, ByVal TagValue As String)
        If TagExists(TagName) = True Then
            _Presentation.Tags.Delete(TagName)
        End If
        _Presentation.Tags.Add(TagName, TagValue)
    End Sub

    ''' <summary>
    ''' Stored as a decimal string; with no tag the minimum is 0.
    ''' </summary>
    Public Property CounterMinimumValue As Integer
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT COUNTERMINIMUMVALUE") = True Then
                Return CInt(ReadTag("PRESENTATIONPOINT COUNTERPOINT COUNTERMINIMUMVALUE"))
            End If
            Return 0
        End Get
        Set(ByVal value As Integer)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT COUNTERMINIMUMVALUE", CStr(value))
            ' Raising the minimum lifts the counter to it: counter 3 and new minimum 5 give 5.
            ' Only the field changes, so shapes and the database keep showing the old number until
            ' CounterValue is next assigned.
            If _CounterValue < value Then
                _CounterValue = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no tag the maximum is 99.
    ''' </summary>
    Public Property CounterMaximumValue As Integer
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT COUNTERMAXIMUMVALUE") = True Then
                Return CInt(ReadTag("PRESENTATIONPOINT COUNTERPOINT COUNTERMAXIMUMVALUE"))
            End If
            Return 99
        End Get
        Set(ByVal value As Integer)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT COUNTERMAXIMUMVALUE", CStr(value))
            ' A counter above the new maximum goes back to the minimum, not to the maximum. With
            ' minimum 0, counter 120 and new maximum 99, the counter becomes 0. As with the
            ' minimum, only the field changes.
            If _CounterValue > value Then
                _CounterValue = CounterMinimumValue
            End If
        End Set
    End Property

    Public Property ResetCounterWhenSlideShowStarts As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT RESETCOUNTERWHENSLIDESHOWSTARTS") = True Then
                Return CBool(ReadTag("PRESENTATIONPOINT COUNTERPOINT RESETCOUNTERWHENSLIDESHOWSTARTS"))
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            ' Booleans are saved as CInt text, so True is stored as "-1" and False as "0"; CBool
            ' in the getter turns "-1" back into True.
            WriteTag("PRESENTATIONPOINT COUNTERPOINT RESETCOUNTERWHENSLIDESHOWSTARTS", CStr(CInt(value)))
        End Set
    End Property

    Public Property SaveToDatabase As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT SAVETODATABASE") = True Then
                Return CBool(ReadTag("PRESENTATIONPOINT COUNTERPOINT SAVETODATABASE"))
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT SAVETODATABASE", CStr(CInt(value)))
        End Set
    End Property

    Public Property Database As String
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT DATABASE") = True Then
                Return CStr(ReadTag("PRESENTATIONPOINT COUNTERPOINT DATABASE"))
            End If
            ' With no tag, the default is cp.mdb in the Documents folder under the _ProgramCompany
            ' and _ProgramName folders. That path is returned only if the file exists; otherwise
            ' the result is an empty string.
            Dim s As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & _ProgramCompany & "\" & _ProgramName & "\cp.mdb"
            If File.Exists(s) Then Return s
            Return ""
        End Get
        Set(ByVal value As String)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT DATABASE", value)
        End Set
    End Property

    Public Property HideCounterSlidesAfterIdleTime As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTERIDLETIME") = True Then
                Return CBool(ReadTag("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTERIDLETIME"))
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTERIDLETIME", CStr(CInt(value)))
        End Set
    End Property

    Public Property HideCounterSlidesAfter As Integer
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTER") = True Then
                Return CInt(ReadTag("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTER"))
            End If
            Return 0
        End Get
        Set(ByVal value As Integer)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT HIDECOUNTERSLIDESAFTER", CStr(value))
        End Set
    End Property

    Public Property OnUpdateJumpToFirstCounterSlide As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT ONUPDATEJUMPTOFIRSTCOUNTERSLIDE") = True Then
                Return CBool(ReadTag("PRESENTATIONPOINT COUNTERPOINT ONUPDATEJUMPTOFIRSTCOUNTERSLIDE"))
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT ONUPDATEJUMPTOFIRSTCOUNTERSLIDE", CStr(CInt(value)))
        End Set
    End Property

    Public Property PlayNotificationSound As Boolean
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT PLAYNOTIFICATIONSOUND") = True Then
                Return CBool(ReadTag("PRESENTATIONPOINT COUNTERPOINT PLAYNOTIFICATIONSOUND"))
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT PLAYNOTIFICATIONSOUND", CStr(CInt(value)))
        End Set
    End Property

    Public Property NotificationSound As String
        Get
            If TagExists("PRESENTATIONPOINT COUNTERPOINT NOTIFICATIONSOUND") = True Then
                Return CStr(ReadTag("PRESENTATIONPOINT COUNTERPOINT NOTIFICATIONSOUND"))
            End If
            ' Same fallback as Database, for notify.wav.
            Dim s As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\" & _ProgramCompany & "\" & _ProgramName & "\notify.wav"
            If File.Exists(s) Then Return s
            Return ""
        End Get
        Set(ByVal value As String)
            WriteTag("PRESENTATIONPOINT COUNTERPOINT NOTIFICATIONSOUND", value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike CounterPointEnabled and the CounterValue setter, this counts only text boxes and
    ''' SmartArt shapes that CounterPointShape reports as enabled.
    ''' </summary>
    Public Function NumberOfCounters() As Integer
        Dim Result As Integer = 0
        For Each Slide As PowerPoint.Slide In _Presentation.Slides
            For Each Shape As PowerPoint.Shape In Slide.Shapes
                If Shape.Type = Office.MsoShapeType.msoTextBox Or Shape.Type = Office.MsoShapeType.msoSmartArt Then
                    Dim cps As New CounterPointShape(Shape)
                    If cps.CounterPointEnabled = True Then Result += 1
                End If
            Next
        Next
        Return Result
    End Function

    Public Sub WriteFirstCounter()
    End Sub

    ''' <summary>
    ''' Writes the current field value into a single shape; a shape without a text frame is left as
    ''' it is.
    ''' </summary>
    Public Sub ApplyCounter(ByVal shape As PowerPoint.Shape)
        If shape.HasTextFrame Then shape.TextFrame.TextRange.Text = CStr(_CounterValue)
    End Sub

    Public Property CounterValue As Integer
        Get
            Return _CounterValue
        End Get
        Set(ByVal value As Integer)
            ' The field is set first, so an exception while updating shapes still leaves the new
            ' value in place.
            _CounterValue = value
            For Each Slide As PowerPoint.Slide In _Presentation.Slides
                For Each Shape As PowerPoint.Shape In Slide.Shapes
                    Dim cps As New CounterPointShape(Shape)
                    If cps.CounterPointEnabled = True Then
                        If Shape.HasTextFrame Then
                            ' Text is written only when it differs, so shapes that already show
                            ' the number are not touched.
                            If Shape.TextFrame.TextRange.Text <> value.ToString Then
                                Shape.TextFrame.TextRange.Text = value.ToString
                            End If
                        End If
                    End If
                Next
            Next
            ' Without saving on and an existing file, the value lives only in the field and the
            ' shape text.
            If SaveToDatabase = True And File.Exists(Database) = True Then
                Try
                    Dim cn As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Database & ";")
                    Dim cmd As New OleDbCommand
                    cn.Open()
                    cmd.Connection = cn
                    cmd.CommandType = CommandType.Text
                    ' Only the first row of TblCounter is used, and the counter sits in its Value
                    ' column.
                    cmd.CommandText = "SELECT TOP 1 * FROM [TblCounter]"
                    Dim dt As New DataTable
                    Dim da As New OleDbDataAdapter(cmd)
                    ' The command builder derives the INSERT and UPDATE commands that da.Update
                    ' runs from this SELECT, with bracket quoting for table and column names.
                    Dim cb As New OleDbCommandBuilder(da)
                    cb.QuotePrefix = "["
                    cb.QuoteSuffix = "]"
                    ' FillSchema gives dt the source column types and key constraints before Fill
                    ' loads the row.
                    da.FillSchema(dt, SchemaType.Source)
                    da.Fill(dt)
                    Dim dr As DataRow
                    ' An empty table gets a new row holding the value. Otherwise Value is
                    ' rewritten only when it is DBNull or different: a stored 7 and a new 7 cause
                    ' no update.
                    If dt.Rows.Count = 0 Then
                        dr = dt.NewRow
                        dr("Value") = value
                        dt.Rows.Add(dr)
                        da.Update(dt)
                    Else
                        dr = dt.Rows(0)
                        If IsDBNull(dr("Value")) OrElse dr("value") <> value Then
                            dr("Value") = value
                            da.Update(dt)
                        End If
                    End If
                    cn.Close()
                    cmd.Dispose()
                    da.Dispose()
                    cb.Dispose()
                    dt.Dispose()
                    cn.Dispose()
                Catch ex As Exception
                    ' A Static local in an instance member, so the message box appears at most
                    ' once per CounterPointPresentation object, and later write failures are
                    ' silent.
                    Static ErrorShown As Boolean = False
                    If ErrorShown = False Then
                        ErrorShown = True
                        MsgBox("Could not write counter to database " & Database & "! " & ex.Message, CType(MsgBoxStyle.Exclamation, Microsoft.VisualBasic.MsgBoxStyle), _ProgramName)
                    End If
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Wraps past the maximum to the minimum. For example, with 0..99, the value 99 becomes 100 and
    ''' then 0. The log line records 100, because it runs before the wrap. Errors are swallowed and
    ''' the function then returns the counter as it stands.
    ''' </summary>
    Public Function IncrementValue() As Integer
        Try
            _CounterValue += 1
            PPLIB.Logging.LogMessageToFile("Counter: " & _CounterValue)
            If _CounterValue > CounterMaximumValue Then _CounterValue = CounterMinimumValue
            ' Assigning the property, not just the field, pushes the wrapped value into the
            ' enabled shapes and the database.
            CounterValue = _CounterValue
            PlayNotification()
            Return _CounterValue
        Catch ex As Exception
            Return _CounterValue
        End Try
    End Function

    ''' <summary>
    ''' Mirror of IncrementValue: with limits 0..99, the value 0 becomes -1, which is logged, and
    ''' then wraps to 99. Errors are swallowed and the field is returned as it stands.
    ''' </summary>
    Public Function DecrementValue() As Integer
        Try
            _CounterValue -= 1
            PPLIB.Logging.LogMessageToFile("Counter: " & _CounterValue)
            If _CounterValue < CounterMinimumValue Then _CounterValue = CounterMaximumValue
            CounterValue = _CounterValue
            PlayNotification()
            Return _CounterValue
        Catch ex As Exception
            Return _CounterValue
        End Try
    End Function

    ''' <summary>
    ''' Plays only when the flag is on and NotificationSound names an existing file.
    ''' My.Computer.Audio.Play returns before the sound ends, and any error is ignored.
    ''' </summary>
    Friend Sub PlayNotification()
        Try
            If PlayNotificationSound = True Then
                If NotificationSound Is Nothing = False Then
                    If File.Exists(NotificationSound) = True Then
                        My.Computer.Audio.Play(NotificationSound)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills Ribbon1 from the stored settings. The starting value comes from one of three sources,
    ''' checked in order.
    ''' </summary>
    Friend Sub LoadToRibbon()
        Dim Ribbon As Ribbon1 = Globals.Ribbons.Ribbon1
        Ribbon.Minimum = CounterMinimumValue
        Ribbon.Maximum = CounterMaximumValue
        ' With reset on, the ribbon starts at the stored minimum, and neither the database nor the
        ' shapes are read.
        If ResetCounterWhenSlideShowStarts = True Then
            Ribbon.Current = CounterMinimumValue
        Else
            ' With database saving on, Current comes from Value in the first TblCounter row. If
            ' the file is missing, the table is empty or Value is DBNull, Current keeps what the
            ' ribbon already held.
            If SaveToDatabase = True Then
                If File.Exists(Database) = True Then
                    Try
                        Dim cn As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Database & ";")
                        Dim cmd As New OleDbCommand
                        cn.Open()
                        cmd.Connection = cn
                        cmd.CommandType = CommandType.Text
                        cmd.CommandText = "SELECT TOP 1 * FROM [TblCounter]"
                        Dim dt As New DataTable
                        Dim da As New OleDbDataAdapter(cmd)
                        da.FillSchema(dt, SchemaType.Source)
                        da.Fill(dt)
                        If dt.Rows.Count > 0 Then
                            If IsDBNull(dt.Rows(0)("Value")) = False Then
                                Ribbon.Current = CInt(dt.Rows(0)("Value"))
                            End If
                        End If
                        cn.Close()
                        cmd.Dispose()
                        da.Dispose()
                        dt.Dispose()
                        cn.Dispose()
                    Catch ex As Exception
                        ' This static flag is separate from the one in the CounterValue setter, so
                        ' a read failure and a write failure can each show one message per object.
                        Static ErrorShown As Boolean = False
                        If ErrorShown = False Then
                            ErrorShown = True
                            MsgBox("Could not read counter from database " & _
                                Database & "! " & ex.Message, _
                                CType(MsgBoxStyle.Exclamation, Microsoft.VisualBasic.MsgBoxStyle), _
                                _ProgramName)
                        End If
                    End Try
                End If
            Else
                ' Otherwise the number comes from the text of enabled shapes. Each numeric match
                ' overwrites Current, so the last one in slide and shape order wins: shapes
                ' showing 4 then 9 give 9.
                For Each slide As PowerPoint.Slide In _Presentation.Slides
                    For Each shape As PowerPoint.Shape In slide.Shapes
                        Dim cps As New CounterPointShape(shape)
                        If cps.CounterPointEnabled Then
                            If shape.HasTextFrame Then
                                If IsNumeric(shape.TextFrame.TextRange.Text) Then
                                    Ribbon.Current = CInt(shape.TextFrame.TextRange.Text)
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        End If
        ' The flags are copied whichever source set Current.
        Ribbon.ResetCounterWhenSlideShowStarts = ResetCounterWhenSlideShowStarts
        Ribbon.SaveToDatabase = SaveToDatabase
        Ribbon.HideCounterSlidesAfterIdleTime = HideCounterSlidesAfterIdleTime
        Ribbon.HideCounterSlidesAfter = HideCounterSlidesAfter
        Ribbon.OnUpdateJumpToFirstCounterSlide = OnUpdateJumpToFirstCounterSlide
        Ribbon.PlayNotificationSound = PlayNotificationSound
        Ribbon = Nothing
    End Sub

End Class
