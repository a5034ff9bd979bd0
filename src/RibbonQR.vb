' Adds a QR-code button to Outlook item windows and turns the open task, contact or appointment
' into text that a web chart service renders as a QR image. GetCustomUI supplies the ribbon XML
' from an embedded resource. QRCode_GetVisible shows the button only in Inspectors holding those
' three item types, and GetImage supplies its icon. On click, OnBtnQRCoderGenClick picks a text
' layout from My.Settings (VTODO or plain text for tasks, MECARD for contacts, VEVENT for
' appointments), URL-encodes the text onto the chart query and shows the resulting image in a
' modal FormQRCode. NoSpac and MeCardEscape clean field values; the other helpers format weekdays,
' month days and timestamps.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Core
Imports Microsoft.Office
Imports System.Web
Imports Outlook = Microsoft.Office.Interop.Outlook

<ComVisible(True)>
Public Class RibbonQR
  Implements Microsoft.Office.Core.IRibbonExtensibility

  Private ribbon As Microsoft.Office.Core.IRibbonUI

  Public Function GetCustomUI(ByVal ribbonID As String) As String Implements Microsoft.Office.Core.IRibbonExtensibility.GetCustomUI
    ' The same embedded XML is returned whatever ribbonID is requested; GetResourceText matches
    ' the name case-insensitively.
    Return GetResourceText("QRCoder2010.RibbonQR.xml")
  End Function

  ''' <summary>
  ''' Ribbon callback that keeps the IRibbonUI handed over when the ribbon loads.
  ''' </summary>
  Public Sub Ribbon_Load(ByVal ribbonUI As Microsoft.Office.Core.IRibbonUI)
    Me.ribbon = ribbonUI
  End Sub

  Public Function QRCode_GetVisible(ByVal control As Microsoft.Office.Core.IRibbonControl) As Boolean
    Try
      ' Explorer windows and any other context give False; only an Inspector's current item is
      ' checked.
      If TypeOf control.Context Is Outlook.Inspector Then
        Dim inspector As Outlook.Inspector = control.Context
        If (TypeOf inspector.CurrentItem Is Outlook.TaskItem) Then
          Return True
        ElseIf (TypeOf inspector.CurrentItem Is Outlook.ContactItem) Then
          Return True
        ElseIf (TypeOf inspector.CurrentItem Is Outlook.AppointmentItem) Then
          Return True
        Else
          Return False
        End If
      Else
        Return False
      End If

    Catch ex As Exception
      ' Any failure while reading the context or item hides the button instead of raising an error
      ' into Outlook.
      Return False
    End Try
  End Function

  Public Function GetImage(imageName As String) As stdole.IPictureDisp
    ' imageName is ignored: every image request gets the qrcode resource, converted to the
    ' IPictureDisp the ribbon expects.
    Return PictureConverter.ImageToPictureDisp(My.Resources.qrcode)
  End Function

  Public Sub OnBtnQRCoderGenClick(control As IRibbonControl)
    Try
      ' Query asking for a 184x184 QR image with UTF-8 text; the encoded item text is appended as
      ' the value of the last parameter, chl.
      Dim qrcodeAPI As String = "http://chart.apis.google.com/chart?cht=qr&chs=184x184&choe=UTF-8&chl="
      Dim data As String = ""

      If TypeOf control.Context Is Outlook.Inspector Then
        Dim inspector As Outlook.Inspector = control.Context
        If (TypeOf inspector.CurrentItem Is Outlook.TaskItem) Then

          Dim taskItem As TaskItem = inspector.CurrentItem

          ' Any TaskQRFormat other than VTODO, in any letter case, falls through to the plain-text
          ' layout below.
          If My.Settings.TaskQRFormat.ToUpper = "VTODO" Then

            data = "BEGIN:VTODO" + vbCrLf

            'COMPLETED - Completed date
            If taskItem.Status = OlTaskStatus.olTaskComplete Then
              ' The format yields eight date digits, a literal T and six time digits, with no time
              ' zone marker.
              data = data + "COMPLETED:" + taskItem.DateCompleted.ToString("yyyyMMddTHHmmss") + vbCrLf
            End If

            'DTSTART - Start Time
            If taskItem.StartDate < #12/31/4499# Then
              ' Dates on or after 12/31/4499 are left out, both here and for DUE and for the
              ' plain-text Start and Due lines.
              data = data + "DTSTART:" + taskItem.StartDate.ToString("yyyyMMddTHHmmss") + vbCrLf
            End If

            'STATUS - Status

            If taskItem.Status = OlTaskStatus.olTaskInProgress Then
              ' Only in-progress and waiting tasks get a STATUS line; completed tasks are marked
              ' by COMPLETED above, and deferred or not-started ones get none.
              data = data + "STATUS:IN-PROGRESS" + vbCrLf
            ElseIf taskItem.Status = OlTaskStatus.olTaskWaiting Then
              data = data + "STATUS:NEEDS-ACTION" + vbCrLf
            End If

            'SUMMARY - Task text
            data = data + "SUMMARY:" + taskItem.Subject + vbCrLf

            'DUE - end time
            If taskItem.DueDate < #12/31/4499# Then
              data = data + "DUE:" + taskItem.DueDate.ToString("yyyyMMddTHHmmss") + vbCrLf
            End If

            'CATEGORIES - Categories
            If Not taskItem.Categories Is Nothing Then

              ' Semicolons become commas and NoSpac strips spaces, so "Red; Blue" becomes
              ' "Red,Blue"; the Nothing check keeps NoSpac from being handed Nothing.
              data = data + "CATEGORIES:" + NoSpac(taskItem.Categories.Replace(";"c, ","c)) + vbCrLf

            End If

            data = data + "END:VTODO"

          Else

            ' Plain-text layout of labelled lines that, unlike VTODO, includes the Owner and names
            ' all five task statuses.
            data = "Task: " + taskItem.Subject + vbCrLf
            data = data + "Owner: " + taskItem.Owner + vbCrLf

            ' Start

            If taskItem.StartDate < #12/31/4499# Then
              ' In a .NET custom format, the / and : are replaced by the current culture's date
              ' and time separators.
              data = data + "Start:" + taskItem.StartDate.ToString("yyyy/MM/dd HH:mm:ss") + vbCrLf
            End If

            ' Status

            If taskItem.Status = OlTaskStatus.olTaskComplete Then
              data = data + "Status: Completed" + vbCrLf
            ElseIf taskItem.Status = OlTaskStatus.olTaskInProgress Then
              data = data + "Status: In Progress" + vbCrLf
            ElseIf taskItem.Status = OlTaskStatus.olTaskWaiting Then
              data = data + "Status: Needs Action" + vbCrLf
            ElseIf taskItem.Status = OlTaskStatus.olTaskDeferred Then
              data = data + "Status: Deferred" + vbCrLf
            ElseIf taskItem.Status = OlTaskStatus.olTaskNotStarted Then
              data = data + "Status: Not Started" + vbCrLf
            End If

            'Due

            If taskItem.DueDate < #12/31/4499# Then
              data = data + "Due: " + taskItem.DueDate.ToString("yyyy/MM/dd HH:mm:ss") + vbCrLf
            End If

          End If

        ElseIf (TypeOf inspector.CurrentItem Is Outlook.ContactItem) Then

          Dim contactItem As ContactItem = inspector.CurrentItem
          ' Any other ContactQRFormat leaves data empty, which ends in the error message below.
          If My.Settings.ContactQRFormat.ToUpper() = "MECARD" Then

            ' Yes writes the business phone, address and home page; No writes the home values
            ' where present and falls back to the business ones field by field.
            If MsgBox("Do you want to generate a QR Code for business information? Click Yes to use the business information. If you choose No, " + _
                      "we will use the personal information first, if empty, we will then use the business information.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

              data = "MECARD:" + ";"

              'MECARD - Full name and contact name.

              data = data + "N:" + MeCardEscape(contactItem.FullName) + ";"

              'MECARD - Organization

              data = data + "ORG:" + MeCardEscape(contactItem.CompanyName) + ";"

              'MECARD - Title

              data = data + "TITLE:" + MeCardEscape(contactItem.Title) + ";"

              'MECARD - Email address

              data = data + "EMAIL:" + MeCardEscape(contactItem.Email1Address) + ";"

              'MECARD - Business telephone number

              data = data + "TEL:" + MeCardEscape(contactItem.BusinessTelephoneNumber) + ";"

              'MECARD - Business address

              data = data + "ADR:" + MeCardEscape(contactItem.BusinessAddress) + ";"

              'MECARD - Business home page

              data = data + "URL:" + MeCardEscape(contactItem.BusinessHomePage) + ";"

              data = data + ";"

            Else

              ' The Yes and No branches share the N, ORG, TITLE and EMAIL fields and differ only
              ' from TEL onward.
              data = "MECARD:" + ";"

              'MECARD - Full name and contact name.

              data = data + "N:" + MeCardEscape(contactItem.FullName) + ";"

              'MECARD - Organization

              data = data + "ORG:" + MeCardEscape(contactItem.CompanyName) + ";"

              'MECARD - Title

              data = data + "TITLE:" + MeCardEscape(contactItem.Title) + ";"

              'MECARD - Email address

              data = data + "EMAIL:" + MeCardEscape(contactItem.Email1Address) + ";"

              ' Default TEL

              If Not String.IsNullOrEmpty(contactItem.HomeTelephoneNumber) Then
                data = data + "TEL:" + MeCardEscape(contactItem.HomeTelephoneNumber) + ";"
              Else
                data = data + "TEL:" + MeCardEscape(contactItem.BusinessTelephoneNumber) + ";"
              End If

              ' The mobile number is always added as a second TEL entry, even when it is empty.
              data = data + "TEL:" + MeCardEscape(contactItem.MobileTelephoneNumber) + ";"

              'MECARD - Business address

              If Not String.IsNullOrEmpty(contactItem.HomeAddress) Then
                data = data + "ADR:" + MeCardEscape(contactItem.HomeAddress) + ";"
              Else
                data = data + "ADR:" + MeCardEscape(contactItem.BusinessAddress) + ";"
              End If

              'MECARD - Business home page

              If Not String.IsNullOrEmpty(contactItem.PersonalHomePage) Then
                data = data + "URL:" + MeCardEscape(contactItem.PersonalHomePage) + ";"
              Else
                data = data + "URL:" + MeCardEscape(contactItem.BusinessHomePage) + ";"
              End If

              data = data + ";"

            End If

          End If

        ElseIf (TypeOf inspector.CurrentItem Is Outlook.AppointmentItem) Then
          Dim appointmentItem As AppointmentItem = inspector.CurrentItem

          ' Any other EventQRFormat leaves data empty; recurrence details of the appointment are
          ' not written.
          If My.Settings.EventQRFormat.ToUpper = "VEVENT" Then

            data = "BEGIN:VEVENT" + vbCrLf

            'Start Time
            data = data + "ORGANIZER:" + appointmentItem.Organizer + vbCrLf
            ' Start and end are each written in their own time zone's local time, with no zone
            ' marker.
            data = data + "DTSTART:" + appointmentItem.StartInStartTimeZone.ToString("yyyyMMddTHHmmss") + vbCrLf
            data = data + "DTEND:" + appointmentItem.EndInEndTimeZone.ToString("yyyyMMddTHHmmss") + vbCrLf
            data = data + "SUMMARY:" + appointmentItem.Subject + vbCrLf
            data = data + "END:VEVENT" + vbCrLf

          End If

        End If

      End If

      ' Data stays empty for Explorer clicks, for other item types, and when the contact or event
      ' format setting does not match.
      If data = "" Then
        MsgBox("Sorry, there is some problem getting the data from the item.")
      Else
        Using form = New FormQRCode
          ' URL-encoding keeps line breaks, semicolons and spaces in the item text from breaking
          ' the query string.
          form.LoadWebImageToPictureBox(form.PictureBox1, qrcodeAPI + HttpUtility.UrlEncode(data))
          ' Modal, so this blocks until the dialog is closed; then the form and its image are released.
          form.ShowDialog()
          form.PictureBox1.Image.Dispose()
        End Using
      End If

    Catch ex As Exception
      ' Any exception while building or showing the code is reported in a message box instead of
      ' being raised into Outlook.
      MsgBox(ex.Message)
    End Try
  End Sub

  Public Sub OnBtnQRCoderInfoClick(control As IRibbonControl)
    ' Shows the info dialog modally; it is disposed when closed.
    Using infoForm = New FormInfo
      infoForm.ShowDialog()
    End Using
  End Sub

  Private Shared Function GetResourceText(ByVal resourceName As String) As String
    Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
    Dim resourceNames() As String = asm.GetManifestResourceNames()
    For i As Integer = 0 To resourceNames.Length - 1
      ' Ordinal, case-insensitive match against the full manifest names; the first match wins.
      If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
        Using resourceReader As StreamReader = New StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
          If resourceReader IsNot Nothing Then
            Return resourceReader.ReadToEnd()
          End If

        End Using
      End If
    Next

    ' When no resource matches, the result is Nothing, which GetCustomUI returns unchanged.
    Return Nothing
  End Function

  'Change from numeric weekdays to short text
  'SU = 1
  'MO = 2
  'TU = 4
  'WE = 8
  'TH = 16
  'FR = 32
  'SA = 64
  Public Function GetDays(ByVal d As Integer) As String
    ' Bits are read from 1 (SU) up to 64 (SA): d = 42 (2+8+32) gives "MO,WE,FR", d = 0 gives "",
    ' and higher bits are ignored.
    Dim sdays As String = ""
    Dim dayWritten As Boolean = False
    ' Once a day is written, a comma goes before each later one.
    If (d And 1) <> 0 Then
      sdays = sdays & "SU"
      dayWritten = True
    End If

    If (d And 2) <> 0 Then
      If (dayWritten = True) Then
        sdays = sdays & ","
      End If
      sdays = sdays & "MO"
      dayWritten = True
    End If

    If (d And 4) <> 0 Then
      If (dayWritten = True) Then
        sdays = sdays & ","
      End If
      sdays = sdays & "TU"
      dayWritten = True
    End If

    If (d And 8) <> 0 Then
      If (dayWritten = True) Then
        sdays = sdays & ","
      End If
      sdays = sdays & "WE"
      dayWritten = True
    End If

    If (d And 16) <> 0 Then
      If (dayWritten = True) Then
        sdays = sdays & ","
      End If
      sdays = sdays & "TH"
      dayWritten = True
    End If

    If (d And 32) <> 0 Then
      If (dayWritten = True) Then
        sdays = sdays & ","
      End If
      sdays = sdays & "FR"
      dayWritten = True
    End If

    If (d And 64) <> 0 Then
      If (dayWritten = True) Then
        sdays = sdays & ","
      End If
      ' Saturday is the last day checked, so dayWritten is not updated after it.
      sdays = sdays & "SA"
    End If

    Return sdays
  End Function

  ''' <summary>
  ''' Maps a week number to the days of the month it covers: 3 gives "15,16,17,18,19,20,21", 5 gives
  ''' "29,30,31", and anything outside 1 to 5 gives "0".
  ''' </summary>
  Public Function GetMonthDays(ByVal weekOfMonth As Integer) As String
    Select Case weekOfMonth
      Case 1
        GetMonthDays = "1,2,3,4,5,6,7"
      Case 2
        GetMonthDays = "8,9,10,11,12,13,14"
      Case 3
        GetMonthDays = "15,16,17,18,19,20,21"
      Case 4
        GetMonthDays = "22,23,24,25,26,27,28"
      Case 5
        GetMonthDays = "29,30,31"
      Case Else
        GetMonthDays = "0"
    End Select
    Return GetMonthDays
  End Function

  ''' <summary>
  ''' Pads to two digits: 7 gives "07", and 12 stays "12".
  ''' </summary>
  Public Function ToDig(ByVal value As Integer) As String
    If value <= 9 Then
      Return "0" + CStr(value)
    Else
      Return value.ToString()
    End If
  End Function


  Public Function NoSpac(ByVal value As String) As String
    Dim result As String = ""
    ' Only the space character is removed; tabs and other whitespace stay.
    For Each tmpchar As Char In value.ToCharArray
      If tmpchar <> " "c Then
        result = result + tmpchar
      End If
    Next
    Return result
  End Function

  ''' <summary>
  ''' Puts a backslash before each character that MECARD reserves, so that, for example,
  ''' "1 Main St; Town" stays one ADR value as "1 Main St\; Town".
  ''' </summary>
  Private Function MeCardEscape(ByVal value As String) As String
    ' Backslashes are doubled first so that the backslashes added before semicolons, commas and
    ' colons are not doubled again; "a\b" becomes "a\\b".
    Return Replace(Replace(Replace(Replace(value, "\", "\\"), ";", "\;"), ",", "\,"), ":", "\:")
  End Function

  Public Function ToDateStamp(ByVal d As DateTime) As String

    ' Gives the year as is, then month, day, hour and minute padded by ToDig, seconds fixed at 00
    ' and a trailing Z; month 3, day 7 at 9:05 gives the tail "0307090500Z". The value is not
    ' converted to UTC first.
    Return CStr(d.Year) + ToDig(d.Month) + ToDig(d.Day) + ToDig(d.Hour) + ToDig(d.Minute) + "00" + "Z"

  End Function

End Class
