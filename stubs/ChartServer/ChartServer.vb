' Stand-in for the chart web service (http://chart.apis.google.com/chart), which can't be reached
' here. It listens on 127.0.0.1 only and answers GET /chart?cht=qr&chs=WxH&choe=UTF-8&chl=TEXT with
' a PNG of a QR code of TEXT, drawn by ZXing.Net. It takes the absolute URL that a client sends to a
' proxy too, so a client whose http_proxy points here reaches it with its URL unchanged.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Web
Imports ZXing
Imports ZXing.QrCode

Public Module ChartServer
    Sub Main(args As String())
        Console.WriteLine("Chart service stand-in on 127.0.0.1:" & Start(CInt(args(0))))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Serves on the loopback port given (0: a free one) and returns the port.
    ''' </summary>
    Public Function Start(port As Integer) As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Dim serving As New Thread(Sub()
                                      Do
                                          Using client = listener.AcceptTcpClient()
                                              Answer(client.GetStream())
                                          End Using
                                      Loop
                                  End Sub) With {.IsBackground = True}
        serving.Start()
        Return CType(listener.LocalEndpoint, IPEndPoint).Port
    End Function

    Private Sub Answer(stream As NetworkStream)
        Dim reader As New StreamReader(stream, Encoding.ASCII)
        ' "GET /chart?... HTTP/1.1", or the absolute URL in place of the path.
        Dim target = New Uri(New Uri("http://127.0.0.1/"), reader.ReadLine().Split(" "c)(1))
        Do While reader.ReadLine() <> ""
        Loop
        Dim query = HttpUtility.ParseQueryString(target.Query, Encoding.UTF8)
        Dim status = "200 OK", type = "image/png", body As Byte()
        Try
            If target.AbsolutePath <> "/chart" OrElse query("cht") <> "qr" Then Throw New ArgumentException("Only cht=qr charts are drawn.")
            Dim size = query("chs").Split("x"c)
            Dim writer As New BarcodeWriter With {.Format = BarcodeFormat.QR_CODE,
                .Options = New QrCodeEncodingOptions With {.Width = CInt(size(0)), .Height = CInt(size(1)), .CharacterSet = If(query("choe"), "UTF-8")}}
            Using image = writer.Write(query("chl")), png As New MemoryStream
                image.Save(png, ImageFormat.Png)
                body = png.ToArray()
            End Using
        Catch ex As Exception
            status = "400 Bad Request" : type = "text/plain" : body = Encoding.UTF8.GetBytes(ex.Message)
        End Try
        Dim head = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: " & type & vbCrLf &
            "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(body, 0, body.Length)
    End Sub
End Module
