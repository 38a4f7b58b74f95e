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
                Reply(response, 401, Encoding.UTF8.GetBytes("Unauthorized"))
                Return
            End If

            Dim name As String = Uri.UnescapeDataString(context.Request.Url.AbsolutePath.TrimStart("/"c))
            ' A plain file name of the folder only.
            Dim fileName As String = Path.Combine(folder, Path.GetFileName(name))
            If Path.GetFileName(name) <> name OrElse Not File.Exists(fileName) Then
                Reply(response, 404, Encoding.UTF8.GetBytes("Not Found"))
                Return
            End If

            Reply(response, 200, File.ReadAllBytes(fileName))
        Catch ex As Exception
            Try
                response.Abort()
            Catch
            End Try
        End Try
    End Sub

    Private Sub Reply(response As HttpListenerResponse, status As Integer, data() As Byte)
        response.StatusCode = status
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
