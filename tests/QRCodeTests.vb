Imports System.Drawing
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Outlook
Imports Xunit
Imports ZXing

''' <summary>
''' The QR button, with the chart service's stand-in in this process and the test's web proxy
''' pointed at it, so that the add-in's chart URL stays as the code writes it.
''' </summary>
Public Class QRCodeTests
    ''' <summary>
    ''' Start(0) takes a free loopback port; because the field is shared, the server starts once and
    ''' serves every fact of the class.
    ''' </summary>
    Private Shared ReadOnly ChartPort As Integer = ChartServer.Start(0)
    Private Const Sorry As String = "Sorry, there is some problem getting the data from the item."
    ''' <summary>
    ''' Shared so a fact can check, after Click returns, the form and image that were last shown.
    ''' </summary>
    Private Shared shownForm As FormQRCode, shownImage As Bitmap

    ''' <summary>
    ''' xUnit makes a new instance per fact, so this runs before each one: the proxy routes the
    ''' chart URL to the local server, undoing the dead port that the failure fact sets, and the
    ''' culture is fixed.
    ''' </summary>
    Public Sub New()
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", ChartPort)
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
    End Sub

    ''' <summary>
    ''' Clicks the QR button in a window holding item, answers the contact question with answer,
    ''' and returns the text of the QR code shown, or else the message shown.
    ''' </summary>
    Private Shared Function Click(item As Object, Optional answer As DialogResult = DialogResult.Yes) As String
        Dim shown As String = Nothing
        WithDialogs(Sub() Ribbon.OnBtnQRCoderGenClick(InWindow(item)),
                    Function(form)
                        ' The QR form's picture holds only the code, so PureBarcode decoding reads
                        ' it back into the text the chart service encoded.
                        If TypeOf form Is FormQRCode Then
                            shownForm = CType(form, FormQRCode)
                            shownImage = CType(shownForm.PictureBox1.Image, Bitmap)
                            shown = New BarcodeReader With {.Options = New Common.DecodingOptions With {.PureBarcode = True}}.Decode(shownImage).Text
                        ElseIf MessageOf(form).StartsWith("Do you want") Then
                            Return answer
                        Else
                            shown = MessageOf(form)
                        End If
                        Return DialogResult.OK
                    End Function)
        Return shown
    End Function

    ' Runs action with one format set otherwise, as in the add-in's config file.
    Private Shared Sub WithFormat(name As String, value As String, action As Action)
        Dim settings = Global.QRCoder2010.My.Settings
        Dim before = settings(name)
        settings(name) = value
        Try
            action()
        Finally
            ' Restored in Finally so a failing assertion can't leave the changed format to later
            ' facts.
            settings(name) = before
        End Try
    End Sub

    <Fact>
    Public Sub TaskBecomesVTodo()
        Dim task As New TaskItem With {.Subject = "Buy milk", .Status = OlTaskStatus.olTaskComplete, .DateCompleted = #3/5/2012 2:07:09 PM#,
                                       .StartDate = #3/1/2012 9:00:00 AM#, .Categories = "Red; Blue Team"}
        ' Worked case: a completed task gives COMPLETED from DateCompleted and no STATUS line, the
        ' unset DueDate gives no DUE, and the categories "Red; Blue Team" lose their spaces and
        ' take commas, giving Red,BlueTeam.
        Assert.Equal("BEGIN:VTODO" & vbCrLf & "COMPLETED:20120305T140709" & vbCrLf & "DTSTART:20120301T090000" & vbCrLf &
                     "SUMMARY:Buy milk" & vbCrLf & "CATEGORIES:Red,BlueTeam" & vbCrLf & "END:VTODO", Click(task))
        ' The closed dialog and its image are released.
        Assert.True(shownForm.IsDisposed)
        ' GDI+ throws ArgumentException when a disposed Bitmap's size is read, so this shows the
        ' image went with the form.
        Assert.Throws(Of ArgumentException)(Function() shownImage.Width)

        ' COMPLETED only when complete; unset dates and categories are left out; any case of VTODO.
        Dim open As New TaskItem With {.Subject = "Call Bob", .Status = OlTaskStatus.olTaskInProgress, .DateCompleted = #3/5/2012#, .DueDate = #3/9/2012 5:00:00 PM#}
        ' Lower-case vtodo still gives VTODO; DateCompleted is set but the task is not complete,
        ' so no COMPLETED line appears.
        WithFormat("TaskQRFormat", "vtodo", Sub() Assert.Equal("BEGIN:VTODO" & vbCrLf & "STATUS:IN-PROGRESS" & vbCrLf & "SUMMARY:Call Bob" & vbCrLf &
                                                               "DUE:20120309T170000" & vbCrLf & "END:VTODO", Click(open)))
        open.Status = OlTaskStatus.olTaskWaiting
        Assert.Contains(vbCrLf & "STATUS:NEEDS-ACTION" & vbCrLf & "SUMMARY:", Click(open))
    End Sub

    <Fact>
    Public Sub TaskBecomesPlainTextForAnyOtherFormat()
        Dim task As New TaskItem With {.Subject = "Buy milk", .Owner = "Ann", .StartDate = #3/1/2012 9:00:00 AM#, .DueDate = #3/9/2012 5:00:00 PM#}
        WithFormat("TaskQRFormat", "TEXT",
                   Sub()
                       For Each status In {("Not Started", OlTaskStatus.olTaskNotStarted), ("In Progress", OlTaskStatus.olTaskInProgress),
                                           ("Completed", OlTaskStatus.olTaskComplete), ("Needs Action", OlTaskStatus.olTaskWaiting), ("Deferred", OlTaskStatus.olTaskDeferred)}
                           task.Status = status.Item2
                           Assert.Equal("Task: Buy milk" & vbCrLf & "Owner: Ann" & vbCrLf & "Start:2012/03/01 09:00:00" & vbCrLf &
                                        "Status: " & status.Item1 & vbCrLf & "Due: 2012/03/09 17:00:00" & vbCrLf, Click(task))
                       Next
                   End Sub)
    End Sub

    <Fact>
    Public Sub ContactBecomesMecardOfBusinessOrPersonalFields()
        Dim contact As New ContactItem With {.FullName = "Ann Lee", .CompanyName = "Contoso", .Title = "Engineer", .Email1Address = "ann@example.com",
            .BusinessTelephoneNumber = "555-0100", .BusinessAddress = "1 Office Road", .BusinessHomePage = "contoso.example",
            .HomeTelephoneNumber = "555-0199", .MobileTelephoneNumber = "555-0142", .HomeAddress = "2 Home Lane", .PersonalHomePage = "ann.example"}
        Const Head As String = "MECARD:;N:Ann Lee;ORG:Contoso;TITLE:Engineer;EMAIL:ann@example.com;"
        ' Yes gives the business phone, address and home page; No, on the next line, gives the
        ' home and mobile phones, home address and personal page.
        Assert.Equal(Head & "TEL:555-0100;ADR:1 Office Road;URL:contoso.example;;", Click(contact, DialogResult.Yes))
        Assert.Equal(Head & "TEL:555-0199;TEL:555-0142;ADR:2 Home Lane;URL:ann.example;;", Click(contact, DialogResult.No))

        ' Business values stand in for empty home ones; the mobile TEL stays, empty.
        contact.HomeTelephoneNumber = "" : contact.MobileTelephoneNumber = Nothing : contact.HomeAddress = Nothing : contact.PersonalHomePage = ""
        ' Both an empty string and Nothing count as empty: HomeTelephoneNumber is "" and
        ' HomeAddress is Nothing, yet both take the business value.
        Assert.Equal(Head & "TEL:555-0100;TEL:;ADR:1 Office Road;URL:contoso.example;;", Click(contact, DialogResult.No))

        ' Characters that MECARD reserves are escaped, so that each value stays one field.
        contact.CompanyName = "Contoso, Ltd." : contact.BusinessAddress = "1 Main St; Springfield" : contact.BusinessHomePage = "http://contoso.example"
        Assert.Equal("MECARD:;N:Ann Lee;ORG:Contoso\, Ltd.;TITLE:Engineer;EMAIL:ann@example.com;TEL:555-0100;ADR:1 Main St\; Springfield;URL:http\://contoso.example;;",
                     Click(contact))
    End Sub

    <Fact>
    Public Sub AppointmentBecomesVEvent()
        Dim meeting As New AppointmentItem With {.Organizer = "Ann Lee", .Subject = "Team meeting",
                                                 .StartInStartTimeZone = #3/6/2012 10:00:00 AM#, .EndInEndTimeZone = #3/6/2012 11:30:00 AM#}
        ' Unlike VTODO, the VEVENT text ends with a line break, and its times carry no zone
        ' suffix.
        Assert.Equal("BEGIN:VEVENT" & vbCrLf & "ORGANIZER:Ann Lee" & vbCrLf & "DTSTART:20120306T100000" & vbCrLf & "DTEND:20120306T113000" & vbCrLf &
                     "SUMMARY:Team meeting" & vbCrLf & "END:VEVENT" & vbCrLf, Click(meeting))
    End Sub

    <Fact>
    Public Sub MessagesWhenNoTextIsMadeOrTheChartServiceFails()
        ' With contacts set to VCARD no text is made, so the Sorry message is shown instead of a
        ' QR form.
        WithFormat("ContactQRFormat", "VCARD", Sub() Assert.Equal(Sorry, Click(New ContactItem With {.FullName = "Ann Lee"})))
        ' A mail item.
        Assert.Equal(Sorry, Click(New Object))

        ' The port comes from a listener that is then stopped, so the proxy points at a port with
        ' nothing listening and the download fails.
        Dim nothingThere As New TcpListener(IPAddress.Loopback, 0)
        nothingThere.Start()
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(nothingThere.LocalEndpoint, IPEndPoint).Port)
        nothingThere.Stop()
        ' The message comes from the same failure outside the add-in, so the fact requires only
        ' that the add-in shows the exception's own message.
        Dim expected = Assert.Throws(Of WebException)(Sub() Call New WebClient().DownloadData("http://chart.apis.google.com/chart")).Message
        Assert.Equal(expected, Click(New TaskItem With {.Subject = "Buy milk"}))
    End Sub

    <Fact>
    Public Sub PublicHelpersFollowTheirRules()
        ' GetDays reads bit flags from 1 for SU up to 64 for SA: 2 + 8 gives MO,WE, 128 is ignored
        ' so 64 + 128 gives SA, and 0 gives an empty string.
        Assert.Equal("", Ribbon.GetDays(0))
        Assert.Equal("MO,WE", Ribbon.GetDays(2 + 8))
        Assert.Equal("SA", Ribbon.GetDays(64 + 128))
        Assert.Equal("SU,MO,TU,WE,TH,FR,SA", Ribbon.GetDays(127))
        ' GetMonthDays(n) lists days 7n - 6 to 7n, capped at 31: 1 gives 1 to 7, 5 gives 29,30,31,
        ' and 0 and 6 each give 0.
        Assert.Equal({"0", "1,2,3,4,5,6,7", "8,9,10,11,12,13,14", "15,16,17,18,19,20,21", "22,23,24,25,26,27,28", "29,30,31", "0"},
                     Enumerable.Range(0, 7).Select(AddressOf Ribbon.GetMonthDays))
        Assert.Equal({"07", "09", "10", "12"}, {7, 9, 10, 12}.Select(AddressOf Ribbon.ToDig))
        ' Only spaces are removed, so the tab stays, and a Nothing string throws rather than
        ' giving an empty one.
        Assert.Equal("ab" & vbTab & "c", Ribbon.NoSpac(" a b" & vbTab & "c "))
        Assert.Throws(Of NullReferenceException)(Function() Ribbon.NoSpac(Nothing))
        ' Seconds are written as 00 and Z is appended: 2:07:45 PM gives 20120305140700Z.
        Assert.Equal("20120305140700Z", Ribbon.ToDateStamp(#3/5/2012 2:07:45 PM#))
    End Sub
End Class
