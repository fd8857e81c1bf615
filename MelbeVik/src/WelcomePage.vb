''' <summary>
''' A welcome step of a wizard hosted in a task pane, showing the current database path and model
''' and project counts, and sending the user on to run models, capture models or pick a database.
''' The pane arrives through IRequiresTaskPane initialization and every button handler calls into
''' it, so that call must happen before any click. Each public property stores its value and at once
''' refreshes its labels and button states. Picking a database file opens it if it exists or creates
''' it otherwise. Only on success is the path saved as the last database and the wizard advanced.
''' </summary>
Friend Class WelcomePage
    Implements IWizardStep(Of WelcomePage)
    Implements IRequiresTaskPane

    ''' <summary>
    ''' Set only by IRequiresTaskPane_Initialize; the click handlers use it with no null check, so
    ''' they depend on that call having come first.
    ''' </summary>
    Private mTaskPane As SWTaskPane


    ''' <summary>
    ''' The controller is not kept; nothing in this step uses it.
    ''' </summary>
    Public Sub Initialize(ByVal controller As WizardStepController(Of WelcomePage)) Implements IWizardStep(Of WelcomePage).Initialize

    End Sub

    Public Sub IRequiresTaskPane_Initialize(ByVal taskPane As SWTaskPane) Implements IRequiresTaskPane.Initialize
        mTaskPane = taskPane
    End Sub


    Public ReadOnly Property IsValid As Boolean Implements IWizardStep(Of WelcomePage).IsValid
        Get
            'Always valid
            Return True
        End Get
    End Property

    Private mDatabasePath As String
    Public Property DatabasePath As String
        Get
            Return mDatabasePath
        End Get
        Set(ByVal value As String)
            mDatabasePath = value
            lblDatabaseName.Text = value
            ' A null or empty path hides the panel holding the database name, so with no database
            ' chosen only the other controls show.
            TableLayoutPanel4.Visible = Not String.IsNullOrEmpty(value)
        End Set
    End Property

    Private mNumberofReadyModels As Integer
    Public Property NumberofReadyModels As Integer
        Get
            Return mNumberofReadyModels
        End Get
        Set(ByVal value As Integer)
            mNumberofReadyModels = value
            ' Only exactly 1 uses the singular text; 0, negatives and larger counts go through the
            ' format string, so 3 is formatted into the plural text.
            If value = 1 Then
                lblNumberOfReadyModels.Text = Strings.ctlWelcome_lblNumberOfReadyModels_Text_1_Ready
            Else
                lblNumberOfReadyModels.Text = String.Format(Strings.ctlWelcome_lblNumberOfReadyModels_Text, value)
            End If
            ' A count of 0 or below disables running; any positive count enables it.
            btnRunModels.Enabled = mNumberofReadyModels > 0 'Otherwise disable the button.
        End Set
    End Property

    Private mNumberOfProjects As Integer
    Public Property NumberOfProjects As Integer
        Get
            Return mNumberOfProjects
        End Get
        Set(ByVal value As Integer)
            mNumberOfProjects = value
            ' The button caption depends only on zero versus non-zero, apart from the
            ' singular/plural label below, so a count of 1 gets the with-models caption and the
            ' singular label.
            If mNumberOfProjects = 0 Then
                btnAddEditModels.Text = Strings.ctlWelcome_optAddEditModels_Text_NoModels
            Else
                btnAddEditModels.Text = Strings.ctlWelcome_optAddEditModels_Text_WithModels
            End If
            If value = 1 Then
                lblNumberOfProjects.Text = Strings.ctlWelcome_lblNumberOfProjects_Text_1_Ready
            Else
                lblNumberOfProjects.Text = String.Format(Strings.ctlWelcome_lblNumberOfProjects_Text, value)
            End If
        End Set
    End Property

    Private Sub lnkMoreInformation_LinkClicked(ByVal sender As System.Object, _
                                               ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) _
                                               Handles lnkMoreInformation.LinkClicked
        System.Diagnostics.Process.Start("http://quadefen.example/more")
    End Sub


    Public Sub btnRunModels_Click(sender As Object, e As EventArgs) Handles btnRunModels.Click
        mTaskPane.JustRun()
    End Sub

    Public Sub btnAddEditModels_Click(sender As Object, e As EventArgs) Handles btnAddEditModels.Click
        ' AboutToCapture runs first, then the capture group is reset to its first step, and only
        ' then does the wizard move past this step.
        mTaskPane.AboutToCapture()
        mTaskPane.mCaptureGroup.StepIndex = 0
        mTaskPane.Wizard.MoveNext()
    End Sub

    Public Sub btnCreateModify_Click(sender As Object, e As EventArgs) Handles btnCreateModify.Click
        ' A cancelled dialog leaves everything unchanged.
        If ofdOpendatabase.ShowDialog() = DialogResult.OK Then
            Dim DatabaseFileName = ofdOpendatabase.FileName
            'Now we need to create the database if needed
            Dim DatabaseCreatedOrOpened = False
            ' An existing file is opened and a missing one is created; both branches handle
            ' exceptions the same way and report through the same flag.
            If System.IO.File.Exists(DatabaseFileName) Then
                Try
                    mTaskPane.Engine.OpenGroup(DatabaseFileName)
                    DatabaseCreatedOrOpened = True
                Catch ex As UnauthorizedAccessException
                    ' The message is formatted with the folder holding the file, not the file name
                    ' itself.
                    GlobalizationHelper.Show(String.Format(Strings.XpressEngine_System_UnauthorizedAccessException, System.IO.Path.GetDirectoryName(DatabaseFileName)), "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Catch ex As DatabaseVersionException
                    GlobalizationHelper.Show(Strings.XpressEngine_DatabaseVersionException, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Catch ex As DatabaseValidationException
                    GlobalizationHelper.Show(Strings.XpressEngine_DatabaseValidationException, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Catch ex As DatabaseException
                    ' The inner exception's message, when present, is appended in parentheses to
                    ' the generic database message.
                    If Not ex.InnerException Is Nothing Then
                        GlobalizationHelper.Show(String.Concat(Strings.XpressEngine_DatabaseException, " (", ex.InnerException.Message, ")"), "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        GlobalizationHelper.Show(Strings.XpressEngine_DatabaseException, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Catch ex As Exception
                    ' Any other exception is shown as its full ToString text rather than escaping
                    ' the click handler.
                    GlobalizationHelper.Show(ex.ToString(), "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            Else
                'Create the database
                Try
                    mTaskPane.Engine.CreateGroup(DatabaseFileName)
                    DatabaseCreatedOrOpened = True
                Catch ex As UnauthorizedAccessException
                    GlobalizationHelper.Show(String.Format(Strings.XpressEngine_System_UnauthorizedAccessException, System.IO.Path.GetDirectoryName(DatabaseFileName)), "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Catch ex As DatabaseVersionException
                    GlobalizationHelper.Show(Strings.XpressEngine_DatabaseVersionException, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Catch ex As DatabaseValidationException
                    GlobalizationHelper.Show(Strings.XpressEngine_DatabaseValidationException, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Catch ex As DatabaseException
                    If Not ex.InnerException Is Nothing Then
                        GlobalizationHelper.Show(String.Concat(Strings.XpressEngine_DatabaseException, " (", ex.InnerException.Message, ")"), "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        GlobalizationHelper.Show(Strings.XpressEngine_DatabaseException, "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                Catch ex As Exception
                    GlobalizationHelper.Show(ex.ToString(), "QuadeFenXpress", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End If
            ' The path is saved to settings and the wizard moves on only when opening or creating
            ' succeeded. On any failure a message has been shown, and the engine has already closed
            ' the database that was open, so the pane drops its project and shows no database.
            If DatabaseCreatedOrOpened Then
                'Set in settings
                Settings.CurrentInstance.General.LastDatabase = DatabaseFileName

                ' The comparison is ordinal and ignores case, so reselecting the current file in
                ' different casing keeps the open project; only a different file closes it.
                If Not String.Equals(DatabasePath, DatabaseFileName, StringComparison.OrdinalIgnoreCase) Then
                    mTaskPane.CloseProjectState(False)
                End If
                ' Going through the property also updates the name label and the panel visibility.
                DatabasePath = DatabaseFileName
                'We now need to set the wizard.
                mTaskPane.PopulateWelcome()
                mTaskPane.Wizard.MoveNext()
            Else
                ' On failure the welcome view and command states are refreshed before the project
                ' state is closed without the wizard moving.
                mTaskPane.PopulateWelcome()
                mTaskPane.UpdateCommandStates()
                mTaskPane.CloseProjectState(False)
            End If
        End If
    End Sub
End Class
