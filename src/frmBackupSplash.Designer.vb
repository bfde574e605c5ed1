<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBackupSplash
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBackupSplash))
        Me.PaneCaption4 = New CLord.Windows.Control.Base.PaneCaption()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblStatusinfo = New System.Windows.Forms.Label()
        Me.TestWorker = New System.ComponentModel.BackgroundWorker()
        Me.TradeEProgressBar = New System.Windows.Forms.ProgressBar()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PaneCaption4
        '
        Me.PaneCaption4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption4.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption4.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption4.Location = New System.Drawing.Point(0, 1)
        Me.PaneCaption4.Name = "PaneCaption4"
        Me.PaneCaption4.Size = New System.Drawing.Size(434, 85)
        Me.PaneCaption4.TabIndex = 15
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 8)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(55, 52)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'lblStatusinfo
        '
        Me.lblStatusinfo.AutoSize = True
        Me.lblStatusinfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblStatusinfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusinfo.Location = New System.Drawing.Point(77, 11)
        Me.lblStatusinfo.Name = "lblStatusinfo"
        Me.lblStatusinfo.Size = New System.Drawing.Size(271, 13)
        Me.lblStatusinfo.TabIndex = 17
        Me.lblStatusinfo.Text = "Database Backup is Progressing...Please Wait..."
        '
        'TradeEProgressBar
        '
        Me.TradeEProgressBar.Location = New System.Drawing.Point(77, 30)
        Me.TradeEProgressBar.Name = "TradeEProgressBar"
        Me.TradeEProgressBar.Size = New System.Drawing.Size(344, 19)
        Me.TradeEProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.TradeEProgressBar.TabIndex = 18
        Me.TradeEProgressBar.Visible = False
        '
        'frmBackupSplash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(433, 87)
        Me.ControlBox = False
        Me.Controls.Add(Me.TradeEProgressBar)
        Me.Controls.Add(Me.lblStatusinfo)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PaneCaption4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBackupSplash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PaneCaption4 As CLord.Windows.Control.Base.PaneCaption
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatusinfo As System.Windows.Forms.Label
    Friend WithEvents TradeEProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents TestWorker As System.ComponentModel.BackgroundWorker
End Class
