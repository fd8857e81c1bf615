<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RulesPage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RulesPage))
        Me.btnBuild = New System.Windows.Forms.Button()
        Me.optList = New System.Windows.Forms.RadioButton()
        Me.optTree = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tvwCapture = New MelbeVik.ModelTreeView()
        Me.btnSummary = New System.Windows.Forms.Button()
        Me.chkMissingRulesOnly = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnBuild
        '
        resources.ApplyResources(Me.btnBuild, "btnBuild")
        Me.btnBuild.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnBuild.Name = "btnBuild"
        Me.btnBuild.UseVisualStyleBackColor = True
        '
        'optList
        '
        resources.ApplyResources(Me.optList, "optList")
        Me.TableLayoutPanel1.SetColumnSpan(Me.optList, 2)
        Me.optList.Name = "optList"
        Me.optList.UseVisualStyleBackColor = True
        '
        'optTree
        '
        resources.ApplyResources(Me.optTree, "optTree")
        Me.optTree.Name = "optTree"
        Me.optTree.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.optTree, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.btnBuild, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.optList, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.tvwCapture, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkMissingRulesOnly, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btnSummary, 1, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'tvwCapture
        '
        Me.tvwCapture.AllowDeselect = False
        Me.tvwCapture.BackColor = System.Drawing.Color.Transparent
        Me.tvwCapture.Checked = False
        Me.tvwCapture.CheckedParentChecksChildren = False
        Me.TableLayoutPanel1.SetColumnSpan(Me.tvwCapture, 4)
        resources.ApplyResources(Me.tvwCapture, "tvwCapture")
        Me.tvwCapture.IncludeAllDetail = True
        Me.tvwCapture.MissingRulesOnly = False
        Me.tvwCapture.Name = "tvwCapture"
        Me.tvwCapture.PathSeperator = "\"
        Me.tvwCapture.PopulateOnDemand = False
        Me.tvwCapture.RuleSelection = Global.MelbeVik.OutputRuleType.RuleType.All
        Me.tvwCapture.ShowExistingFiles = True
        Me.tvwCapture.ShowMissingFiles = True
        Me.tvwCapture.ShowPlusMinus = True
        Me.tvwCapture.ShowProjects = True
        Me.tvwCapture.ShowRootLines = True
        Me.tvwCapture.TopLevelOnly = False
        Me.tvwCapture.ViewStyle = MelbeVik.ModelTreeView.ViewStyles.Tree
        '
        'btnSummary
        '
        resources.ApplyResources(Me.btnSummary, "btnSummary")
        Me.TableLayoutPanel1.SetColumnSpan(Me.btnSummary, 2)
        Me.btnSummary.Image = My.Resources.Resources.arrow_left_blue
        Me.btnSummary.Name = "btnSummary"
        Me.btnSummary.UseVisualStyleBackColor = True
        '
        'chkMissingRulesOnly
        '
        resources.ApplyResources(Me.chkMissingRulesOnly, "chkMissingRulesOnly")
        Me.TableLayoutPanel1.SetColumnSpan(Me.chkMissingRulesOnly, 2)
        Me.chkMissingRulesOnly.Name = "chkMissingRulesOnly"
        '
        'RulesPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "RulesPage"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents optList As System.Windows.Forms.RadioButton
    Friend WithEvents optTree As System.Windows.Forms.RadioButton
    Friend WithEvents tvwCapture As MelbeVik.ModelTreeView
    Friend WithEvents btnBuild As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnSummary As System.Windows.Forms.Button
    Friend WithEvents chkMissingRulesOnly As System.Windows.Forms.CheckBox
End Class
