' Persists a per-shape enabled flag in PowerPoint shape tags under a fixed "VALNERIO COUNTERPOINT
' " prefix. The property reads and writes the flag through the private tag helpers, and Clear
' removes every tag carrying that prefix.
Imports Microsoft.Office.Interop
Public Class CounterPointShape
    Private _Shape As PowerPoint.Shape
    Public Sub New(ByVal Shape As PowerPoint.Shape)
        _Shape = Shape
    End Sub
    Public Property Shape() As PowerPoint.Shape
        Get
            Return _Shape
        End Get
        Set(ByVal value As PowerPoint.Shape)
            _Shape = value
        End Set
    End Property
    Public Sub Clear()
        Dim TagName As String
        ' Walks from the last tag down, so deleting one does not shift the indices still to be
        ' visited.
        For i As Integer = _Shape.Tags.Count To 1 Step -1
            TagName = _Shape.Tags.Name(i)
            If TagName.StartsWith("VALNERIO COUNTERPOINT ") Then _Shape.Tags.Delete(TagName)
        Next
    End Sub
    Private Function ReadTag(ByVal TagName As String) As Object
        Dim Name As String
        Dim Value As String
        Dim TryAgainLater As Boolean = True
        While TryAgainLater
            Try
                For i As Integer = 1 To _Shape.Tags.Count
                    Name = _Shape.Tags.Name(i)
                    Value = _Shape.Tags.Value(i)
                    ' Each name is compared with the upper-cased request, so callers may pass the
                    ' name in any case.
                    If Name = TagName.ToUpper() Then Return Value
                Next
                TryAgainLater = False
            Catch ex As Exception
                ' A busy-server COM error leaves the Try, and the While reruns the scan from the
                ' first tag; any other error is rethrown.
                If ex.Message.Contains("RPC_E_SERVERCALL_RETRYLATER") Then Exit Try
                Throw ex
            End Try
        End While
        Return Nothing
    End Function
    Private Function TagExists(ByVal TagName As String) As Boolean
        Dim Name As String
        For i As Integer = 1 To _Shape.Tags.Count
            Name = _Shape.Tags.Name(i)
            If Name = TagName.ToUpper() Then Return True
        Next
        Return False
    End Function
    Private Sub WriteTag(ByVal TagName As String, ByVal TagValue As String)
        ' Deleting first keeps a single tag under this name.
        If TagExists(TagName) Then _Shape.Tags.Delete(TagName)
        _Shape.Tags.Add(TagName, TagValue)
    End Sub
    Public Property CounterPointEnabled() As Boolean
        Get
            Return TagExists("VALNERIO COUNTERPOINT SHAPECOUNTERPOINTENABLED") _
            AndAlso CBool(ReadTag("VALNERIO COUNTERPOINT SHAPECOUNTERPOINTENABLED"))
        End Get
        Set(ByVal value As Boolean)
            ' CInt(True) is -1, so True is stored as "-1" and False as "0", and CBool reads both
            ' back.
            WriteTag("VALNERIO COUNTERPOINT SHAPECOUNTERPOINTENABLED", CStr(CInt(value)))
        End Set
    End Property
End Class
