Imports Microsoft.Office.Tools.Ribbon

Friend Module modVersionSpecific

   ''' <summary>
   ''' Shared support library instance; while it is Nothing, LogMessageToFile drops every message.
   ''' </summary>
   Public PPLIB As PresentationPoint.Library.Application

   ''' <summary>
   ''' Program group name and program name hold the same text here but are separate settings, so
   ''' changing one does not change the other.
   ''' </summary>
   Public _ProgramGroupName As String = "CounterPoint" 'Name of the CounterPoint Folder for menu item, etc
   Public _ProgramName As String = "CounterPoint" ' Name of CouterPoint 
   Public _ProductCode As String = "CP10" ' Basic productcode without extension (e.g. 32, 64, P. Will be added during setup)
   Public _Language As String = "EN" ' The basic language as followed: EN, DE, etc
   Public _ProgramCompany As String = "PresentationPoint" ' The program company directory
   Public _EventLogName As String = "CounterPoint" ' Name of the CounterPoint EventLog

   'Supported PowerPoint version
   Public _SupportedPowerPointVersion As Integer = 14

   'Productcapabilities
   Public _ProductCapabilities_AboutShowOrderButton As Boolean = True
   Public _ProductCapabilities_AboutShowActivateButton As Boolean = True
   Public _ProductCapabilities_AboutShowDeactivateButton As Boolean = True
   Public _ProductCapabilities_DisplayLicenseInfo As Boolean = True

   'OEM Support
   Public _OEM_Enabled As Boolean = False
   Public _OEM_GeneralWebsite As String = ""
   Public _OEM_SupportWebsite As String = ""
   Public _OEM_CheckForUpdates As String = ""

End Module
