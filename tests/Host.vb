' Test helper: runs the example host (Excel's part) on its own STA thread, in a work folder that
' holds a sample set as local data, and answers the dialogs the add-in opens.
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports SELVEREN.Form.Login

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Host
    Public Shared ReadOnly DataFolder As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs", "DataServer", "data"))
    Public ReadOnly WorkFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "JSSheetTest" & Guid.NewGuid().ToString("N"))
    ' What the host reported, and each modal dialog as "caption: text".
    Public ReadOnly Lines As New List(Of String)
    Public ReadOnly Dialogs As New List(Of String)
    ' What the user does in each login form that opens, in turn.
    Public ReadOnly LoginSteps As New Queue(Of Action(Of LoginForm))
    Private _inLogin As Boolean

    ''' <summary>
    ''' Settings start empty; setID names the sample set laid out as local data (Nothing: none).
    ''' </summary>
    Public Sub New(Optional setID As String = "00000010")
        Registry.CurrentUser.DeleteSubKeyTree("Software\JSSheet", False)
        IO.Directory.CreateDirectory(IO.Path.Combine(WorkFolder, "Data"))
        If setID IsNot Nothing Then
            IO.File.Copy(IO.Path.Combine(DataFolder, setID & "_indicator.csv"), IO.Path.Combine(WorkFolder, "Data", "Indicator.csv"))
            IO.File.Copy(IO.Path.Combine(DataFolder, setID & "_pmap.csv"), IO.Path.Combine(WorkFolder, "Data", "Pmap.csv"))
        End If
        Environment.CurrentDirectory = WorkFolder
    End Sub

    ''' <summary>
    ''' Starts the data server stand-in on a free local port, serving the sample sets to user
    ''' "trader" with password "secret", and points the ServerAddress setting at it.
    ''' </summary>
    Public Function StartServer() As Net.HttpListener
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        SELVEREN.Library.Registry.ApplicationSetting.Save(SELVEREN.Library.Registry.ApplicationSetting.RegistryPath.ToolSetRegistry, SELVEREN.Library.Registry.ApplicationSetting.RegistryValue.ServerAddress, "http://127.0.0.1:" & port)
        Return DataServer.Start(port, DataFolder, "trader", "secret")
    End Function

    Public Function Run(ParamArray actions As String()) As _Application
        Dim excelApp As _Application = Nothing
        Dim failure As Exception = Nothing
        Dim thread As New Thread(Sub()
                                     Try
                                         Using timer As New Windows.Forms.Timer With {.Interval = 100}
                                             AddHandler timer.Tick, AddressOf AnswerDialogs
                                             timer.Start()
                                             excelApp = ExcelHost.Run(actions, AddressOf Lines.Add)
                                         End Using
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                 End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Throw New Exception("The host failed", failure)
        Return excelApp
    End Function

    ' Closes the newest modal dialog, or takes the next login step.
    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        Dim dialog As Windows.Forms.Form = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().LastOrDefault(Function(f) f.Modal)
        If dialog Is Nothing Then Return
        If TypeOf dialog Is LoginForm Then
            If _inLogin OrElse LoginSteps.Count = 0 Then Return
            ' Taken from the message loop, not in this tick, so that the timer goes on
            ' answering the dialogs the step opens.
            _inLogin = True
            Dim loginStep As Action(Of LoginForm) = LoginSteps.Dequeue()
            dialog.BeginInvoke(Sub()
                                   loginStep(CType(dialog, LoginForm))
                                   _inLogin = False
                               End Sub)
        Else
            Dim field As FieldInfo = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dialogs.Add(dialog.Text & ": " & If(field Is Nothing, String.Join(" ", dialog.Controls.Cast(Of Control)().Select(Function(c) c.Text)), CStr(field.GetValue(dialog))))
            dialog.Close()
        End If
    End Sub
End Class
