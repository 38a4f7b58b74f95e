Namespace Form.Support

    ''' <summary>
    ''' Technical support dialog. It shows the same title, version and release as the
    ''' About dialog, under its own caption.
    ''' </summary>
    Public Class SupportForm
        Inherits Form.About.AboutForm

        Public Sub New()
            MyBase.New()
            Me.Name = "SupportForm"
            Me.Text = "JSSheet Technical Support"
        End Sub

    End Class

End Namespace
