''' <summary>
''' On load, fills Label1 with a fixed name, the assembly's version and a one-line description.
''' </summary>
Public Class FormInfo

    Private Sub FormInfo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Label1.Text = "QRCoder2010 " + GetType(FormInfo).Assembly.GetName().Version.ToString() + vbCrLf + vbCrLf + _
            "Shows the open task, contact or appointment as a QR Code, ready for a phone to scan."
    End Sub

End Class
