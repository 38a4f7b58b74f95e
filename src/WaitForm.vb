''' <summary>
''' Small modeless window that tells the user JSSheet is busy. It has no buttons; the caller
''' shows it with Show() and closes it with Close().
''' </summary>
Public Class WaitForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents labelMessage As System.Windows.Forms.Label

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.labelMessage = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'labelMessage
        '
        Me.labelMessage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.labelMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelMessage.Name = "labelMessage"
        Me.labelMessage.Text = "JSSheet running..."
        Me.labelMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'WaitForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0F, 13.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(200, 60)
        Me.Controls.Add(Me.labelMessage)
        Me.ControlBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.Name = "WaitForm"
        Me.Text = "JSSheet"
        Me.ResumeLayout(False)
    End Sub

End Class
