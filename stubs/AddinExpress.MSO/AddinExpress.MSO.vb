' Stand-in for Add-in Express (AddinExpress.MSO), which cannot be had here. Only the types and
' members that JSSheet uses, properties as plain state; the host side (Connect, Disconnect,
' PerformClick, TypeText, Press, Post) plays Excel's part for the example and the tests.
Imports Microsoft.Win32

Namespace AddinExpress.MSO

    Public Enum ADXOfficeHostApp
        ohaExcel = 1
    End Enum

    Public Enum ADXRibbons
        msrExcelWorkbook = 1
    End Enum

    Public Enum ADXRibbonXControlSize
        Regular = 0
        Large = 1
    End Enum

    Public Interface IRibbonControl
    End Interface

    Public Class ADXSendMessageEventArgs
        Inherits EventArgs
        Public ReadOnly Property Message As Integer
        Public Sub New(message As Integer)
            Me.Message = message
        End Sub
    End Class

    Public Class ADXAddinModule
        Inherits Component

        Private Shared _current As ADXAddinModule
        Private _pump As Control

        Public Event AddinInitialize As EventHandler
        Public Event AddinStartupComplete As EventHandler
        Public Event AddinBeginShutdown As EventHandler
        Public Event OnSendMessage(sender As Object, e As ADXSendMessageEventArgs)

        Public Property HostApplication As Object
        Public Property AddinName As String
        Public Property SupportedApps As ADXOfficeHostApp
        Public Property HandleShortcuts As Boolean

        Public Shared ReadOnly Property CurrentInstance As ADXAddinModule
            Get
                Return _current
            End Get
        End Property

        Public Overridable Function GetContainer() As IContainer
            Return Nothing
        End Function

        ''' <summary>
        ''' The body is empty in this stub. In Add-in Express this call removes the command bar
        ''' controls the add-in created in the host.
        ''' </summary>
        Public Overridable Sub UninstallControls()
        End Sub

        ''' <summary>
        ''' The event is raised at once, on the caller's thread, before SendMessage returns. Add-in
        ''' Express instead posts the message to a hidden window, and OnSendMessage fires later from
        ''' the message loop.
        ''' </summary>
        Public Sub SendMessage(message As Integer)
            RaiseEvent OnSendMessage(Me, New ADXSendMessageEventArgs(message))
        End Sub

        Private Shared Function AddinKey(t As Type) As String
            Dim progId = CType(Attribute.GetCustomAttribute(t, GetType(Runtime.InteropServices.ProgIdAttribute)), Runtime.InteropServices.ProgIdAttribute)
            Return "Software\Microsoft\Office\Excel\Addins\" & If(progId Is Nothing, t.FullName, progId.Value)
        End Function

        ''' <summary>
        ''' This stub writes only the Office add-in key under HKCU, with FriendlyName and
        ''' LoadBehavior 3. It does no COM registration of the type, which Add-in Express's
        ''' registration also performs.
        ''' </summary>
        Public Shared Sub ADXRegister(t As Type)
            Using module1 = CType(Activator.CreateInstance(t), ADXAddinModule), key = Registry.CurrentUser.CreateSubKey(AddinKey(t))
                key.SetValue("FriendlyName", module1.AddinName)
                key.SetValue("LoadBehavior", 3, RegistryValueKind.DWord)
            End Using
        End Sub

        Public Shared Sub ADXUnregister(t As Type)
            Registry.CurrentUser.DeleteSubKeyTree(AddinKey(t), False)
        End Sub

        ' Host side: what Excel does when it loads and unloads the add-in.
        Public Sub Connect(host As Object)
            HostApplication = host
            _current = Me
            _pump = New Control()
            _pump.CreateControl()
            RaiseEvent AddinInitialize(Me, EventArgs.Empty)
            RaiseEvent AddinStartupComplete(Me, EventArgs.Empty)
        End Sub

        Public Sub Disconnect()
            RaiseEvent AddinBeginShutdown(Me, EventArgs.Empty)
            _pump.Dispose()
            _current = Nothing
        End Sub

        ' Host side: input that the message loop delivers at the add-in's next DoEvents.
        Public Sub Post(input As Action)
            _pump.BeginInvoke(input)
        End Sub

        ' Host side: the ribbon controls and shortcuts the add-in created.
        Public Function Controls() As List(Of Component)
            Return GetContainer().Components.OfType(Of Component)().ToList()
        End Function
    End Class

    Public Class ADXRibbonControl
        Inherits Component
        Implements IRibbonControl

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property Caption As String
        Public Property Id As String
        Public Property Ribbons As ADXRibbons
        Public Property ScreenTip As String
        Public Property SuperTip As String
        Public Property Image As Integer = -1
        Public Property ImageList As ImageList
        Public Property ImageTransparentColor As Drawing.Color
        Public Property Size As ADXRibbonXControlSize
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
        Public ReadOnly Property Controls As New List(Of ADXRibbonControl)
    End Class

    Public Class ADXRibbonTab
        Inherits ADXRibbonControl
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ADXRibbonGroup
        Inherits ADXRibbonControl
        Public Property AutoScale As Boolean
        Public Property CenterVertically As Boolean
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ADXRibbonMenu
        Inherits ADXRibbonControl
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ADXRibbonButton
        Inherits ADXRibbonControl
        Public Event OnClick(sender As Object, control As IRibbonControl, pressed As Boolean)
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub

        ' Host side: a click, which the ribbon refuses while the button is disabled.
        Public Function PerformClick() As Boolean
            If Not Enabled Then Return False
            RaiseEvent OnClick(Me, Me, False)
            Return True
        End Function
    End Class

    Public Class ADXRibbonEditBox
        Inherits ADXRibbonControl
        Public Property Text As String = ""
        Public Event OnChange(sender As Object, control As IRibbonControl, text As String)
        Public Sub New(container As IContainer)
            MyBase.New(container)
        End Sub

        ' Host side: the user types text into the box and leaves it.
        Public Function TypeText(value As String) As Boolean
            If Not Enabled Then Return False
            Text = value
            RaiseEvent OnChange(Me, Me, value)
            Return True
        End Function
    End Class

    Public Class ADXKeyboardShortcut
        Inherits Component
        Public Property ShortcutText As String
        Public Property SupportedApps As ADXOfficeHostApp
        Public Event Action(sender As Object)
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        ' Host side: the user presses the shortcut.
        Public Sub Press()
            RaiseEvent Action(Me)
        End Sub
    End Class

End Namespace
