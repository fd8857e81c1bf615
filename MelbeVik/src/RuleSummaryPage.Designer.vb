<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RuleSummaryPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RuleSummaryPage))
        Me.lblAllRules = New DWHeadingLabel
        Me.lblFeatureRules = New System.Windows.Forms.Label
        Me.lblDimensionRules = New System.Windows.Forms.Label
        Me.lblCustomPropertyRules = New System.Windows.Forms.Label
        Me.lblConfigurationRules = New System.Windows.Forms.Label
        Me.lblFileNameRules = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblTotalTotal = New DWHeadingLabel
        Me.lblTotalFeature = New System.Windows.Forms.Label
        Me.lblTotalDimension = New System.Windows.Forms.Label
        Me.lblTotalCustomProperty = New System.Windows.Forms.Label
        Me.lblTotalConfiguration = New System.Windows.Forms.Label
        Me.lblTotalFileName = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.chkAllRules = New System.Windows.Forms.CheckBox
        Me.chkFeatureRules = New System.Windows.Forms.CheckBox
        Me.chkDimensionRules = New System.Windows.Forms.CheckBox
        Me.chkCustomPropertyRules = New System.Windows.Forms.CheckBox
        Me.chkConfigurationRules = New System.Windows.Forms.CheckBox
        Me.chkFileNameRules = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblIncompleteTotal = New DWHeadingLabel
        Me.lblIncompleteFeature = New System.Windows.Forms.Label
        Me.lblIncompleteDimension = New System.Windows.Forms.Label
        Me.lblIncompleteCustomProperty = New System.Windows.Forms.Label
        Me.lblIncompleteConfiguration = New System.Windows.Forms.Label
        Me.lblIncompleteFileName = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.btnEdit = New System.Windows.Forms.Button
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblAllRules
        '
        resources.ApplyResources(Me.lblAllRules, "lblAllRules")
        Me.lblAllRules.Name = "lblAllRules"
        '
        'lblFeatureRules
        '
        resources.ApplyResources(Me.lblFeatureRules, "lblFeatureRules")
        Me.lblFeatureRules.Name = "lblFeatureRules"
        '
        'lblDimensionRules
        '
        resources.ApplyResources(Me.lblDimensionRules, "lblDimensionRules")
        Me.lblDimensionRules.Name = "lblDimensionRules"
        '
        'lblCustomPropertyRules
        '
        resources.ApplyResources(Me.lblCustomPropertyRules, "lblCustomPropertyRules")
        Me.lblCustomPropertyRules.Name = "lblCustomPropertyRules"
        '
        'lblConfigurationRules
        '
        resources.ApplyResources(Me.lblConfigurationRules, "lblConfigurationRules")
        Me.lblConfigurationRules.Name = "lblConfigurationRules"
        '
        'lblFileNameRules
        '
        resources.ApplyResources(Me.lblFileNameRules, "lblFileNameRules")
        Me.lblFileNameRules.Name = "lblFileNameRules"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        '
        'lblTotalTotal
        '
        resources.ApplyResources(Me.lblTotalTotal, "lblTotalTotal")
        Me.lblTotalTotal.Name = "lblTotalTotal"
        '
        'lblTotalFeature
        '
        resources.ApplyResources(Me.lblTotalFeature, "lblTotalFeature")
        Me.lblTotalFeature.Name = "lblTotalFeature"
        '
        'lblTotalDimension
        '
        resources.ApplyResources(Me.lblTotalDimension, "lblTotalDimension")
        Me.lblTotalDimension.Name = "lblTotalDimension"
        '
        'lblTotalCustomProperty
        '
        resources.ApplyResources(Me.lblTotalCustomProperty, "lblTotalCustomProperty")
        Me.lblTotalCustomProperty.Name = "lblTotalCustomProperty"
        '
        'lblTotalConfiguration
        '
        resources.ApplyResources(Me.lblTotalConfiguration, "lblTotalConfiguration")
        Me.lblTotalConfiguration.Name = "lblTotalConfiguration"
        '
        'lblTotalFileName
        '
        resources.ApplyResources(Me.lblTotalFileName, "lblTotalFileName")
        Me.lblTotalFileName.Name = "lblTotalFileName"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Name = "Label2"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.chkAllRules, 4, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFeatureRules, 4, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.chkDimensionRules, 4, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.chkCustomPropertyRules, 4, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.chkConfigurationRules, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.chkFileNameRules, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label4, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblIncompleteTotal, 3, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblIncompleteFeature, 3, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblIncompleteDimension, 3, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblIncompleteCustomProperty, 3, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblIncompleteConfiguration, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblIncompleteFileName, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label3, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label7, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label8, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label9, 2, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label10, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label11, 2, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblFileNameRules, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblConfigurationRules, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblCustomPropertyRules, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblDimensionRules, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblFeatureRules, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAllRules, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotalFileName, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotalConfiguration, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotalCustomProperty, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotalDimension, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotalFeature, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblTotalTotal, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.btnEdit, 1, 7)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'chkAllRules
        '
        resources.ApplyResources(Me.chkAllRules, "chkAllRules")
        Me.chkAllRules.Name = "chkAllRules"
        Me.chkAllRules.UseVisualStyleBackColor = True
        '
        'chkFeatureRules
        '
        resources.ApplyResources(Me.chkFeatureRules, "chkFeatureRules")
        Me.chkFeatureRules.Name = "chkFeatureRules"
        Me.chkFeatureRules.UseVisualStyleBackColor = True
        '
        'chkDimensionRules
        '
        resources.ApplyResources(Me.chkDimensionRules, "chkDimensionRules")
        Me.chkDimensionRules.Name = "chkDimensionRules"
        Me.chkDimensionRules.UseVisualStyleBackColor = True
        '
        'chkCustomPropertyRules
        '
        resources.ApplyResources(Me.chkCustomPropertyRules, "chkCustomPropertyRules")
        Me.chkCustomPropertyRules.Name = "chkCustomPropertyRules"
        Me.chkCustomPropertyRules.UseVisualStyleBackColor = True
        '
        'chkConfigurationRules
        '
        resources.ApplyResources(Me.chkConfigurationRules, "chkConfigurationRules")
        Me.chkConfigurationRules.Name = "chkConfigurationRules"
        Me.chkConfigurationRules.UseVisualStyleBackColor = True
        '
        'chkFileNameRules
        '
        resources.ApplyResources(Me.chkFileNameRules, "chkFileNameRules")
        Me.chkFileNameRules.Name = "chkFileNameRules"
        Me.chkFileNameRules.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Name = "Label4"
        '
        'lblIncompleteTotal
        '
        resources.ApplyResources(Me.lblIncompleteTotal, "lblIncompleteTotal")
        Me.lblIncompleteTotal.Name = "lblIncompleteTotal"
        '
        'lblIncompleteFeature
        '
        resources.ApplyResources(Me.lblIncompleteFeature, "lblIncompleteFeature")
        Me.lblIncompleteFeature.Name = "lblIncompleteFeature"
        '
        'lblIncompleteDimension
        '
        resources.ApplyResources(Me.lblIncompleteDimension, "lblIncompleteDimension")
        Me.lblIncompleteDimension.Name = "lblIncompleteDimension"
        '
        'lblIncompleteCustomProperty
        '
        resources.ApplyResources(Me.lblIncompleteCustomProperty, "lblIncompleteCustomProperty")
        Me.lblIncompleteCustomProperty.Name = "lblIncompleteCustomProperty"
        '
        'lblIncompleteConfiguration
        '
        resources.ApplyResources(Me.lblIncompleteConfiguration, "lblIncompleteConfiguration")
        Me.lblIncompleteConfiguration.Name = "lblIncompleteConfiguration"
        '
        'lblIncompleteFileName
        '
        resources.ApplyResources(Me.lblIncompleteFileName, "lblIncompleteFileName")
        Me.lblIncompleteFileName.Name = "lblIncompleteFileName"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Name = "Label3"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Name = "Label11"
        '
        'btnEdit
        '
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnEdit, 5)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.UseVisualStyleBackColor = True
        '
        'RuleSummaryPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "RuleSummaryPage"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblAllRules As DWHeadingLabel
    Friend WithEvents lblFeatureRules As System.Windows.Forms.Label
    Friend WithEvents lblDimensionRules As System.Windows.Forms.Label
    Friend WithEvents lblCustomPropertyRules As System.Windows.Forms.Label
    Friend WithEvents lblConfigurationRules As System.Windows.Forms.Label
    Friend WithEvents lblFileNameRules As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblTotalTotal As DWHeadingLabel
    Friend WithEvents lblTotalFeature As System.Windows.Forms.Label
    Friend WithEvents lblTotalDimension As System.Windows.Forms.Label
    Friend WithEvents lblTotalCustomProperty As System.Windows.Forms.Label
    Friend WithEvents lblTotalConfiguration As System.Windows.Forms.Label
    Friend WithEvents lblTotalFileName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblIncompleteTotal As DWHeadingLabel
    Friend WithEvents lblIncompleteFeature As System.Windows.Forms.Label
    Friend WithEvents lblIncompleteDimension As System.Windows.Forms.Label
    Friend WithEvents lblIncompleteCustomProperty As System.Windows.Forms.Label
    Friend WithEvents lblIncompleteConfiguration As System.Windows.Forms.Label
    Friend WithEvents lblIncompleteFileName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkAllRules As System.Windows.Forms.CheckBox
    Friend WithEvents chkFeatureRules As System.Windows.Forms.CheckBox
    Friend WithEvents chkDimensionRules As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomPropertyRules As System.Windows.Forms.CheckBox
    Friend WithEvents chkConfigurationRules As System.Windows.Forms.CheckBox
    Friend WithEvents chkFileNameRules As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnEdit As System.Windows.Forms.Button

End Class
