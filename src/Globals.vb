''' <summary>
''' Holds shared, process-wide references: a CP10 instance, the Office tools Factory and a ribbon
''' collection built on first use. CP10 and Factory are write-once, because each setter stores a
''' value only while its field is still Nothing and throws NotSupportedException after that. Ribbons
''' builds ThisRibbonCollection from Factory's ribbon factory on first read, so Factory must be
''' assigned before that read. ThisRibbonCollection in turn gives typed access to Ribbon1.
''' </summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "16.0.0.0")> _
Friend NotInheritable Class Globals

    Private Shared _CP10 As CP10

    Private Shared _factory As Global.Microsoft.Office.Tools.Factory

    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    ''' <summary>
    ''' The private constructor means the class is used only through its shared members.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    Friend Shared Property CP10() As CP10
        Get
            Return _CP10
        End Get
        Set(ByVal value As CP10)
            ' If Nothing is assigned while the field is empty, the field stays empty and a later
            ' real value is still accepted.
            If (_CP10 Is Nothing) Then
                _CP10 = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Factory() As Global.Microsoft.Office.Tools.Factory
        Get
            Return _factory
        End Get
        Set(ByVal value As Global.Microsoft.Office.Tools.Factory)
            If (_factory Is Nothing) Then
                _factory = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            If (_ThisRibbonCollection Is Nothing) Then
                ' If _factory is still Nothing here, this call throws NullReferenceException.
                _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            End If
            Return _ThisRibbonCollection
        End Get
    End Property
End Class

<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "16.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Global.Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    Friend Sub New(ByVal factory As Global.Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend ReadOnly Property Ribbon1() As Ribbon1
        Get
            ' Asks the base collection for its ribbon of type Ribbon1.
            Return Me.GetRibbon(Of Ribbon1)()
        End Get
    End Property
End Class
