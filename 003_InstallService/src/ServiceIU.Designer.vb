<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServiceIU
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ServiceIU))
        Me.cmdINstall = New System.Windows.Forms.Button
        Me.cmdUninstall = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'cmdINstall
        '
        Me.cmdINstall.Location = New System.Drawing.Point(82, 86)
        Me.cmdINstall.Name = "cmdINstall"
        Me.cmdINstall.Size = New System.Drawing.Size(75, 23)
        Me.cmdINstall.TabIndex = 0
        Me.cmdINstall.Text = "&Install"
        Me.cmdINstall.UseVisualStyleBackColor = True
        '
        'cmdUninstall
        '
        Me.cmdUninstall.Location = New System.Drawing.Point(163, 86)
        Me.cmdUninstall.Name = "cmdUninstall"
        Me.cmdUninstall.Size = New System.Drawing.Size(75, 23)
        Me.cmdUninstall.TabIndex = 1
        Me.cmdUninstall.Text = "&Uninstall"
        Me.cmdUninstall.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(296, 46)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "If you are using Windows Vista, you have to disable UAC (User Access Control) in " & _
            "order to install / uninstall this Windows Service."
        '
        'ServiceIU
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(320, 121)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdUninstall)
        Me.Controls.Add(Me.cmdINstall)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ServiceIU"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DBxtra .NET Schedule Service"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdINstall As System.Windows.Forms.Button
    Friend WithEvents cmdUninstall As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
