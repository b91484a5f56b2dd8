' Forwards a log message to the shared library's logger. It quietly drops the message when the
' library or its Logging object is Nothing.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Friend Module modFunctions
#Region "Logging"

   Public Sub LogMessageToFile(ByVal Message As String)
      If Not PPLIB Is Nothing Then
         If Not PPLIB.Logging Is Nothing Then
            PPLIB.Logging.LogMessageToFile(Message)
         End If
      End If
   End Sub

#End Region


End Module
