Namespace Form.Login

    ''' <summary>
    ''' Asks for the user name, password and server address, and downloads the indicator and
    ''' price-map files of a set from the server with them.
    ''' </summary>
    ''' <remarks>
    ''' The caller sets the file names and the temp location before ShowDialog and reads
    ''' DownloadTmpIndicatorFilename, DownloadTmpPriceMapFilename, InvalidSetID and
    ''' QuitButtonPressed afterwards. The form closes with DialogResult OK only after both files
    ''' were downloaded; on a failed download it shows a message and stays open.
    ''' </remarks>
    Public Class LoginForm
        Inherits System.Windows.Forms.Form

        ' Set used when the server does not have the requested set.
        Private Const DefaultSetID As String = "00000010"

        ''' <summary>
        ''' The text boxes hold the state of Username, Password and ServerAddress, which read and
        ''' write them directly, so the entries stay in place across failed tries.
        ''' </summary>
        Friend WithEvents labelUsername As System.Windows.Forms.Label
        Friend WithEvents labelPassword As System.Windows.Forms.Label
        Friend WithEvents labelServerAddress As System.Windows.Forms.Label
        Friend WithEvents textBoxUsername As System.Windows.Forms.TextBox
        Friend WithEvents textBoxPassword As System.Windows.Forms.TextBox
        Friend WithEvents textBoxServerAddress As System.Windows.Forms.TextBox
        Friend WithEvents buttonOK As System.Windows.Forms.Button
        Friend WithEvents buttonCancel As System.Windows.Forms.Button

        Private ReadOnly _applicationName As GlobalDefine.ApplicationName

        ''' <summary>
        ''' These are server paths of the requested set, appended to ServerAddress. They are read
        ''' only through the copies buttonOK_Click makes.
        ''' </summary>
        Public Property IndicatorFilename As String
        Public Property PriceMapFilename As String
        Public Property DownloadTmpDirectory As String
        ''' <summary>
        ''' These are names of files inside DownloadTmpDirectory. After a successful OK they hold
        ''' the names actually written, which are the default set's names when the requested set was
        ''' missing.
        ''' </summary>
        Public Property DownloadTmpIndicatorFilename As String
        Public Property DownloadTmpPriceMapFilename As String
        Public Property ReloadFlag As Boolean
        ''' <summary>
        ''' Only LoginForm_FormClosing sets this, and nothing here resets it, so a form reused after
        ''' a cancel keeps True.
        ''' </summary>
        Public Property QuitButtonPressed As Boolean
        ''' <summary>
        ''' True after an OK on which the indicator download answered 404 and the default set was
        ''' fetched instead.
        ''' </summary>
        Public Property InvalidSetID As Boolean

        Public Sub New(applicationName As GlobalDefine.ApplicationName)
            InitializeComponent()
            _applicationName = applicationName
        End Sub

        Public Property Username As String
            Get
                Return textBoxUsername.Text
            End Get
            Set(value As String)
                textBoxUsername.Text = value
            End Set
        End Property

        Public Property Password As String
            Get
                Return textBoxPassword.Text
            End Get
            Set(value As String)
                textBoxPassword.Text = value
            End Set
        End Property

        Public Property ServerAddress As String
            Get
                Return textBoxServerAddress.Text
            End Get
            Set(value As String)
                textBoxServerAddress.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Only Cancel is switched; OK stays usable.
        ''' </summary>
        Public Sub DisableButtons()
            buttonCancel.Enabled = False
        End Sub

        Public Sub EnableButtons()
            buttonCancel.Enabled = True
        End Sub

        Private Sub InitializeComponent()
            Me.labelUsername = New System.Windows.Forms.Label()
            Me.labelPassword = New System.Windows.Forms.Label()
            Me.labelServerAddress = New System.Windows.Forms.Label()
            Me.textBoxUsername = New System.Windows.Forms.TextBox()
            Me.textBoxPassword = New System.Windows.Forms.TextBox()
            Me.textBoxServerAddress = New System.Windows.Forms.TextBox()
            Me.buttonOK = New System.Windows.Forms.Button()
            Me.buttonCancel = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'labelUsername
            '
            Me.labelUsername.AutoSize = True
            Me.labelUsername.Location = New System.Drawing.Point(12, 17)
            Me.labelUsername.Name = "labelUsername"
            Me.labelUsername.Text = "User name:"
            '
            'textBoxUsername
            '
            Me.textBoxUsername.Location = New System.Drawing.Point(104, 14)
            Me.textBoxUsername.Name = "textBoxUsername"
            Me.textBoxUsername.Size = New System.Drawing.Size(200, 20)
            Me.textBoxUsername.TabIndex = 0
            '
            'labelPassword
            '
            Me.labelPassword.AutoSize = True
            Me.labelPassword.Location = New System.Drawing.Point(12, 43)
            Me.labelPassword.Name = "labelPassword"
            Me.labelPassword.Text = "Password:"
            '
            'textBoxPassword
            '
            Me.textBoxPassword.Location = New System.Drawing.Point(104, 40)
            Me.textBoxPassword.Name = "textBoxPassword"
            Me.textBoxPassword.Size = New System.Drawing.Size(200, 20)
            Me.textBoxPassword.TabIndex = 1
            Me.textBoxPassword.UseSystemPasswordChar = True
            '
            'labelServerAddress
            '
            Me.labelServerAddress.AutoSize = True
            Me.labelServerAddress.Location = New System.Drawing.Point(12, 69)
            Me.labelServerAddress.Name = "labelServerAddress"
            Me.labelServerAddress.Text = "Server address:"
            '
            'textBoxServerAddress
            '
            Me.textBoxServerAddress.Location = New System.Drawing.Point(104, 66)
            Me.textBoxServerAddress.Name = "textBoxServerAddress"
            Me.textBoxServerAddress.Size = New System.Drawing.Size(200, 20)
            Me.textBoxServerAddress.TabIndex = 2
            '
            'buttonOK
            '
            Me.buttonOK.Location = New System.Drawing.Point(148, 100)
            Me.buttonOK.Name = "buttonOK"
            Me.buttonOK.Size = New System.Drawing.Size(75, 23)
            Me.buttonOK.TabIndex = 3
            Me.buttonOK.Text = "OK"
            Me.buttonOK.UseVisualStyleBackColor = True
            '
            'buttonCancel
            '
            Me.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.buttonCancel.Location = New System.Drawing.Point(229, 100)
            Me.buttonCancel.Name = "buttonCancel"
            Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
            Me.buttonCancel.TabIndex = 4
            Me.buttonCancel.Text = "Cancel"
            Me.buttonCancel.UseVisualStyleBackColor = True
            '
            'LoginForm
            '
            Me.AcceptButton = Me.buttonOK
            Me.CancelButton = Me.buttonCancel
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0F, 13.0F)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(318, 137)
            Me.Controls.Add(Me.labelUsername)
            Me.Controls.Add(Me.textBoxUsername)
            Me.Controls.Add(Me.labelPassword)
            Me.Controls.Add(Me.textBoxPassword)
            Me.Controls.Add(Me.labelServerAddress)
            Me.Controls.Add(Me.textBoxServerAddress)
            Me.Controls.Add(Me.buttonOK)
            Me.Controls.Add(Me.buttonCancel)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowIcon = False
            Me.ShowInTaskbar = False
            Me.Name = "LoginForm"
            Me.Text = "JSSheet Login"
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Private Sub buttonOK_Click(sender As Object, e As EventArgs) Handles buttonOK.Click
            ' Work on local copies, so the properties change only after a complete download
            ' and a second try after a failure starts from the requested set again.
            Dim serverIndicatorFilename As String = IndicatorFilename
            Dim serverPriceMapFilename As String = PriceMapFilename
            Dim tmpIndicatorFilename As String = DownloadTmpIndicatorFilename
            Dim tmpPriceMapFilename As String = DownloadTmpPriceMapFilename
            Dim invalidSet As Boolean = False

            ' The wait cursor is reset on every exit: in each Catch before its message box, and
            ' after the Try on success.
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            Try
                ' WebClient.DownloadFile does not create folders, so the folder must exist first;
                ' an existing folder is left as it is.
                System.IO.Directory.CreateDirectory(DownloadTmpDirectory)
                Try
                    ' Only a 404 on the indicator triggers the fallback; a 404 on the price map
                    ' reaches the general Catch below.
                    DownloadFile(serverIndicatorFilename, tmpIndicatorFilename)
                Catch ex As System.Net.WebException When GetStatusCode(ex) = 404
                    ' The server does not have this set: download the default set instead.
                    CloseResponse(ex)
                    invalidSet = True
                    ' All four names switch to the default set, so the price map below is fetched
                    ' for the same set as the indicator.
                    serverIndicatorFilename = Library.Utilities.Utilities.CreateServerFilename(DefaultSetID, "indicator")
                    serverPriceMapFilename = Library.Utilities.Utilities.CreateServerFilename(DefaultSetID, "pmap")
                    tmpIndicatorFilename = Library.Utilities.Utilities.CreateTmpFilename(DefaultSetID, GlobalDefine.ProfileID, "indicator")
                    tmpPriceMapFilename = Library.Utilities.Utilities.CreateTmpFilename(DefaultSetID, GlobalDefine.ProfileID, "pmap")
                    ' The inner filter does not catch a failure here again; it goes to the outer
                    ' Catch clauses like any other error.
                    DownloadFile(serverIndicatorFilename, tmpIndicatorFilename)
                End Try
                DownloadFile(serverPriceMapFilename, tmpPriceMapFilename)
            Catch ex As System.Net.WebException When GetStatusCode(ex) = 401
                CloseResponse(ex)
                Me.Cursor = System.Windows.Forms.Cursors.Default
                MessageBox.Show("Login failed: the user name or password is not valid.", "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
                textBoxPassword.Focus()
                textBoxPassword.SelectAll()
                Return
            Catch ex As Exception
                ' This covers IO errors and WebExceptions without an HTTP status, whose
                ' GetStatusCode of 0 matches neither filter above.
                If TypeOf ex Is System.Net.WebException Then CloseResponse(DirectCast(ex, System.Net.WebException))
                Me.Cursor = System.Windows.Forms.Cursors.Default
                MessageBox.Show("Could not download the data: " & ex.Message, "JSSheet", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
            Me.Cursor = System.Windows.Forms.Cursors.Default

            ' The public properties change only here, after both downloads have succeeded.
            DownloadTmpIndicatorFilename = tmpIndicatorFilename
            DownloadTmpPriceMapFilename = tmpPriceMapFilename
            InvalidSetID = invalidSet
            ' DialogResult is set to OK before Close, so LoginForm_FormClosing leaves
            ' QuitButtonPressed unset.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End Sub

        Private Sub LoginForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            ' Cancel, Esc and the close box all end up here without DialogResult OK.
            If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
                QuitButtonPressed = True
            End If
        End Sub

        ' Downloads <ServerAddress>/<serverFilename> to DownloadTmpDirectory\<tmpFilename>,
        ' sending the user name and password as Basic authentication.
        Private Sub DownloadFile(serverFilename As String, tmpFilename As String)
            ' Basic credentials are "user:password" encoded as UTF-8 and then Base64; a user "a"
            ' with password "b" gives "YTpi".
            Dim credentials As String = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Username & ":" & Password))
            Using client As New System.Net.WebClient()
                client.Headers(System.Net.HttpRequestHeader.Authorization) = "Basic " & credentials
                ' Trailing slashes of ServerAddress are dropped before one slash is added, so an
                ' address with or without a final slash gives the same URL.
                client.DownloadFile(ServerAddress.TrimEnd("/"c) & "/" & serverFilename, System.IO.Path.Combine(DownloadTmpDirectory, tmpFilename))
            End Using
        End Sub

        ' HTTP status code of a failed request, or 0 when the server gave no HTTP answer.
        Private Shared Function GetStatusCode(ex As System.Net.WebException) As Integer
            ' A missing or non-HTTP response gives 0, which neither the 401 nor the 404 filter
            ' accepts.
            Dim response As System.Net.HttpWebResponse = TryCast(ex.Response, System.Net.HttpWebResponse)
            If response Is Nothing Then Return 0
            Return CInt(response.StatusCode)
        End Function

        ' Frees the connection held by the error response of a failed request.
        Private Shared Sub CloseResponse(ex As System.Net.WebException)
            ' Each Catch that gets a WebException calls this before showing its message or
            ' starting the fallback download.
            If ex.Response IsNot Nothing Then ex.Response.Close()
        End Sub

    End Class

End Namespace
