' Stand-in for the Outlook interop, Office core and VSTO runtime assemblies, which no registry
' serves: only the types and members that src/ uses, doing what Outlook and the runtime do for them.
Imports System.Reflection
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.Outlook
    Public Class Application
    End Class

    Public Class Explorer
    End Class

    Public Class Inspector
        ''' <summary>
        ''' Settable in this stub, so a caller can put any object in the window, even one that is
        ''' not an Outlook item; in Outlook, CurrentItem is read-only and holds the item the
        ''' inspector shows.
        ''' </summary>
        Public Property CurrentItem As Object
    End Class

    Public Enum OlTaskStatus
        olTaskNotStarted = 0
        olTaskInProgress = 1
        olTaskComplete = 2
        olTaskWaiting = 3
        olTaskDeferred = 4
    End Enum

    ' Unset dates of an item hold Outlook's "none" date, 1/1/4501.
    Public Class TaskItem
        Public Property Subject As String
        Public Property Owner As String
        Public Property Categories As String
        Public Property Status As OlTaskStatus
        Public Property StartDate As Date = #1/1/4501#
        Public Property DueDate As Date = #1/1/4501#
        Public Property DateCompleted As Date = #1/1/4501#
    End Class

    Public Class ContactItem
        Public Property FullName As String
        Public Property CompanyName As String
        Public Property Title As String
        Public Property Email1Address As String
        Public Property BusinessTelephoneNumber As String
        Public Property HomeTelephoneNumber As String
        Public Property MobileTelephoneNumber As String
        Public Property BusinessAddress As String
        Public Property HomeAddress As String
        Public Property BusinessHomePage As String
        Public Property PersonalHomePage As String
    End Class

    Public Class AppointmentItem
        Public Property Organizer As String
        Public Property Subject As String
        Public Property StartInStartTimeZone As Date = #1/1/4501#
        Public Property EndInEndTimeZone As Date = #1/1/4501#
    End Class
End Namespace

Namespace Microsoft.Office.Core
    Public Interface IRibbonExtensibility
        Function GetCustomUI(ribbonID As String) As String
    End Interface

    Public Interface IRibbonUI
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Context As Object
    End Interface
End Namespace

Namespace Microsoft.Office.Tools
    ' An add-in's panes: this add-in has none.
    Public Class CustomTaskPaneCollection
        Implements IDisposable

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Interface IDataHost
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(hostItem As Object)
        Sub StartCaching(hostItem As Object, memberName As String)
        Sub StopCaching(hostItem As Object, memberName As String)
        Function IsCached(hostItem As Object, memberName As String) As Boolean
        Function NeedsFill(hostItem As Object, memberName As String) As Boolean
    End Interface
End Namespace

Namespace Microsoft.Office.Tools.Ribbon
    Public Class RibbonFactory
    End Class

    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly factory As RibbonFactory

        Protected Sub New(factory As RibbonFactory)
            Me.factory = factory
        End Sub

        ' The ribbons of one window: a collection of the same kind over the same factory.
        Protected Function GetRibbonContextCollection(Of T As RibbonCollectionBase)(context As Object) As T
            ' The context is ignored in this stub: each call makes a new collection over the same
            ' factory, whichever window is passed, whereas VSTO gives the ribbon collection of
            ' that window.
            Return CType(Activator.CreateInstance(GetType(T), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, {factory}, Nothing), T)
        End Function
    End Class
End Namespace

Namespace Microsoft.Office.Tools.Outlook
    Public Interface IFormRegion
    End Interface

    Public Class FormRegionCollectionBase
        Protected ReadOnly FormRegions As IList(Of IFormRegion)

        Public Sub New(list As IList(Of IFormRegion))
            FormRegions = list
        End Sub
    End Class

    ' What the runtime hands the add-in's constructor.
    Public Class Factory
        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return New Ribbon.RibbonFactory
        End Function

        Public Function CreateCustomTaskPaneCollection(host As Object, hostContext As Object, primaryCookie As String, identifier As String, container As Object) As CustomTaskPaneCollection
            Return New CustomTaskPaneCollection
        End Function
    End Class

    Public MustInherit Class OutlookAddInBase
        Private ReadOnly serviceProvider As IServiceProvider

        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected Sub New(factory As Factory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            Me.serviceProvider = serviceProvider
        End Sub

        ' The runtime's start order after the constructor.
        Public Sub StartAddIn()
            Initialize()
            InitializeDataBindings()
            FinishInitialization()
        End Sub

        Public Sub ShutdownAddIn()
            OnShutdown()
        End Sub

        ' What the host asks for when it loads the add-in's ribbon.
        Public Function GetRibbonExtensibility() As IRibbonExtensibility
            Return CreateRibbonExtensibilityObject()
        End Function

        ' An Outlook add-in has no cached data.
        Protected ReadOnly Property DataHost As IDataHost
            Get
                Return Nothing
            End Get
        End Property

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Overridable Function CreateRibbonExtensibilityObject() As IRibbonExtensibility
            Return Nothing
        End Function

        Protected Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        ' The host's objects (Outlook's Application) come from the host's service provider.
        Protected Function GetHostItem(Of T)(type As Type, primaryCookie As String) As T
            Return CType(serviceProvider.GetService(type), T)
        End Function

        Protected Sub BeginInit()
        End Sub

        Protected Sub EndInit()
        End Sub

        Public Function GetFormRegions() As IList(Of IFormRegion)
            Return New List(Of IFormRegion)
        End Function

        Public Function GetFormRegions(window As Object, collectionType As Type) As Object
            Return Activator.CreateInstance(collectionType, GetFormRegions())
        End Function
    End Class
End Namespace

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute

        Public Sub New(index As Integer)
        End Sub
    End Class
End Namespace
