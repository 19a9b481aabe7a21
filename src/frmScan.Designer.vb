<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmScan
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDevices = New System.Windows.Forms.Label()
        Me.lstDevices = New System.Windows.Forms.ListBox()
        Me.btnScan = New System.Windows.Forms.Button()
        Me.lblFiles = New System.Windows.Forms.Label()
        Me.lstFiles = New System.Windows.Forms.ListBox()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDevices
        '
        Me.lblDevices.AutoSize = True
        Me.lblDevices.Location = New System.Drawing.Point(12, 9)
        Me.lblDevices.Name = "lblDevices"
        Me.lblDevices.Text = "Meters in range"
        '
        'lstDevices
        '
        Me.lstDevices.DisplayMember = "Name"
        Me.lstDevices.Location = New System.Drawing.Point(12, 28)
        Me.lstDevices.Name = "lstDevices"
        Me.lstDevices.Size = New System.Drawing.Size(200, 212)
        Me.lstDevices.TabIndex = 0
        '
        'btnScan
        '
        Me.btnScan.Location = New System.Drawing.Point(12, 248)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(200, 26)
        Me.btnScan.TabIndex = 1
        Me.btnScan.Text = "Scan"
        '
        'lblFiles
        '
        Me.lblFiles.AutoSize = True
        Me.lblFiles.Location = New System.Drawing.Point(224, 9)
        Me.lblFiles.Name = "lblFiles"
        Me.lblFiles.Text = "Saved logs"
        '
        'lstFiles
        '
        Me.lstFiles.Location = New System.Drawing.Point(224, 28)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.Size = New System.Drawing.Size(200, 212)
        Me.lstFiles.TabIndex = 2
        '
        'btnExport
        '
        Me.btnExport.Location = New System.Drawing.Point(224, 248)
        Me.btnExport.Name = "btnExport"
        Me.btnExport.Size = New System.Drawing.Size(200, 26)
        Me.btnExport.TabIndex = 3
        Me.btnExport.Text = "Export..."
        '
        'frmScan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 286)
        Me.Controls.Add(Me.lblDevices)
        Me.Controls.Add(Me.lstDevices)
        Me.Controls.Add(Me.btnScan)
        Me.Controls.Add(Me.lblFiles)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.btnExport)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmScan"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblDevices As System.Windows.Forms.Label
    Friend WithEvents lstDevices As System.Windows.Forms.ListBox
    Friend WithEvents btnScan As System.Windows.Forms.Button
    Friend WithEvents lblFiles As System.Windows.Forms.Label
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents btnExport As System.Windows.Forms.Button
End Class
