''' <summary>About; the website, help and update pages; unloading.</summary>
<Collection("Host")>
Public Class MiscTests
    Private ReadOnly Host As Host

    Public Sub New(host As Host)
        Me.Host = host
    End Sub

    <Fact>
    Public Sub AboutShowsTheProductOverPowerPointWithItsImageCopyrightAndLicenceState()
        Dim seen As String = Nothing
        Dim centre As Drawing.Point
        ' ShowAbout centres its form on the rectangle it is given, so moving PowerPoint to left
        ' 100 shows that the form follows PowerPoint's window.
        Host.PowerPoint.Left = 100
        Try
            Using user As New User(Function(w)
                                       ' The names and texts are read inside the answer, while the
                                       ' form is still open; the form is disposed once the OK
                                       ' press closes it.
                                       seen = String.Join("|", w.Controls.Cast(Of Control)().Select(Function(c) c.Name & ":" & c.Text))
                                       centre = New Drawing.Point(w.Left + w.Width \ 2, w.Top + w.Height \ 2)
                                       Return "OK"
                                   End Function)
                Host.Click(Host.Ribbon.ButtonMiscAbout)
                ' The About form has no msgbox_text field, so User notes only its title followed
                ' by an empty message.
                Assert.Equal({"About " & _ProgramGroupName & ": "}, user.Seen)
            End Using
        Finally
            Host.PowerPoint.Left = 0
        End Try
        Assert.Equal("LabelAbout:" & _ProgramName & vbCrLf & CType(GetType(CP10).Assembly.GetCustomAttributes(GetType(Reflection.AssemblyCopyrightAttribute), False)(0), Reflection.AssemblyCopyrightAttribute).Copyright & vbCrLf & "License: not licensed|PictureAbout:|:Order|:Activate|:Unlock|:OK", seen)
        ' For PowerPoint's 1024 by 768 window at left 100 and top 0, the form's centre is expected
        ' at (612, 384).
        Assert.Equal(New Drawing.Point(100 + 1024 \ 2, 768 \ 2), centre)
    End Sub

    ''' <summary>A stand-in for the system's browser: a script that notes the addresses it opens.</summary>
    Private Function Browser(name As String) As String
        Dim script = Path.Combine(Host.DataFolder, name)
        ' The script appends "$0 $*" (its own path, then its arguments) to a file named after
        ' itself with ".opened" added, so each launch leaves one line.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$0 $*"" >> """ & script & ".opened""" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        Return script
    End Function

    ''' <summary>
    ''' The script runs in its own process, so the lines are polled up to 50 times, 100 ms apart
    ''' (about five seconds), until there are at least count of them.
    ''' </summary>
    Private Function Opened(script As String, count As Integer) As String()
        For i = 1 To 50
            If File.Exists(script & ".opened") AndAlso File.ReadAllLines(script & ".opened").Length >= count Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllLines(script & ".opened")
    End Function

    <Fact>
    Public Sub WebsiteHelpAndUpdatesOpenTheProductsPages()
        ' The browser is set on the shared support library object, so it stays in place for any
        ' later test.
        PPLIB.Website.Browser = Browser("browser")
        Host.Click(Host.Ribbon.ButtonMiscWebsite)
        Assert.Equal({PPLIB.Website.Browser & " http://localhost/"}, Opened(PPLIB.Website.Browser, 1))
        Host.Click(Host.Ribbon.ButtonMiscHelp)
        Host.Click(Host.Ribbon.ButtonMiscCheckForUpdates)
        Dim query = "?product=" & _ProductCode & "&language=" & _Language & "&version=" & GetType(CP10).Assembly.GetName().Version.ToString()
        ' Skip(1) drops the website line; the help and update scripts are separate processes that
        ' may write in either order, so the addresses (the second word of each line) are sorted
        ' before they are compared.
        Assert.Equal({"http://localhost/support" & query, "http://localhost/updates" & query}, Opened(PPLIB.Website.Browser, 3).Skip(1).Select(Function(l) l.Split(" "c)(1)).OrderBy(Function(l) l))
    End Sub

    <Fact>
    Public Sub OemBuildsOpenTheirOwnAddresses()
        ' Each OEM address is a script path, and each is expected to log itself with no arguments,
        ' so an OEM build launches its address directly rather than passing it to Website.Browser.
        _OEM_Enabled = True
        _OEM_GeneralWebsite = Browser("site")
        _OEM_SupportWebsite = Browser("support")
        _OEM_CheckForUpdates = Browser("updates")
        Try
            Host.Click(Host.Ribbon.ButtonMiscWebsite)
            Host.Click(Host.Ribbon.ButtonMiscHelp)
            Host.Click(Host.Ribbon.ButtonMiscCheckForUpdates)
            For Each page In {_OEM_GeneralWebsite, _OEM_SupportWebsite, _OEM_CheckForUpdates}
                Assert.Equal({page & " "}, Opened(page, 1))
            Next
        Finally
            ' Only the flag is reset; the OEM addresses keep their script paths.
            _OEM_Enabled = False
        End Try
    End Sub

    <Fact>
    Public Sub UnloadingLogsTheShutdown()
        Host.AddIn.Unload()
        ' The tab matches the separator LogMessageToFile writes between the timestamp and the
        ' message, so the message has to begin the text after the timestamp.
        Assert.Contains(vbTab & "DataPoint shutdown", Host.Log())
    End Sub
End Class
