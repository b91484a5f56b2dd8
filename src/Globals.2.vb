''' <summary>
''' Holds shared references to the add-in object, the Office tools factory and the ribbon collection
''' for the whole process. CP10 and Factory can each be set once only. Ribbons builds its collection
''' lazily from the factory, so Factory must be assigned before Ribbons is first read. The private
''' constructor stops any instance from being created.
''' </summary>
<System.Diagnostics.DebuggerNonUserCode()>
<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0")>
Friend NotInheritable Class Globals

   Private Shared _CP10 As Global.CP10.CP10
   Private Shared _factory As Global.Microsoft.Office.Tools.Factory
   Private Shared _ThisRibbonCollection As ThisRibbonCollection

   Private Sub New()
      MyBase.New()
   End Sub

   Friend Shared Property CP10() As Global.CP10.CP10
      Get
         Return _CP10
      End Get
      Set(ByVal value As Global.CP10.CP10)
         ' Only the first assignment while the field is still Nothing is kept. Any later set
         ' throws NotSupportedException, even with the same object. Assigning Nothing at first
         ' leaves the field empty and does not throw.
         If _CP10 Is Nothing Then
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
         If _factory Is Nothing Then
            _factory = value
         Else
            Throw New System.NotSupportedException()
         End If
      End Set
   End Property

   Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
      Get
         If _ThisRibbonCollection Is Nothing Then
            ' The collection is built on first read and cached. If Factory has not been set,
            ' _factory is Nothing and this line throws NullReferenceException.
            _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
         End If
         Return _ThisRibbonCollection
      End Get
   End Property
End Class

<System.Diagnostics.DebuggerNonUserCode()>
<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0")>
Friend NotInheritable Class ThisRibbonCollection
   Inherits Global.Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

   Friend Sub New(ByVal factory As Global.Microsoft.Office.Tools.Ribbon.RibbonFactory)
      MyBase.New(factory)
   End Sub

   <System.Diagnostics.DebuggerNonUserCode()>
   Friend ReadOnly Property Ribbon1() As Global.CP10.Ribbon1
      Get
         ' The base collection returns its Ribbon1 instance.
         Return Me.GetRibbon(Of Global.CP10.Ribbon1)()
      End Get
   End Property
End Class
