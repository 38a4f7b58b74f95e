Imports AddinExpress.MSO
#Region "Imports statements"
#End Region

Module ApplicationDefine
    Public SaveLoginCredentialsSetting As Boolean = True
    ''' <summary>
    ''' Windows message ID used to receive button pushed message 
    ''' </summary>  
    Public Const WM_USER As Int32 = &H400
    ''' <summary>
    ''' 1024 + 1001 = 2025 (&amp;H7E9); sender and receiver must use equal values, and the three
    ''' messages must differ.
    ''' </summary>
    Public Const RIBBON_OFF_MESSAGE As Int32 = WM_USER + 1001      ' WM_USER + 1001
    Public Const RIBBON_ON_MESSAGE As Int32 = WM_USER + 1002      ' WM_USER + 1002
    Public Const WAIT_MESSAGE As Int32 = WM_USER + 1003
    Public JSSheetIsRunning As Boolean = False
End Module
