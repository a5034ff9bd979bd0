Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports Xunit

''' <summary>
''' Each fact uses Host's single add-in and ribbon object, which exist once per domain, so the facts
''' share that state.
''' </summary>
Public Class AddInTests
    <Fact>
    Public Sub StartOrderRunsAndEveryRibbonCallbackHasOfficesSignature()
        Assert.Same(AddIn, Globals.ThisAddIn)
        Assert.NotNull(AddIn.Application)
        Assert.NotNull(AddIn.CustomTaskPanes)
        ' Host's handlers append each event's name, so after StartAddIn the list must hold Startup
        ' alone.
        Assert.Equal({"Startup"}, Events)

        Dim ui = XDocument.Parse(Ribbon.GetCustomUI("Microsoft.Outlook.Task")).Root
        ' Each tuple gives a ribbon XML attribute, the single parameter type Office passes to its
        ' callback and the return type Office expects; GetMethod with that parameter array matches
        ' only an overload taking exactly that type.
        For Each callback In {("onLoad", GetType(IRibbonUI), GetType(Void)), ("loadImage", GetType(String), GetType(stdole.IPictureDisp)),
                              ("getVisible", GetType(IRibbonControl), GetType(Boolean)), ("onAction", GetType(IRibbonControl), GetType(Void))}
            Dim names = ui.DescendantsAndSelf().Attributes(callback.Item1).ToList()
            ' An empty list would let the inner loop pass without checking anything.
            Assert.NotEmpty(names)
            For Each name In names
                Dim method = GetType(RibbonQR).GetMethod(name.Value, {callback.Item2})
                Assert.True(method IsNot Nothing AndAlso method.ReturnType Is callback.Item3, name.Value)
            Next
        Next

        AddIn.ShutdownAddIn()
        Assert.Equal({"Startup", "Shutdown"}, Events)
    End Sub

    <Fact>
    Public Sub QRButtonShowsInTaskContactAndAppointmentWindowsOnly()
        Assert.True(Ribbon.QRCode_GetVisible(InWindow(New TaskItem)))
        Assert.True(Ribbon.QRCode_GetVisible(InWindow(New ContactItem)))
        Assert.True(Ribbon.QRCode_GetVisible(InWindow(New AppointmentItem)))
        ' A mail item is none of the three.
        Assert.False(Ribbon.QRCode_GetVisible(InWindow(New Object)))
        ' An Explorer context, not an item window, must also hide the button.
        Assert.False(Ribbon.QRCode_GetVisible(New Control With {.Context = New Explorer}))
    End Sub

    <Fact>
    Public Sub InformationButtonShowsFormInfoUntilItIsClosed()
        Dim shown As Form = Nothing
        WithDialogs(Sub() Ribbon.OnBtnQRCoderInfoClick(New Control), Function(form)
                                                                          shown = form
                                                                          Return DialogResult.OK
                                                                      End Function)
        Assert.IsType(Of FormInfo)(shown)
        ' Once OK closes the dialog, FormInfo must be hidden and disposed, not left open.
        Assert.False(shown.Visible)
        Assert.True(shown.IsDisposed)
    End Sub

    <Fact>
    Public Sub QRCodeIconResourceLoads()
        Assert.Equal(New Drawing.Size(32, 32), Global.QRCoder2010.My.Resources.qrcode.Size)
    End Sub
End Class
