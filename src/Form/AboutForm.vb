Namespace Form.About

    ''' <summary>
    ''' Shows the application title, version and release with an OK button.
    ''' </summary>
    ''' <remarks>The caller sets the three properties before ShowDialog; the labels are
    ''' filled when the form loads.</remarks>
    Public Class AboutForm
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' The labels get their text only in AboutForm_Load. buttonOK is both AcceptButton and
        ''' CancelButton, so Enter and Esc close the dialog with OK.
        ''' </summary>
        Friend WithEvents labelTitle As System.Windows.Forms.Label
        Friend WithEvents labelVersion As System.Windows.Forms.Label
        Friend WithEvents labelRelease As System.Windows.Forms.Label
        Friend WithEvents buttonOK As System.Windows.Forms.Button

        ''' <summary>
        ''' These are read once when the form loads; setting them later leaves the labels as they
        ''' were.
        ''' </summary>
        Public Property ApplicationTitle As String
        Public Property ApplicationVersion As String
        Public Property ApplicationRelease As String

        Public Sub New()
            InitializeComponent()
        End Sub

        Private Sub InitializeComponent()
            Me.labelTitle = New System.Windows.Forms.Label()
            Me.labelVersion = New System.Windows.Forms.Label()
            Me.labelRelease = New System.Windows.Forms.Label()
            Me.buttonOK = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'labelTitle
            '
            Me.labelTitle.AutoSize = True
            Me.labelTitle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
            Me.labelTitle.Location = New System.Drawing.Point(16, 16)
            Me.labelTitle.Name = "labelTitle"
            '
            'labelVersion
            '
            Me.labelVersion.AutoSize = True
            Me.labelVersion.Location = New System.Drawing.Point(16, 42)
            Me.labelVersion.Name = "labelVersion"
            '
            'labelRelease
            '
            Me.labelRelease.AutoSize = True
            Me.labelRelease.Location = New System.Drawing.Point(16, 64)
            Me.labelRelease.Name = "labelRelease"
            '
            'buttonOK
            '
            Me.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.buttonOK.Location = New System.Drawing.Point(217, 98)
            Me.buttonOK.Name = "buttonOK"
            Me.buttonOK.Size = New System.Drawing.Size(75, 23)
            Me.buttonOK.TabIndex = 0
            Me.buttonOK.Text = "OK"
            Me.buttonOK.UseVisualStyleBackColor = True
            '
            'AboutForm
            '
            Me.AcceptButton = Me.buttonOK
            Me.CancelButton = Me.buttonOK
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0F, 13.0F)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(308, 136)
            Me.Controls.Add(Me.labelTitle)
            Me.Controls.Add(Me.labelVersion)
            Me.Controls.Add(Me.labelRelease)
            Me.Controls.Add(Me.buttonOK)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowIcon = False
            Me.ShowInTaskbar = False
            Me.Name = "AboutForm"
            Me.Text = "About JSSheet"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Private Sub AboutForm_Load(sender As Object, e As EventArgs) Handles Me.Load
            labelTitle.Text = ApplicationTitle
            ' Only the version gets a prefix; the title and release are shown as given.
            labelVersion.Text = "Version " & ApplicationVersion
            labelRelease.Text = ApplicationRelease
        End Sub

    End Class

End Namespace
