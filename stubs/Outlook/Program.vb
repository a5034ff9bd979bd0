' Stand-in for Outlook, which can't run here. It does Outlook's part and no more: loads the add-in
' as the VSTO runtime does, runs its start order, opens an item window made from the command line,
' honours the ribbon XML's callbacks by name, clicks the button named and shuts the add-in down.
Imports System.ComponentModel.Design
Imports System.IO
Imports System.Reflection
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Tools.Outlook
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports <xmlns="http://schemas.microsoft.com/office/2009/07/customui">

Module Program
    Private Class RibbonControl
        Implements IRibbonControl
        Public Property Context As Object Implements IRibbonControl.Context
    End Class

    Private Class RibbonUI
        Implements IRibbonUI
    End Class

    ' An item of a window that the QR button must not show on.
    Private Class MailItem
        Public Property Subject As String
    End Class

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("Usage: Outlook.exe ADDIN.dll task|contact|appointment|mail [BUTTON-ID] [Field=Value ...]")
            Return 2
        End If
        Dim addInPath = Path.GetFullPath(args(0))
        ' As the VSTO runtime does, the add-in runs in a domain of its own, configured by its own
        ' config file. Mono's settings provider reads the entry program's config file instead, so
        ' the add-in's is handed on there too.
        If AppDomain.CurrentDomain.IsDefaultAppDomain() Then
            Dim config = addInPath + ".config", outlookPath = Assembly.GetExecutingAssembly().Location
            File.Copy(config, outlookPath + ".config", True)
            Dim setup As New AppDomainSetup With {.ApplicationBase = Path.GetDirectoryName(addInPath), .ConfigurationFile = config}
            Return AppDomain.CreateDomain("AddIn", Nothing, setup).ExecuteAssembly(outlookPath, args)
        End If

        Dim item As Object, ribbonId As String
        Select Case args(1)
            Case "task" : item = New TaskItem : ribbonId = "Microsoft.Outlook.Task"
            Case "contact" : item = New ContactItem : ribbonId = "Microsoft.Outlook.Contact"
            Case "appointment" : item = New AppointmentItem : ribbonId = "Microsoft.Outlook.Appointment"
            Case "mail" : item = New MailItem : ribbonId = "Microsoft.Outlook.Mail.Read"
            Case Else
                Console.Error.WriteLine("Unknown item kind: " + args(1))
                Return 2
        End Select
        Dim button As String = Nothing
        For Each arg In args.Skip(2)
            Dim pair = arg.Split({"="c}, 2)
            If pair.Length = 1 Then
                button = arg
                Continue For
            End If
            Dim field = item.GetType().GetProperty(pair(0))
            field.SetValue(item, If(field.PropertyType.IsEnum, [Enum].Parse(field.PropertyType, pair(1)),
                Convert.ChangeType(pair(1), field.PropertyType, Globalization.CultureInfo.InvariantCulture)))
        Next

        Dim addInType = Assembly.LoadFrom(addInPath).GetTypes().First(Function(t) t.IsDefined(GetType(StartupObjectAttribute), False))
        Dim services As New ServiceContainer
        services.AddService(GetType(Application), New Application)
        Dim addIn = CType(Activator.CreateInstance(addInType, New Factory, services), OutlookAddInBase)
        AddHandler addIn.Startup, Sub() Console.WriteLine("Add-in started")
        AddHandler addIn.Shutdown, Sub() Console.WriteLine("Add-in shut down")
        addIn.StartAddIn()

        Dim ribbon = addIn.GetRibbonExtensibility()
        Dim ui = XDocument.Parse(ribbon.GetCustomUI(ribbonId)).Root
        Dim control As New RibbonControl With {.Context = New Inspector With {.CurrentItem = item}}
        Console.WriteLine(args(1) + " window, ribbon " + ribbonId)
        CallByName(ribbon, ui.@onLoad, CallType.Method, New RibbonUI)
        For Each element In ui...<button>
            Dim visible = If(element.@getVisible Is Nothing, element.@visible <> "false", CallByName(ribbon, element.@getVisible, CallType.Method, control))
            Dim image = If(element.@imageMso Is Nothing, "none", "Office's " + element.@imageMso)
            If element.@image IsNot Nothing Then
                Try
                    image = If(CallByName(ribbon, ui.@loadImage, CallType.Method, element.@image) Is Nothing, "none", "returned")
                Catch ex As Exception
                    image = "can't be made here: " + ex.GetBaseException().Message
                End Try
            End If
            Console.WriteLine("  button {0} ""{1}"": {2}, image {3}", element.@id, element.@label, If(visible, "visible", "not visible"), image)
        Next
        If button IsNot Nothing Then
            Console.WriteLine("Click " + button)
            CallByName(ribbon, ui...<button>.First(Function(b) b.@id = button).@onAction, CallType.Method, control)
        End If
        addIn.ShutdownAddIn()
        Return 0
    End Function
End Module
