<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class WelcomePage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WelcomePage))
        Me.lblNumberOfReadyModels = New System.Windows.Forms.Label()
        Me.lblNumberOfProjects = New System.Windows.Forms.Label()
        Me.ContentTableLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.lnkMoreInformation = New System.Windows.Forms.LinkLabel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblOpenDatabase = New MelbeVik.DWHeadingLabel()
        Me.lblDatabaseName = New System.Windows.Forms.Label()
        Me.btnCreateModify = New System.Windows.Forms.Button()
        Me.btnAddEditModels = New System.Windows.Forms.Button()
        Me.btnRunModels = New System.Windows.Forms.Button()
        Me.pbxCreateChangeDB = New System.Windows.Forms.PictureBox()
        Me.pbxAddEditModels = New System.Windows.Forms.PictureBox()
        Me.pbxRunModels = New System.Windows.Forms.PictureBox()
        Me.lblDatabaseDescription = New System.Windows.Forms.Label()
        Me.ofdOpendatabase = New System.Windows.Forms.OpenFileDialog()
        Me.ContentTableLayoutPanel.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        CType(Me.pbxCreateChangeDB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxAddEditModels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxRunModels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblNumberOfReadyModels
        '
        resources.ApplyResources(Me.lblNumberOfReadyModels, "lblNumberOfReadyModels")
        Me.ContentTableLayoutPanel.SetColumnSpan(Me.lblNumberOfReadyModels, 2)
        Me.lblNumberOfReadyModels.Name = "lblNumberOfReadyModels"
        '
        'lblNumberOfProjects
        '
        resources.ApplyResources(Me.lblNumberOfProjects, "lblNumberOfProjects")
        Me.ContentTableLayoutPanel.SetColumnSpan(Me.lblNumberOfProjects, 2)
        Me.lblNumberOfProjects.Name = "lblNumberOfProjects"
        '
        'ContentTableLayoutPanel
        '
        resources.ApplyResources(Me.ContentTableLayoutPanel, "ContentTableLayoutPanel")
        Me.ContentTableLayoutPanel.Controls.Add(Me.lnkMoreInformation, 0, 11)
        Me.ContentTableLayoutPanel.Controls.Add(Me.TableLayoutPanel4, 0, 0)
        Me.ContentTableLayoutPanel.Controls.Add(Me.btnCreateModify, 1, 2)
        Me.ContentTableLayoutPanel.Controls.Add(Me.btnAddEditModels, 1, 5)
        Me.ContentTableLayoutPanel.Controls.Add(Me.lblNumberOfProjects, 1, 6)
        Me.ContentTableLayoutPanel.Controls.Add(Me.btnRunModels, 1, 8)
        Me.ContentTableLayoutPanel.Controls.Add(Me.lblNumberOfReadyModels, 1, 9)
        Me.ContentTableLayoutPanel.Controls.Add(Me.pbxCreateChangeDB, 0, 2)
        Me.ContentTableLayoutPanel.Controls.Add(Me.pbxAddEditModels, 0, 5)
        Me.ContentTableLayoutPanel.Controls.Add(Me.pbxRunModels, 0, 8)
        Me.ContentTableLayoutPanel.Controls.Add(Me.lblDatabaseDescription, 1, 3)
        Me.ContentTableLayoutPanel.Name = "ContentTableLayoutPanel"
        '
        'lnkMoreInformation
        '
        Me.ContentTableLayoutPanel.SetColumnSpan(Me.lnkMoreInformation, 3)
        resources.ApplyResources(Me.lnkMoreInformation, "lnkMoreInformation")
        Me.lnkMoreInformation.Name = "lnkMoreInformation"
        Me.lnkMoreInformation.TabStop = True
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.ContentTableLayoutPanel.SetColumnSpan(Me.TableLayoutPanel4, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.lblOpenDatabase, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.lblDatabaseName, 0, 1)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        '
        'lblOpenDatabase
        '
        resources.ApplyResources(Me.lblOpenDatabase, "lblOpenDatabase")
        Me.lblOpenDatabase.Name = "lblOpenDatabase"
        '
        'lblDatabaseName
        '
        resources.ApplyResources(Me.lblDatabaseName, "lblDatabaseName")
        Me.lblDatabaseName.BackColor = System.Drawing.SystemColors.Info
        Me.lblDatabaseName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDatabaseName.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblDatabaseName.Name = "lblDatabaseName"
        '
        'btnCreateModify
        '
        resources.ApplyResources(Me.btnCreateModify, "btnCreateModify")
        Me.btnCreateModify.Image = My.Resources.Resources.arrow_right_blue
        Me.btnCreateModify.Name = "btnCreateModify"
        Me.btnCreateModify.UseVisualStyleBackColor = True
        '
        'btnAddEditModels
        '
        resources.ApplyResources(Me.btnAddEditModels, "btnAddEditModels")
        Me.btnAddEditModels.Image = My.Resources.Resources.arrow_right_blue
        Me.btnAddEditModels.Name = "btnAddEditModels"
        Me.btnAddEditModels.UseVisualStyleBackColor = True
        '
        'btnRunModels
        '
        resources.ApplyResources(Me.btnRunModels, "btnRunModels")
        Me.btnRunModels.Image = My.Resources.Resources.arrow_right_blue
        Me.btnRunModels.Name = "btnRunModels"
        Me.btnRunModels.UseVisualStyleBackColor = True
        '
        'pbxCreateChangeDB
        '
        resources.ApplyResources(Me.pbxCreateChangeDB, "pbxCreateChangeDB")
        Me.pbxCreateChangeDB.Image = My.Resources.Resources.WelcomeStepCreateChangeDBPlain32
        Me.pbxCreateChangeDB.Name = "pbxCreateChangeDB"
        Me.pbxCreateChangeDB.TabStop = False
        '
        'pbxAddEditModels
        '
        resources.ApplyResources(Me.pbxAddEditModels, "pbxAddEditModels")
        Me.pbxAddEditModels.Image = My.Resources.Resources.WelcomeStepAddEditModelsPlain32
        Me.pbxAddEditModels.Name = "pbxAddEditModels"
        Me.pbxAddEditModels.TabStop = False
        '
        'pbxRunModels
        '
        resources.ApplyResources(Me.pbxRunModels, "pbxRunModels")
        Me.pbxRunModels.Image = My.Resources.Resources.WelcomeStepRunModelsPlain32
        Me.pbxRunModels.Name = "pbxRunModels"
        Me.pbxRunModels.TabStop = False
        '
        'lblDatabaseDescription
        '
        resources.ApplyResources(Me.lblDatabaseDescription, "lblDatabaseDescription")
        Me.ContentTableLayoutPanel.SetColumnSpan(Me.lblDatabaseDescription, 2)
        Me.lblDatabaseDescription.Name = "lblDatabaseDescription"
        '
        'ofdOpendatabase
        '
        Me.ofdOpendatabase.CheckFileExists = False
        Me.ofdOpendatabase.DefaultExt = "mdb"
        resources.ApplyResources(Me.ofdOpendatabase, "ofdOpendatabase")
        '
        'WelcomePage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.ContentTableLayoutPanel)
        Me.Name = "WelcomePage"
        Me.ContentTableLayoutPanel.ResumeLayout(False)
        Me.ContentTableLayoutPanel.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        CType(Me.pbxCreateChangeDB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxAddEditModels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxRunModels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblNumberOfReadyModels As System.Windows.Forms.Label
    Friend WithEvents lblNumberOfProjects As System.Windows.Forms.Label
    Friend WithEvents ofdOpendatabase As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ContentTableLayoutPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnCreateModify As System.Windows.Forms.Button
    Friend WithEvents lnkMoreInformation As System.Windows.Forms.LinkLabel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblOpenDatabase As DWHeadingLabel
    Friend WithEvents lblDatabaseName As System.Windows.Forms.Label
    Friend WithEvents btnAddEditModels As System.Windows.Forms.Button
    Friend WithEvents btnRunModels As System.Windows.Forms.Button
    Friend WithEvents pbxCreateChangeDB As System.Windows.Forms.PictureBox
    Friend WithEvents pbxAddEditModels As System.Windows.Forms.PictureBox
    Friend WithEvents pbxRunModels As System.Windows.Forms.PictureBox
    Friend WithEvents lblDatabaseDescription As System.Windows.Forms.Label
End Class
