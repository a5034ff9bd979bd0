Imports System.ComponentModel.Design
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Outlook
Imports Outlook = Microsoft.Office.Interop.Outlook

' One add-in per domain (Globals is write-once) and modal dialogs: the tests run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Does the host's part for the tests: the add-in of this domain, started as the runtime starts
''' it, the ribbon object it hands out, item windows, and answers to the dialogs that a click opens.
''' </summary>
Friend Module Host
    Friend ReadOnly Events As New List(Of String)
    Friend ReadOnly AddIn As ThisAddIn = Start()
    Friend ReadOnly Ribbon As RibbonQR = CType(AddIn.GetRibbonExtensibility(), RibbonQR)

    Private Function Start() As ThisAddIn
        Dim services As New ServiceContainer
        services.AddService(GetType(Outlook.Application), New Outlook.Application)
        Dim started As New ThisAddIn(New Factory, services)
        AddHandler started.Startup, Sub() Events.Add("Startup")
        AddHandler started.Shutdown, Sub() Events.Add("Shutdown")
        started.StartAddIn()
        Return started
    End Function

    Friend Class Control
        Implements IRibbonControl
        Public Property Context As Object Implements IRibbonControl.Context
    End Class

    Friend Function InWindow(item As Object) As Control
        Return New Control With {.Context = New Outlook.Inspector With {.CurrentItem = item}}
    End Function

    ''' <summary>
    ''' Runs click and closes each dialog it opens with the result that answer gives for it. A
    ''' failure in answer closes the dialog too and is thrown when the click returns.
    ''' </summary>
    Friend Sub WithDialogs(click As Action, answer As Func(Of Form, DialogResult))
        Dim failure As Exception = Nothing
        Using timer As New Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       For Each form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
                                           Try
                                               form.DialogResult = answer(form)
                                           Catch ex As Exception
                                               failure = If(failure, ex)
                                               form.DialogResult = DialogResult.Cancel
                                           End Try
                                       Next
                                   End Sub
            timer.Start()
            click()
        End Using
        If failure IsNot Nothing Then Throw failure
    End Sub

    ' Mono's message box keeps its text in a field of its form.
    Friend Function MessageOf(box As Form) As String
        Return CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(box))
    End Function
End Module
