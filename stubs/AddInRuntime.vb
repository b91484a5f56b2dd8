' STAND-IN for the Office add-in runtime (Microsoft.Office.Tools, Microsoft.Office.Tools.Ribbon and
' Microsoft.VisualStudio.Tools.Applications.Runtime), which exists only inside Office on Windows.
' It gives an add-in its life cycle (Initialize, InitializeDataBindings, FinishInitialization
' raising Startup, OnShutdown raising Shutdown), hands in the host application, creates the add-in's
' ribbons by reflection and raises their Load, and has the ribbon controls that a user clicks or
' types into. Nothing is drawn.

Imports System.Reflection
Imports Microsoft.Office.Tools.Ribbon

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    ''' <summary>Marks the add-in's entry class.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute

        Public Sub New(index As Integer)
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools

    ''' <summary>A document's data cache. An add-in has none, so DataHost is Nothing.</summary>
    Public Interface ICachedDataHost
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(hostItem As Object)
        Sub StartCaching(hostItem As Object, memberName As String)
        Sub StopCaching(hostItem As Object, memberName As String)
        Function IsCached(hostItem As Object, memberName As String) As Boolean
        Function NeedsFill(hostItem As Object, memberName As String) As Boolean
    End Interface

    Public MustInherit Class AddInBase
        Private ReadOnly _ServiceProvider As IServiceProvider

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        ''' <summary>The add-in's ribbons, which the host shows.</summary>
        Public ReadOnly Property Ribbons As IReadOnlyList(Of RibbonBase)

        Protected Sub New(factory As Factory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            _ServiceProvider = serviceProvider
        End Sub

        ''' <summary>
        ''' What the runtime does when the host loads an add-in: it creates the class marked as
        ''' startup object, runs Initialize and the data bindings, creates the add-in's ribbons and
        ''' raises their Load, then raises Startup.
        ''' </summary>
        Public Shared Function Load(addInAssembly As Assembly, application As Object) As AddInBase
            Dim addInType As Type = addInAssembly.GetTypes().Single(Function(t) t.IsDefined(GetType(Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute), False))
            Dim factory As New Factory
            Dim addIn As AddInBase = CType(Activator.CreateInstance(addInType, factory, New HostServices(application)), AddInBase)
            addIn.Initialize()
            addIn.InitializeDataBindings()
            addIn._Ribbons = factory.GetRibbonFactory().LoadRibbons(addInAssembly)
            addIn.FinishInitialization()
            Return addIn
        End Function

        ''' <summary>What the runtime does when the host unloads the add-in.</summary>
        Public Sub Unload()
            OnShutdown()
        End Sub

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
            OnStartup()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Protected ReadOnly Property DataHost As ICachedDataHost
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>Begins and ends the add-in's own initialization; the runtime keeps no state for it.</summary>
        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Protected Function GetHostItem(Of T)(type As Type, primaryCookie As String) As T
            Return CType(_ServiceProvider.GetService(type), T)
        End Function

        ''' <summary>Hands the host application to GetHostItem.</summary>
        Private Class HostServices
            Implements IServiceProvider

            Private ReadOnly _Application As Object

            Public Sub New(application As Object)
                _Application = application
            End Sub

            Public Function GetService(serviceType As Type) As Object Implements IServiceProvider.GetService
                Return If(serviceType.IsInstanceOfType(_Application), _Application, Nothing)
            End Function
        End Class
    End Class

    ''' <summary>The add-in's task panes; it shows none.</summary>
    Public Class CustomTaskPaneCollection
        Implements IDisposable

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class Factory
        Private ReadOnly _RibbonFactory As New RibbonFactory

        Public Function GetRibbonFactory() As RibbonFactory
            Return _RibbonFactory
        End Function

        Public Function CreateCustomTaskPaneCollection(hostItem As Object, hostContext As Object, primaryCookie As String, identifier As String, container As Object) As CustomTaskPaneCollection
            Return New CustomTaskPaneCollection
        End Function
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Ribbon

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonFactory
        Private ReadOnly _Ribbons As New List(Of RibbonBase)

        ''' <summary>Creates each ribbon class of the add-in, as the runtime does, and raises its Load.</summary>
        Friend Function LoadRibbons(addInAssembly As Assembly) As IReadOnlyList(Of RibbonBase)
            For Each t As Type In addInAssembly.GetTypes().Where(Function(x) GetType(RibbonBase).IsAssignableFrom(x) AndAlso Not x.IsAbstract)
                Dim ribbon As RibbonBase = CType(Activator.CreateInstance(t), RibbonBase)
                _Ribbons.Add(ribbon)
                ribbon.OnLoad()
            Next
            Return _Ribbons
        End Function

        Friend Function GetRibbon(Of T As RibbonBase)() As T
            Return _Ribbons.OfType(Of T)().FirstOrDefault()
        End Function

        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup
        End Function

        Public Function CreateRibbonCheckBox() As RibbonCheckBox
            Return New RibbonCheckBox
        End Function

        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton
        End Function

        Public Function CreateRibbonComboBox() As RibbonComboBox
            Return New RibbonComboBox
        End Function

        Public Function CreateRibbonSeparator() As RibbonSeparator
            Return New RibbonSeparator
        End Function

        Public Function CreateRibbonDropDownItem() As RibbonDropDownItem
            Return New RibbonDropDownItem
        End Function
    End Class

    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly _Factory As RibbonFactory

        Protected Sub New(factory As RibbonFactory)
            _Factory = factory
        End Sub

        ''' <summary>The one instance of T that the runtime created.</summary>
        Protected Function GetRibbon(Of T As RibbonBase)() As T
            Return _Factory.GetRibbon(Of T)()
        End Function
    End Class

    Public Class RibbonBase
        Inherits System.ComponentModel.Component

        Public Event Load(sender As Object, e As RibbonUIEventArgs)

        Public ReadOnly Property Factory As RibbonFactory
        Public Property Name As String
        Public Property RibbonType As String
        Public ReadOnly Property Tabs As New List(Of RibbonTab)

        Public Sub New(factory As RibbonFactory)
            Me.Factory = factory
        End Sub

        Friend Sub OnLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs)
        End Sub

        ' Layout is for the ribbon's renderer, which is not rebuilt here.
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub
    End Class

    Public MustInherit Class RibbonControl
        Public Property Name As String
        Public Property Label As String
        Public Property Enabled As Boolean = True

        ' Layout is for the ribbon's renderer, which is not rebuilt here.
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonTab
        Inherits RibbonControl

        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Inherits RibbonControl

        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public Class RibbonSeparator
        Inherits RibbonControl
    End Class

    Public Class RibbonDropDownItem
        Public Property Label As String
    End Class

    Public Class RibbonButton
        Inherits RibbonControl

        Public Event Click(sender As Object, e As RibbonControlEventArgs)

        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize
        Public Property Image As System.Drawing.Image
        Public Property OfficeImageId As String
        Public Property ShowImage As Boolean

        ''' <summary>A user's click; a disabled button takes none.</summary>
        Public Sub PerformClick()
            If Enabled Then RaiseEvent Click(Me, New RibbonControlEventArgs)
        End Sub
    End Class

    Public Class RibbonCheckBox
        Inherits RibbonControl

        Public Event Click(sender As Object, e As RibbonControlEventArgs)

        Public Property Checked As Boolean

        ''' <summary>A user's click toggles the box; a disabled box takes none.</summary>
        Public Sub PerformClick()
            If Not Enabled Then Return
            Checked = Not Checked
            RaiseEvent Click(Me, New RibbonControlEventArgs)
        End Sub
    End Class

    Public Class RibbonComboBox
        Inherits RibbonControl

        Public Event TextChanged(sender As Object, e As RibbonControlEventArgs)

        Public Property Text As String
        Public Property SizeString As String
        Public ReadOnly Property Items As New List(Of RibbonDropDownItem)

        ''' <summary>A user's typing or pick from the list; a disabled box takes none.</summary>
        Public Sub TypeText(value As String)
            If Not Enabled Then Return
            Text = value
            RaiseEvent TextChanged(Me, New RibbonControlEventArgs)
        End Sub
    End Class

End Namespace
