Option Explicit On
Option Strict On

Imports System
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports PresentationPoint.Library

Imports PPT = Microsoft.Office.Interop.PowerPoint
Imports PPS = Microsoft.Office.Core.MsoShapeType
Imports PPE = Microsoft.Office.Core.MsoEncoding
Imports PPA = Microsoft.Office.Core.MsoTriState
Imports PPP = Microsoft.Office.Core.MsoPresetTextEffect

Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Module modVersionSpecific


    '***************************************************************************************************
    '** Product specific constants
    '***************************************************************************************************

    'The next two constants are probably the most important
    'In PowerPoint 2007 the ProgramName is used for the toolbar (or ribbon) and 
    'should therefore be limited in length
    Public _ProgramGroupName As String = "CounterPoint"
    Public _ProgramName As String = "CounterPoint"
    'The ProductCode represents the absolute best way to identify a product. 
    'It contains an abbreviation of the product name.
    'It is used to register in the app settings or the registry, to read the 
    'correct files from the app data folder etc.
    'This way you can easily manage the ProductName and are able to change it
    'without having to revoke all activation codes. 
    'If you change it to a name for which you haven't activated codes it's not a 
    'problem either: People can just use the DEMO codes to activate again.
    Public _ProductCode As String = "CP10"
    ''' <summary>
    ''' Like the names above, these are public fields rather than Const values, so any code in the
    ''' project can reassign them at runtime.
    ''' </summary>
    Public _Language As String = "EN"
    Public _ProgramCompany As String = "Contoso"
    
    Public _EventLogName As String = "CounterPoint"
    Public _SupportedPowerPointVersion As Integer = 14

    'Flags
    Public _ProductCapabilities_AboutShowOrderButton As Boolean = True
    Public _ProductCapabilities_AboutShowActivateButton As Boolean = True
    Public _ProductCapabilities_AboutShowDeactivateButton As Boolean = True
    Public _ProductCapabilities_DisplayLicenseInfo As Boolean = True

    ''' <summary>
    ''' OEM is off by default, and the website and update settings below start as empty strings.
    ''' </summary>
    Public _OEM_Enabled As Boolean = False
    Public _OEM_GeneralWebsite As String = ""
    Public _OEM_SupportWebsite As String = ""
    Public _OEM_CheckForUpdates As String = ""

    ''' <summary>
    ''' Stays Nothing until some code assigns it; LogMessageToFile checks for that, so logging is
    ''' skipped rather than failing while it is unset.
    ''' </summary>
    Public PPLIB As PresentationPoint.Library.Application

End Module
