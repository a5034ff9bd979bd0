Public Class FormQRCode

    ''' <summary>
    ''' Downloads the image at url through .NET's web client, so the machine's proxy setting
    ''' applies, and shows a copy of it in pictureBox, so that the picture doesn't depend on the
    ''' stream it was read from.
    ''' </summary>
    Public Sub LoadWebImageToPictureBox(ByVal pictureBox As PictureBox, ByVal url As String)
        Using client As New System.Net.WebClient, stream As New IO.MemoryStream(client.DownloadData(url)),
              downloaded As Image = Image.FromStream(stream)
            pictureBox.Image = New Bitmap(downloaded)
        End Using
    End Sub

End Class
