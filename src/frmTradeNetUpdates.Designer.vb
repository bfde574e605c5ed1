<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTradeNetUpdates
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTradeNetUpdates))
        Me.PaneCaption2 = New CalnoRix.Windows.Control.Base.PaneCaption()
        Me.PaneCaption4 = New CalnoRix.Windows.Control.Base.PaneCaption()
        Me.PaneCaption3 = New CalnoRix.Windows.Control.Base.PaneCaption()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PaneCaption1 = New CalnoRix.Windows.Control.Base.PaneCaption()
        Me.TradeEProgressBar = New System.Windows.Forms.ProgressBar()
        Me.fadeTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PaneCaption2
        '
        Me.PaneCaption2.Caption = "         iTradeConnect                                                      v4.1"
        Me.PaneCaption2.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption2.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption2.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption2.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption2.Name = "PaneCaption2"
        Me.PaneCaption2.Size = New System.Drawing.Size(497, 55)
        Me.PaneCaption2.TabIndex = 13
        '
        'PaneCaption4
        '
        Me.PaneCaption4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption4.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption4.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption4.Location = New System.Drawing.Point(0, 55)
        Me.PaneCaption4.Name = "PaneCaption4"
        Me.PaneCaption4.Size = New System.Drawing.Size(497, 132)
        Me.PaneCaption4.TabIndex = 15
        '
        'PaneCaption3
        '
        Me.PaneCaption3.Caption = "by SelmeNex  -  TradeNet v4.1 Updates"
        Me.PaneCaption3.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption3.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaneCaption3.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption3.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption3.InactiveTextColor = System.Drawing.Color.MidnightBlue
        Me.PaneCaption3.Location = New System.Drawing.Point(0, 55)
        Me.PaneCaption3.Name = "PaneCaption3"
        Me.PaneCaption3.Size = New System.Drawing.Size(497, 28)
        Me.PaneCaption3.TabIndex = 16
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(11, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(30, 29)
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'PaneCaption1
        '
        Me.PaneCaption1.Caption = "Update Progressing...Please wait..."
        Me.PaneCaption1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaneCaption1.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption1.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption1.InactiveTextColor = System.Drawing.Color.Black
        Me.PaneCaption1.Location = New System.Drawing.Point(0, 112)
        Me.PaneCaption1.Name = "PaneCaption1"
        Me.PaneCaption1.Size = New System.Drawing.Size(497, 28)
        Me.PaneCaption1.TabIndex = 18
        '
        'TradeEProgressBar
        '
        Me.TradeEProgressBar.Location = New System.Drawing.Point(0, 146)
        Me.TradeEProgressBar.Name = "TradeEProgressBar"
        Me.TradeEProgressBar.Size = New System.Drawing.Size(497, 29)
        Me.TradeEProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.TradeEProgressBar.TabIndex = 19
        Me.TradeEProgressBar.Visible = False
        '
        'frmTradeNetUpdates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(497, 187)
        Me.ControlBox = False
        Me.Controls.Add(Me.TradeEProgressBar)
        Me.Controls.Add(Me.PaneCaption1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PaneCaption3)
        Me.Controls.Add(Me.PaneCaption4)
        Me.Controls.Add(Me.PaneCaption2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTradeNetUpdates"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PaneCaption2 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption4 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption3 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PaneCaption1 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents TradeEProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents fadeTimer As System.Windows.Forms.Timer
End Class
