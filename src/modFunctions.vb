' Forwards log messages to the Logging object of the library held in modVersionSpecific.PPLIB, and
' silently drops them when either is Nothing.
Option Explicit On
Option Strict On

Imports System
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop

Imports PPT = Microsoft.Office.Interop.PowerPoint
Imports PPS = Microsoft.Office.Core.MsoShapeType
Imports PPE = Microsoft.Office.Core.MsoEncoding
Imports PPA = Microsoft.Office.Core.MsoTriState
Imports PPP = Microsoft.Office.Core.MsoPresetTextEffect


Module modFunctions

    Public Sub LogMessageToFile(ByVal Message As String)

        Dim library As PresentationPoint.Library.Application = modVersionSpecific.PPLIB

        ' The checks are nested so library.Logging is never read while PPLIB is still Nothing,
        ' which it is until something assigns it.
        If Not library Is Nothing Then
            If Not library.Logging Is Nothing Then
                library.Logging.LogMessageToFile(Message)
            End If
        End If

    End Sub

End Module
