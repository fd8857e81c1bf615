<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRunner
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

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormRunner))
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.pnlInputContainer = New System.Windows.Forms.Panel
        Me.lblProjectTitle = New System.Windows.Forms.Label
        Me.pnlShadow = New System.Windows.Forms.Panel
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnRun = New System.Windows.Forms.Button
        Me.Errors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.BottomButtonsLayout = New System.Windows.Forms.TableLayoutPanel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnDefaults = New System.Windows.Forms.Button
        Me.btnLastValues = New System.Windows.Forms.Button
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        CType(Me.Errors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.BottomButtonsLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel6
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.Panel6, 2)
        Me.Panel6.Controls.Add(Me.Panel7)
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Name = "Panel6"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Panel8)
        Me.Panel7.Controls.Add(Me.pnlShadow)
        resources.ApplyResources(Me.Panel7, "Panel7")
        Me.Panel7.Name = "Panel7"
        '
        'Panel8
        '
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.BackColor = System.Drawing.Color.White
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.pnlInputContainer)
        Me.Panel8.Controls.Add(Me.lblProjectTitle)
        Me.Panel8.Name = "Panel8"
        '
        'pnlInputContainer
        '
        resources.ApplyResources(Me.pnlInputContainer, "pnlInputContainer")
        Me.pnlInputContainer.Name = "pnlInputContainer"
        '
        'lblProjectTitle
        '
        resources.ApplyResources(Me.lblProjectTitle, "lblProjectTitle")
        Me.lblProjectTitle.Name = "lblProjectTitle"
        '
        'pnlShadow
        '
        resources.ApplyResources(Me.pnlShadow, "pnlShadow")
        Me.pnlShadow.BackColor = System.Drawing.Color.DimGray
        Me.pnlShadow.Name = "pnlShadow"
        '
        'btnClear
        '
        resources.ApplyResources(Me.btnClear, "btnClear")
        Me.btnClear.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnClear.Name = "btnClear"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnRun
        '
        resources.ApplyResources(Me.btnRun, "btnRun")
        Me.btnRun.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnRun.Name = "btnRun"
        Me.btnRun.UseVisualStyleBackColor = True
        '
        'Errors
        '
        Me.Errors.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.Errors.ContainerControl = Me
        resources.ApplyResources(Me.Errors, "Errors")
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 1, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.ButtonFace
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.ButtonFace
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.Panel6, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.BottomButtonsLayout, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.btnDefaults, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.btnLastValues, 1, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        '
        'BottomButtonsLayout
        '
        resources.ApplyResources(Me.BottomButtonsLayout, "BottomButtonsLayout")
        Me.TableLayoutPanel2.SetColumnSpan(Me.BottomButtonsLayout, 2)
        Me.BottomButtonsLayout.Controls.Add(Me.btnCancel, 0, 0)
        Me.BottomButtonsLayout.Controls.Add(Me.btnClear, 1, 0)
        Me.BottomButtonsLayout.Controls.Add(Me.btnRun, 2, 0)
        Me.BottomButtonsLayout.Name = "BottomButtonsLayout"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnDefaults
        '
        resources.ApplyResources(Me.btnDefaults, "btnDefaults")
        Me.btnDefaults.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.UseVisualStyleBackColor = True
        '
        'btnLastValues
        '
        resources.ApplyResources(Me.btnLastValues, "btnLastValues")
        Me.btnLastValues.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnLastValues.Name = "btnLastValues"
        Me.btnLastValues.UseVisualStyleBackColor = True
        '
        'FormRunner
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Name = "FormRunner"
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        CType(Me.Errors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.BottomButtonsLayout.ResumeLayout(False)
        Me.BottomButtonsLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents pnlInputContainer As System.Windows.Forms.Panel
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents pnlShadow As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Errors As System.Windows.Forms.ErrorProvider
    Friend WithEvents lblProjectTitle As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel

    Private components As System.ComponentModel.IContainer
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnDefaults As System.Windows.Forms.Button
    Friend WithEvents btnLastValues As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents BottomButtonsLayout As System.Windows.Forms.TableLayoutPanel

End Class
