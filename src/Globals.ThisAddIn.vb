''' <summary>
''' Shared access point that ties together the add-in, its factory, and its ribbon and form-region
''' collections. ThisAddIn and Factory are write-once: the first assignment sticks and any later one
''' throws NotSupportedException, so ThisAddIn's constructor supplies Factory and its Initialize
''' supplies ThisAddIn. Ribbons and FormRegions are built on first read and then reused. Factory
''' must be set before Ribbons is read, and ThisAddIn before FormRegions is read. The ribbon and
''' form-region collections add indexers that look up entries for one Outlook Inspector or Explorer
''' window.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0"), _
 System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class Globals

    ''' <summary>
    ''' Assigned through the ThisAddIn setter, which ThisAddIn.Initialize calls.
    ''' </summary>
    Private Shared _ThisAddIn As ThisAddIn

    Private Shared _factory As Microsoft.Office.Tools.Outlook.Factory

    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    Private Shared _ThisFormRegionCollection As ThisFormRegionCollection

    ''' <summary>
    ''' The constructor is private and the class is NotInheritable, so only the shared members are
    ''' ever used.
    ''' </summary>
    Private Sub New()
        MyBase.New()
    End Sub

    Friend Shared Property ThisAddIn() As ThisAddIn
        Get
            Return _ThisAddIn
        End Get
        Set(ByVal value As ThisAddIn)
            ' A second assignment, even of the same object, is rejected rather than replacing the
            ' first.
            If _ThisAddIn Is Nothing Then
                _ThisAddIn = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared Property Factory() As Microsoft.Office.Tools.Outlook.Factory
        Get
            Return _factory
        End Get
        Set(ByVal value As Microsoft.Office.Tools.Outlook.Factory)
            If _factory Is Nothing Then
                _factory = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            ' Reading Ribbons before Factory is set fails here, since _factory is still Nothing.
            If _ThisRibbonCollection Is Nothing Then _ThisRibbonCollection = New ThisRibbonCollection(_factory.GetRibbonFactory())
            Return _ThisRibbonCollection
        End Get
    End Property

    Friend Shared ReadOnly Property FormRegions() As ThisFormRegionCollection
        Get
            If _ThisFormRegionCollection Is Nothing Then
                ' Built from the add-in's form regions at first read; later reads reuse this same
                ' instance.
                _ThisFormRegionCollection = New ThisFormRegionCollection(ThisAddIn.GetFormRegions())
            End If
            Return _ThisFormRegionCollection
        End Get
    End Property
End Class

<System.Diagnostics.DebuggerNonUserCodeAttribute(), _
      System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
  Friend NotInheritable Class ThisRibbonCollection
  Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

  Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
    MyBase.New(factory)
  End Sub

  Default Friend ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As ThisRibbonCollection
    Get
      ' Returns the ribbon collection tied to that one Inspector window, as resolved by the base
      ' class.
      Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(inspector)
    End Get
  End Property
  Default Friend ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As ThisRibbonCollection
    Get
      Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(explorer)
    End Get
  End Property
End Class

<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class ThisFormRegionCollection
    Inherits Microsoft.Office.Tools.Outlook.FormRegionCollectionBase

    Public Sub New(ByVal list As System.Collections.Generic.IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub

    Default Friend ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As WindowFormRegionCollection
        Get
            ' Asks the add-in for the form regions of that Explorer as a
            ' WindowFormRegionCollection; the cast relies on the type requested in the same call.
            Return CType(Globals.ThisAddIn.GetFormRegions(explorer, GetType(WindowFormRegionCollection)), WindowFormRegionCollection)
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As WindowFormRegionCollection
        Get
            Return CType(Globals.ThisAddIn.GetFormRegions(inspector, GetType(WindowFormRegionCollection)), WindowFormRegionCollection)
        End Get
    End Property
End Class

<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class WindowFormRegionCollection
    Inherits Microsoft.Office.Tools.Outlook.FormRegionCollectionBase

    ''' <summary>
    ''' Wraps a single window's form region list and adds nothing to the base class.
    ''' </summary>
    Public Sub New(ByVal list As System.Collections.Generic.IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub
End Class
