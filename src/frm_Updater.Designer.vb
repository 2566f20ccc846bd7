<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Updater
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.title_lbl = New System.Windows.Forms.Label()
        Me.VersionBuild_lbl = New System.Windows.Forms.Label()
        Me.ProgressBar_Current = New System.Windows.Forms.ProgressBar()
        Me.status_current_lbl = New System.Windows.Forms.Label()
        Me.status_overall_lbl = New System.Windows.Forms.Label()
        Me.ProgressBar_Overall = New System.Windows.Forms.ProgressBar()
        Me.T_Step1 = New System.Windows.Forms.Timer(Me.components)
        Me.T_Step2 = New System.Windows.Forms.Timer(Me.components)
        Me.T_Step3 = New System.Windows.Forms.Timer(Me.components)
        Me.T_Step4 = New System.Windows.Forms.Timer(Me.components)
        Me.EndTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Cancel_btn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'title_lbl
        '
        Me.title_lbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.title_lbl.AutoSize = True
        Me.title_lbl.Font = New System.Drawing.Font("Segoe UI", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.title_lbl.Location = New System.Drawing.Point(26, 9)
        Me.title_lbl.Name = "title_lbl"
        Me.title_lbl.Size = New System.Drawing.Size(605, 47)
        Me.title_lbl.TabIndex = 0
        Me.title_lbl.Text = "Program is updating...Please Wait..."
        '
        'VersionBuild_lbl
        '
        Me.VersionBuild_lbl.AutoSize = True
        Me.VersionBuild_lbl.Location = New System.Drawing.Point(26, 65)
        Me.VersionBuild_lbl.Name = "VersionBuild_lbl"
        Me.VersionBuild_lbl.Size = New System.Drawing.Size(172, 15)
        Me.VersionBuild_lbl.TabIndex = 1
        Me.VersionBuild_lbl.Text = "Version: NULL Build Date: NULL"
        '
        'ProgressBar_Current
        '
        Me.ProgressBar_Current.Location = New System.Drawing.Point(26, 93)
        Me.ProgressBar_Current.Name = "ProgressBar_Current"
        Me.ProgressBar_Current.Size = New System.Drawing.Size(605, 23)
        Me.ProgressBar_Current.TabIndex = 2
        '
        'status_current_lbl
        '
        Me.status_current_lbl.AutoSize = True
        Me.status_current_lbl.Location = New System.Drawing.Point(26, 119)
        Me.status_current_lbl.Name = "status_current_lbl"
        Me.status_current_lbl.Size = New System.Drawing.Size(74, 15)
        Me.status_current_lbl.TabIndex = 3
        Me.status_current_lbl.Text = "Status: NULL"
        '
        'status_overall_lbl
        '
        Me.status_overall_lbl.AutoSize = True
        Me.status_overall_lbl.Location = New System.Drawing.Point(26, 174)
        Me.status_overall_lbl.Name = "status_overall_lbl"
        Me.status_overall_lbl.Size = New System.Drawing.Size(74, 15)
        Me.status_overall_lbl.TabIndex = 5
        Me.status_overall_lbl.Text = "Status: NULL"
        '
        'ProgressBar_Overall
        '
        Me.ProgressBar_Overall.Location = New System.Drawing.Point(26, 148)
        Me.ProgressBar_Overall.Name = "ProgressBar_Overall"
        Me.ProgressBar_Overall.Size = New System.Drawing.Size(605, 23)
        Me.ProgressBar_Overall.TabIndex = 4
        '
        'T_Step1
        '
        '
        'T_Step2
        '
        '
        'T_Step3
        '
        '
        'T_Step4
        '
        '
        'EndTimer
        '
        '
        'Cancel_btn
        '
        Me.Cancel_btn.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Cancel_btn.Location = New System.Drawing.Point(585, 207)
        Me.Cancel_btn.Name = "Cancel_btn"
        Me.Cancel_btn.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_btn.TabIndex = 6
        Me.Cancel_btn.Text = "Cancel"
        Me.Cancel_btn.UseVisualStyleBackColor = True
        '
        'frm_Updater
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(672, 242)
        Me.Controls.Add(Me.Cancel_btn)
        Me.Controls.Add(Me.status_overall_lbl)
        Me.Controls.Add(Me.ProgressBar_Overall)
        Me.Controls.Add(Me.status_current_lbl)
        Me.Controls.Add(Me.ProgressBar_Current)
        Me.Controls.Add(Me.VersionBuild_lbl)
        Me.Controls.Add(Me.title_lbl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Updater"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Update Tool"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents title_lbl As Label
    Friend WithEvents VersionBuild_lbl As Label
    Friend WithEvents ProgressBar_Current As ProgressBar
    Friend WithEvents status_current_lbl As Label
    Friend WithEvents status_overall_lbl As Label
    Friend WithEvents ProgressBar_Overall As ProgressBar
    Friend WithEvents T_Step1 As Timer
    Friend WithEvents T_Step2 As Timer
    Friend WithEvents T_Step3 As Timer
    Friend WithEvents T_Step4 As Timer
    Friend WithEvents EndTimer As Timer
    Friend WithEvents Cancel_btn As Button
End Class
