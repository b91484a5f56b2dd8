' STAND-IN for the vendor's support library that the add-in holds as PPLIB (logging, licensing,
' About dialog, web pages). The library is not to be had here. Logging writes a real log file;
' licensing keeps what it is given and always refuses, whatever is set; the About dialog is a plain
' form; the web pages are built on a base address that points at this machine and opened with the
' system's browser.

Imports System.Diagnostics
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms

Namespace PresentationPoint.Library

    Public Class Application
        Public Property Company As String
        Public Property ProgramName As String
        Public Property Version As String
        Public Property OEMProductName As String
        Public Property OEMProductLongName As String
        Public Property OEMAboutImage As String
        Public Property OEMAboutDisableOrderButton As Boolean
        Public Property OEMAboutDisableActivateButton As Boolean
        Public Property OEMAboutDisableUnlockButton As Boolean
        Public ReadOnly Property Logging As Logging
        Public ReadOnly Property Licensing As New Licensing
        Public ReadOnly Property Website As New Website

        Public Sub New()
            Logging = New Logging(Me)
        End Sub
    End Class

    ''' <summary>
    ''' One log file a day under the user's local application data, company and program folders;
    ''' files older than LogDeleteThreshold days are removed.
    ''' </summary>
    Public Class Logging
        Private ReadOnly _Owner As Application
        Private _CleanedUp As Boolean
        Public Property LogDeleteThreshold As Integer = 30

        Friend Sub New(owner As Application)
            _Owner = owner
        End Sub

        Public Sub LogMessageToFile(message As String)
            SyncLock Me
                Dim folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), _Owner.Company, _Owner.ProgramName)
                Directory.CreateDirectory(folder)
                If Not _CleanedUp Then
                    _CleanedUp = True
                    For Each oldLog As String In Directory.GetFiles(folder, "*.log")
                        If File.GetLastWriteTime(oldLog) < Now.AddDays(-LogDeleteThreshold) Then File.Delete(oldLog)
                    Next
                End If
                File.AppendAllText(Path.Combine(folder, Now.ToString("yyyyMMdd") & ".log"), Now.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & message & Environment.NewLine)
            End SyncLock
        End Sub
    End Class

    ''' <summary>The licence check: no key, setting or date passes it.</summary>
    Public Class Licensing
        Public Property password As String
        Public Property ProductCode As String
        Public Property ProductName As String
        Public Property ProductVersion As String
        Public Property Language As String

        Public ReadOnly Property IsLicensed As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property IsDemo As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>A plain modal About form centred on the given rectangle.</summary>
        Public Sub ShowAbout(Left As Single, Top As Single, Width As Single, Height As Single, Language As String,
                             ProductName As String, ProductLongName As String, Image As String,
                             DisableOrderButton As Boolean, DisableActivateButton As Boolean, DisableUnlockButton As Boolean,
                             HideLicenseInfo As Boolean, Copyright As String)
            Using about As New Form With {.Text = "About " & ProductName, .FormBorderStyle = FormBorderStyle.FixedDialog,
                                          .ClientSize = New Size(420, 220), .StartPosition = FormStartPosition.Manual,
                                          .MaximizeBox = False, .MinimizeBox = False, .ShowInTaskbar = False}
                about.Location = New Point(CInt(Left + (Width - about.Width) / 2), CInt(Top + (Height - about.Height) / 2))
                Dim lines As String = ProductLongName & vbCrLf & Copyright
                If Not HideLicenseInfo Then lines &= vbCrLf & "License: not licensed"
                about.Controls.Add(New Label With {.Name = "LabelAbout", .Text = lines, .Location = New Point(100, 12), .Size = New Size(308, 120)})
                If File.Exists(Image) Then about.Controls.Add(New PictureBox With {.Name = "PictureAbout", .Image = System.Drawing.Image.FromFile(Image), .Location = New Point(12, 12), .Size = New Size(76, 76), .SizeMode = PictureBoxSizeMode.Zoom})
                Dim x As Integer = 12
                For Each b In {("Order", DisableOrderButton), ("Activate", DisableActivateButton), ("Unlock", DisableUnlockButton)}
                    If b.Item2 Then Continue For
                    Dim refusing As New Button With {.Text = b.Item1, .Location = New Point(x, 180)}
                    AddHandler refusing.Click, Sub() MessageBox.Show(about, b.Item1 & " is not available: the license server refuses.", about.Text)
                    about.Controls.Add(refusing)
                    x += 84
                Next
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(333, 180)}
                about.Controls.Add(ok)
                about.AcceptButton = ok
                about.ShowDialog()
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' The product's web pages, on a base address that points at this machine, opened with the
    ''' system's browser.
    ''' </summary>
    Public Class Website
        Public Property BaseAddress As String = "http://localhost/"
        Public Property Browser As String = "xdg-open"

        Public Sub OpenCompanyWebsite(Page As String)
            Open(BaseAddress & Page)
        End Sub

        Public Sub OpenSupportPage(ProductCode As String, Language As String, Version As String)
            Open(BaseAddress & "support?" & Query(ProductCode, Language, Version))
        End Sub

        Public Sub CheckForUpdatesURL(ProductCode As String, Language As String, Version As String)
            Open(BaseAddress & "updates?" & Query(ProductCode, Language, Version))
        End Sub

        Private Shared Function Query(ProductCode As String, Language As String, Version As String) As String
            Return "product=" & Uri.EscapeDataString(ProductCode) & "&language=" & Uri.EscapeDataString(Language) & "&version=" & Uri.EscapeDataString(Version)
        End Function

        Private Sub Open(address As String)
            Process.Start(Browser, address)
        End Sub
    End Class

End Namespace
