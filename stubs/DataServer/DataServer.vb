' Stand-in for the JSSheet data and sign-in server.
' Serves the files of one folder over HTTP with Basic authentication.

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

Public Module DataServer

    Public Function Start(port As Integer, folder As String, user As String, password As String) As HttpListener
        Dim fullFolder As String = Path.GetFullPath(folder)
        Dim expected As String = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(user & ":" & password))

        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()

        Dim worker As New Thread(Sub() Listen(listener, fullFolder, expected))
        worker.IsBackground = True
        worker.Start()

        Return listener
    End Function

    Private Sub Listen(listener As HttpListener, folder As String, expected As String)
        Do While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception
                Exit Do
            End Try
            ThreadPool.QueueUserWorkItem(Sub(state) Handle(context, folder, expected))
        Loop
    End Sub

    Private Sub Handle(context As HttpListenerContext, folder As String, expected As String)
        Dim response As HttpListenerResponse = context.Response
        Try
            Dim auth As String = context.Request.Headers("Authorization")
            If auth <> expected Then
                response.AddHeader("WWW-Authenticate", "Basic realm=""JSSheet""")
                Reply(response, 401, "Unauthorized")
                Return
            End If

            If context.Request.HttpMethod <> "GET" Then
                Reply(response, 405, "Method Not Allowed")
                Return
            End If

            Dim name As String = Uri.UnescapeDataString(context.Request.Url.AbsolutePath.TrimStart("/"c))
            If name = "" OrElse name.Contains("/") OrElse name.Contains("\") OrElse name.Contains("..") _
                    OrElse name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
                Reply(response, 404, "Not Found")
                Return
            End If

            Dim fileName As String = Path.Combine(folder, name)
            If Not File.Exists(fileName) Then
                Reply(response, 404, "Not Found")
                Return
            End If

            Dim data() As Byte = File.ReadAllBytes(fileName)
            response.StatusCode = 200
            If name.EndsWith(".csv", StringComparison.OrdinalIgnoreCase) Then
                response.ContentType = "text/csv"
            Else
                response.ContentType = "application/octet-stream"
            End If
            response.ContentLength64 = data.Length
            response.OutputStream.Write(data, 0, data.Length)
            response.OutputStream.Close()
        Catch ex As Exception
            Try
                response.Abort()
            Catch
            End Try
        End Try
    End Sub

    Private Sub Reply(response As HttpListenerResponse, status As Integer, text As String)
        Dim data() As Byte = Encoding.UTF8.GetBytes(text)
        response.StatusCode = status
        response.ContentType = "text/plain"
        response.ContentLength64 = data.Length
        response.OutputStream.Write(data, 0, data.Length)
        response.OutputStream.Close()
    End Sub

    Sub Main(args As String())
        Dim port As Integer
        If args.Length <> 4 OrElse Not Integer.TryParse(args(0), port) Then
            Console.WriteLine("Usage: DataServer.exe <port> <folder> <user> <password>")
            Environment.Exit(1)
        End If

        Start(port, args(1), args(2), args(3))
        Console.WriteLine("Serving " & args(1) & " on http://127.0.0.1:" & port & "/")
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
