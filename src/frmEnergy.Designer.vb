<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEnergy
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEnergy))
        Me.pnlTitle = New System.Windows.Forms.Panel()
        Me.picFBack = New System.Windows.Forms.PictureBox()
        Me.picFNext = New System.Windows.Forms.PictureBox()
        Me.picScale = New System.Windows.Forms.PictureBox()
        Me.lblScale = New System.Windows.Forms.Label()
        Me.picImp = New System.Windows.Forms.PictureBox()
        Me.lblImp = New System.Windows.Forms.Label()
        Me.picNext = New System.Windows.Forms.PictureBox()
        Me.picBack = New System.Windows.Forms.PictureBox()
        Me.pnlTime = New System.Windows.Forms.Panel()
        Me.lblDay = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.picChart1 = New System.Windows.Forms.PictureBox()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.pnlTitle.SuspendLayout()
        CType(Me.picFBack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFNext, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picScale, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picImp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picNext, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlTime.SuspendLayout()
        CType(Me.picChart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlTitle
        '
        Me.pnlTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.pnlTitle.Controls.Add(Me.picLogo)
        Me.pnlTitle.Controls.Add(Me.picFBack)
        Me.pnlTitle.Controls.Add(Me.picFNext)
        Me.pnlTitle.Controls.Add(Me.picScale)
        Me.pnlTitle.Controls.Add(Me.lblScale)
        Me.pnlTitle.Controls.Add(Me.picImp)
        Me.pnlTitle.Controls.Add(Me.lblImp)
        Me.pnlTitle.Controls.Add(Me.picNext)
        Me.pnlTitle.Controls.Add(Me.picBack)
        Me.pnlTitle.Controls.Add(Me.pnlTime)
        Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(612, 58)
        Me.pnlTitle.TabIndex = 29
        '
        'picFBack
        '
        Me.picFBack.Image = CType(resources.GetObject("picFBack.Image"), System.Drawing.Image)
        Me.picFBack.Location = New System.Drawing.Point(9, 12)
        Me.picFBack.Name = "picFBack"
        Me.picFBack.Size = New System.Drawing.Size(32, 32)
        Me.picFBack.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picFBack.TabIndex = 48
        Me.picFBack.TabStop = False
        '
        'picFNext
        '
        Me.picFNext.Image = CType(resources.GetObject("picFNext.Image"), System.Drawing.Image)
        Me.picFNext.Location = New System.Drawing.Point(211, 12)
        Me.picFNext.Name = "picFNext"
        Me.picFNext.Size = New System.Drawing.Size(32, 32)
        Me.picFNext.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picFNext.TabIndex = 47
        Me.picFNext.TabStop = False
        '
        'picScale
        '
        Me.picScale.Cursor = System.Windows.Forms.Cursors.Hand
        Me.picScale.Image = CType(resources.GetObject("picScale.Image"), System.Drawing.Image)
        Me.picScale.Location = New System.Drawing.Point(270, 19)
        Me.picScale.Name = "picScale"
        Me.picScale.Size = New System.Drawing.Size(16, 16)
        Me.picScale.TabIndex = 45
        Me.picScale.TabStop = False
        '
        'lblScale
        '
        Me.lblScale.AutoSize = True
        Me.lblScale.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblScale.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblScale.Location = New System.Drawing.Point(284, 21)
        Me.lblScale.Name = "lblScale"
        Me.lblScale.Size = New System.Drawing.Size(39, 13)
        Me.lblScale.TabIndex = 46
        Me.lblScale.Text = "10 kW"
        '
        'picImp
        '
        Me.picImp.Image = CType(resources.GetObject("picImp.Image"), System.Drawing.Image)
        Me.picImp.Location = New System.Drawing.Point(370, 19)
        Me.picImp.Name = "picImp"
        Me.picImp.Size = New System.Drawing.Size(16, 16)
        Me.picImp.TabIndex = 43
        Me.picImp.TabStop = False
        '
        'lblImp
        '
        Me.lblImp.AutoSize = True
        Me.lblImp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblImp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblImp.Location = New System.Drawing.Point(384, 21)
        Me.lblImp.Name = "lblImp"
        Me.lblImp.Size = New System.Drawing.Size(78, 13)
        Me.lblImp.TabIndex = 44
        Me.lblImp.Text = "1000 imp/kWh"
        '
        'picNext
        '
        Me.picNext.Image = CType(resources.GetObject("picNext.Image"), System.Drawing.Image)
        Me.picNext.Location = New System.Drawing.Point(173, 12)
        Me.picNext.Name = "picNext"
        Me.picNext.Size = New System.Drawing.Size(32, 32)
        Me.picNext.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picNext.TabIndex = 40
        Me.picNext.TabStop = False
        '
        'picBack
        '
        Me.picBack.Image = CType(resources.GetObject("picBack.Image"), System.Drawing.Image)
        Me.picBack.Location = New System.Drawing.Point(47, 12)
        Me.picBack.Name = "picBack"
        Me.picBack.Size = New System.Drawing.Size(32, 32)
        Me.picBack.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picBack.TabIndex = 39
        Me.picBack.TabStop = False
        '
        'pnlTime
        '
        Me.pnlTime.BackColor = System.Drawing.Color.Gray
        Me.pnlTime.Controls.Add(Me.lblDay)
        Me.pnlTime.Controls.Add(Me.lblDate)
        Me.pnlTime.Location = New System.Drawing.Point(87, 12)
        Me.pnlTime.Name = "pnlTime"
        Me.pnlTime.Size = New System.Drawing.Size(78, 32)
        Me.pnlTime.TabIndex = 31
        '
        'lblDay
        '
        Me.lblDay.BackColor = System.Drawing.Color.PaleTurquoise
        Me.lblDay.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblDay.ForeColor = System.Drawing.Color.Black
        Me.lblDay.Location = New System.Drawing.Point(1, 1)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Size = New System.Drawing.Size(76, 15)
        Me.lblDay.TabIndex = 19
        Me.lblDay.Text = "lblDay"
        Me.lblDay.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDate
        '
        Me.lblDate.BackColor = System.Drawing.Color.PaleTurquoise
        Me.lblDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lblDate.ForeColor = System.Drawing.Color.Black
        Me.lblDate.Location = New System.Drawing.Point(1, 16)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(76, 15)
        Me.lblDate.TabIndex = 18
        Me.lblDate.Text = "lblDate"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'picChart1
        '
        Me.picChart1.BackColor = System.Drawing.Color.White
        Me.picChart1.Location = New System.Drawing.Point(0, 58)
        Me.picChart1.Name = "picChart1"
        Me.picChart1.Size = New System.Drawing.Size(612, 196)
        Me.picChart1.TabIndex = 30
        Me.picChart1.TabStop = False
        '
        'picLogo
        '
        Me.picLogo.Location = New System.Drawing.Point(531, 14)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(64, 30)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.TabIndex = 49
        Me.picLogo.TabStop = False
        '
        'frmEnergy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 269)
        Me.Controls.Add(Me.picChart1)
        Me.Controls.Add(Me.pnlTitle)
        Me.Name = "frmEnergy"
        Me.Text = "Form1"
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlTitle.PerformLayout()
        CType(Me.picFBack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFNext, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picScale, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picImp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picNext, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlTime.ResumeLayout(False)
        CType(Me.picChart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents picNext As System.Windows.Forms.PictureBox
    Friend WithEvents picBack As System.Windows.Forms.PictureBox
    Friend WithEvents pnlTime As System.Windows.Forms.Panel
    Friend WithEvents lblDay As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents picChart1 As System.Windows.Forms.PictureBox
    Friend WithEvents picImp As System.Windows.Forms.PictureBox
    Friend WithEvents lblImp As System.Windows.Forms.Label
    Friend WithEvents lblScale As System.Windows.Forms.Label
    Friend WithEvents picScale As System.Windows.Forms.PictureBox
    Friend WithEvents picFBack As System.Windows.Forms.PictureBox
    Friend WithEvents picFNext As System.Windows.Forms.PictureBox
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
End Class
