Public Class FormQRCode

    ''' <summary>
    ''' Downloads the image at url through .NET's web client, so the machine's proxy setting
    ''' applies, and shows it in pictureBox.
    ''' </summary>
    Public Sub LoadWebImageToPictureBox(ByVal pictureBox As PictureBox, ByVal url As String)
        Using client As New System.Net.WebClient
            pictureBox.Image = Image.FromStream(New IO.MemoryStream(client.DownloadData(url)))
        End Using
    End Sub

End Class
