<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplashScreen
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplashScreen))
        Me.PaneCaption1 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PaneCaptionTitle = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PaneCaption3 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer8 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer9 = New System.Windows.Forms.SplitContainer
        Me.PaneCaption5 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PaneCaption13 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.SplitContainer10 = New System.Windows.Forms.SplitContainer
        Me.PaneCaption14 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PaneCaption6 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer11 = New System.Windows.Forms.SplitContainer
        Me.PaneCaption7 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PaneCaption15 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.SplitContainer12 = New System.Windows.Forms.SplitContainer
        Me.PaneCaption16 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PaneCaption8 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer13 = New System.Windows.Forms.SplitContainer
        Me.PaneCaption9 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PaneCaption17 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.SplitContainer14 = New System.Windows.Forms.SplitContainer
        Me.PaneCaption18 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PaneCaption10 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer15 = New System.Windows.Forms.SplitContainer
        Me.PaneCaption11 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PaneCaption19 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.SplitContainer16 = New System.Windows.Forms.SplitContainer
        Me.PaneCaption20 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PaneCaption12 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.lblVersion = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblBottomVersion = New System.Windows.Forms.Label
        Me.PaneCaption4 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.PaneCaptionTopVersion = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.SplitContainer8.Panel1.SuspendLayout()
        Me.SplitContainer8.Panel2.SuspendLayout()
        Me.SplitContainer8.SuspendLayout()
        Me.SplitContainer9.Panel1.SuspendLayout()
        Me.SplitContainer9.Panel2.SuspendLayout()
        Me.SplitContainer9.SuspendLayout()
        Me.SplitContainer10.Panel1.SuspendLayout()
        Me.SplitContainer10.Panel2.SuspendLayout()
        Me.SplitContainer10.SuspendLayout()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        Me.SplitContainer11.Panel1.SuspendLayout()
        Me.SplitContainer11.Panel2.SuspendLayout()
        Me.SplitContainer11.SuspendLayout()
        Me.SplitContainer12.Panel1.SuspendLayout()
        Me.SplitContainer12.Panel2.SuspendLayout()
        Me.SplitContainer12.SuspendLayout()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        Me.SplitContainer13.Panel1.SuspendLayout()
        Me.SplitContainer13.Panel2.SuspendLayout()
        Me.SplitContainer13.SuspendLayout()
        Me.SplitContainer14.Panel1.SuspendLayout()
        Me.SplitContainer14.Panel2.SuspendLayout()
        Me.SplitContainer14.SuspendLayout()
        Me.SplitContainer7.Panel1.SuspendLayout()
        Me.SplitContainer7.Panel2.SuspendLayout()
        Me.SplitContainer7.SuspendLayout()
        Me.SplitContainer15.Panel1.SuspendLayout()
        Me.SplitContainer15.Panel2.SuspendLayout()
        Me.SplitContainer15.SuspendLayout()
        Me.SplitContainer16.Panel1.SuspendLayout()
        Me.SplitContainer16.Panel2.SuspendLayout()
        Me.SplitContainer16.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PaneCaption1
        '
        Me.PaneCaption1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption1.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption1.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption1.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption1.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption1.Name = "PaneCaption1"
        Me.PaneCaption1.Size = New System.Drawing.Size(496, 303)
        Me.PaneCaption1.TabIndex = 11
        '
        'PaneCaptionTitle
        '
        Me.PaneCaptionTitle.Caption = "          iTradeConnect"
        Me.PaneCaptionTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaptionTitle.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaneCaptionTitle.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaptionTitle.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaptionTitle.Name = "PaneCaptionTitle"
        Me.PaneCaptionTitle.Size = New System.Drawing.Size(496, 55)
        Me.PaneCaptionTitle.TabIndex = 0
        '
        'PaneCaption3
        '
        Me.PaneCaption3.Caption = "SelmeNex"
        Me.PaneCaption3.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption3.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption3.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption3.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption3.Location = New System.Drawing.Point(0, 55)
        Me.PaneCaption3.Name = "PaneCaption3"
        Me.PaneCaption3.Size = New System.Drawing.Size(496, 28)
        Me.PaneCaption3.TabIndex = 2
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 83)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblVersion)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblBottomVersion)
        Me.SplitContainer1.Panel2.Controls.Add(Me.PaneCaption4)
        Me.SplitContainer1.Size = New System.Drawing.Size(496, 220)
        Me.SplitContainer1.SplitterDistance = 132
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 14
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer4)
        Me.SplitContainer2.Size = New System.Drawing.Size(496, 132)
        Me.SplitContainer2.SplitterDistance = 250
        Me.SplitContainer2.SplitterWidth = 1
        Me.SplitContainer2.TabIndex = 0
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.SplitContainer8)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.SplitContainer5)
        Me.SplitContainer3.Size = New System.Drawing.Size(250, 132)
        Me.SplitContainer3.SplitterDistance = 127
        Me.SplitContainer3.SplitterWidth = 1
        Me.SplitContainer3.TabIndex = 0
        '
        'SplitContainer8
        '
        Me.SplitContainer8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer8.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer8.Name = "SplitContainer8"
        '
        'SplitContainer8.Panel1
        '
        Me.SplitContainer8.Panel1.Controls.Add(Me.SplitContainer9)
        '
        'SplitContainer8.Panel2
        '
        Me.SplitContainer8.Panel2.Controls.Add(Me.SplitContainer10)
        Me.SplitContainer8.Size = New System.Drawing.Size(127, 132)
        Me.SplitContainer8.SplitterDistance = 61
        Me.SplitContainer8.SplitterWidth = 1
        Me.SplitContainer8.TabIndex = 0
        '
        'SplitContainer9
        '
        Me.SplitContainer9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer9.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer9.Name = "SplitContainer9"
        Me.SplitContainer9.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer9.Panel1
        '
        Me.SplitContainer9.Panel1.Controls.Add(Me.PaneCaption5)
        '
        'SplitContainer9.Panel2
        '
        Me.SplitContainer9.Panel2.Controls.Add(Me.PaneCaption13)
        Me.SplitContainer9.Size = New System.Drawing.Size(61, 132)
        Me.SplitContainer9.SplitterDistance = 64
        Me.SplitContainer9.SplitterWidth = 1
        Me.SplitContainer9.TabIndex = 0
        '
        'PaneCaption5
        '
        Me.PaneCaption5.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption5.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption5.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(135, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.PaneCaption5.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption5.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption5.Name = "PaneCaption5"
        Me.PaneCaption5.Size = New System.Drawing.Size(61, 61)
        Me.PaneCaption5.TabIndex = 13
        '
        'PaneCaption13
        '
        Me.PaneCaption13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption13.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption13.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption13.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption13.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption13.Name = "PaneCaption13"
        Me.PaneCaption13.Size = New System.Drawing.Size(61, 67)
        Me.PaneCaption13.TabIndex = 15
        '
        'SplitContainer10
        '
        Me.SplitContainer10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer10.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer10.Name = "SplitContainer10"
        Me.SplitContainer10.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer10.Panel1
        '
        Me.SplitContainer10.Panel1.Controls.Add(Me.PaneCaption14)
        '
        'SplitContainer10.Panel2
        '
        Me.SplitContainer10.Panel2.Controls.Add(Me.PaneCaption6)
        Me.SplitContainer10.Size = New System.Drawing.Size(65, 132)
        Me.SplitContainer10.SplitterDistance = 64
        Me.SplitContainer10.SplitterWidth = 1
        Me.SplitContainer10.TabIndex = 0
        '
        'PaneCaption14
        '
        Me.PaneCaption14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption14.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption14.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption14.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption14.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption14.Name = "PaneCaption14"
        Me.PaneCaption14.Size = New System.Drawing.Size(65, 64)
        Me.PaneCaption14.TabIndex = 15
        '
        'PaneCaption6
        '
        Me.PaneCaption6.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption6.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption6.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption6.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption6.Name = "PaneCaption6"
        Me.PaneCaption6.Size = New System.Drawing.Size(65, 61)
        Me.PaneCaption6.TabIndex = 13
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer5.Name = "SplitContainer5"
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.SplitContainer11)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.SplitContainer12)
        Me.SplitContainer5.Size = New System.Drawing.Size(122, 132)
        Me.SplitContainer5.SplitterDistance = 57
        Me.SplitContainer5.SplitterWidth = 1
        Me.SplitContainer5.TabIndex = 0
        '
        'SplitContainer11
        '
        Me.SplitContainer11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer11.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer11.Name = "SplitContainer11"
        Me.SplitContainer11.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer11.Panel1
        '
        Me.SplitContainer11.Panel1.Controls.Add(Me.PaneCaption7)
        '
        'SplitContainer11.Panel2
        '
        Me.SplitContainer11.Panel2.Controls.Add(Me.PaneCaption15)
        Me.SplitContainer11.Size = New System.Drawing.Size(57, 132)
        Me.SplitContainer11.SplitterDistance = 63
        Me.SplitContainer11.SplitterWidth = 1
        Me.SplitContainer11.TabIndex = 0
        '
        'PaneCaption7
        '
        Me.PaneCaption7.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption7.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption7.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption7.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption7.Name = "PaneCaption7"
        Me.PaneCaption7.Size = New System.Drawing.Size(57, 61)
        Me.PaneCaption7.TabIndex = 13
        '
        'PaneCaption15
        '
        Me.PaneCaption15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption15.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption15.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption15.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption15.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption15.Name = "PaneCaption15"
        Me.PaneCaption15.Size = New System.Drawing.Size(57, 68)
        Me.PaneCaption15.TabIndex = 15
        '
        'SplitContainer12
        '
        Me.SplitContainer12.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer12.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer12.Name = "SplitContainer12"
        Me.SplitContainer12.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer12.Panel1
        '
        Me.SplitContainer12.Panel1.Controls.Add(Me.PaneCaption16)
        '
        'SplitContainer12.Panel2
        '
        Me.SplitContainer12.Panel2.Controls.Add(Me.PaneCaption8)
        Me.SplitContainer12.Size = New System.Drawing.Size(64, 132)
        Me.SplitContainer12.SplitterDistance = 63
        Me.SplitContainer12.SplitterWidth = 1
        Me.SplitContainer12.TabIndex = 0
        '
        'PaneCaption16
        '
        Me.PaneCaption16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption16.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption16.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption16.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption16.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption16.Name = "PaneCaption16"
        Me.PaneCaption16.Size = New System.Drawing.Size(64, 63)
        Me.PaneCaption16.TabIndex = 15
        '
        'PaneCaption8
        '
        Me.PaneCaption8.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption8.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption8.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption8.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption8.Name = "PaneCaption8"
        Me.PaneCaption8.Size = New System.Drawing.Size(64, 61)
        Me.PaneCaption8.TabIndex = 13
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.SplitContainer6)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.SplitContainer7)
        Me.SplitContainer4.Size = New System.Drawing.Size(245, 132)
        Me.SplitContainer4.SplitterDistance = 120
        Me.SplitContainer4.SplitterWidth = 1
        Me.SplitContainer4.TabIndex = 0
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = "SplitContainer6"
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.SplitContainer13)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.SplitContainer14)
        Me.SplitContainer6.Size = New System.Drawing.Size(120, 132)
        Me.SplitContainer6.SplitterDistance = 56
        Me.SplitContainer6.SplitterWidth = 1
        Me.SplitContainer6.TabIndex = 0
        '
        'SplitContainer13
        '
        Me.SplitContainer13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer13.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer13.Name = "SplitContainer13"
        Me.SplitContainer13.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer13.Panel1
        '
        Me.SplitContainer13.Panel1.Controls.Add(Me.PaneCaption9)
        '
        'SplitContainer13.Panel2
        '
        Me.SplitContainer13.Panel2.Controls.Add(Me.PaneCaption17)
        Me.SplitContainer13.Size = New System.Drawing.Size(56, 132)
        Me.SplitContainer13.SplitterDistance = 63
        Me.SplitContainer13.SplitterWidth = 1
        Me.SplitContainer13.TabIndex = 0
        '
        'PaneCaption9
        '
        Me.PaneCaption9.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption9.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption9.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption9.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption9.Name = "PaneCaption9"
        Me.PaneCaption9.Size = New System.Drawing.Size(56, 61)
        Me.PaneCaption9.TabIndex = 13
        '
        'PaneCaption17
        '
        Me.PaneCaption17.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption17.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption17.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption17.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption17.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption17.Name = "PaneCaption17"
        Me.PaneCaption17.Size = New System.Drawing.Size(56, 68)
        Me.PaneCaption17.TabIndex = 15
        '
        'SplitContainer14
        '
        Me.SplitContainer14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer14.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer14.Name = "SplitContainer14"
        Me.SplitContainer14.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer14.Panel1
        '
        Me.SplitContainer14.Panel1.Controls.Add(Me.PaneCaption18)
        '
        'SplitContainer14.Panel2
        '
        Me.SplitContainer14.Panel2.Controls.Add(Me.PaneCaption10)
        Me.SplitContainer14.Size = New System.Drawing.Size(63, 132)
        Me.SplitContainer14.SplitterDistance = 63
        Me.SplitContainer14.SplitterWidth = 1
        Me.SplitContainer14.TabIndex = 0
        '
        'PaneCaption18
        '
        Me.PaneCaption18.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption18.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption18.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption18.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption18.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption18.Name = "PaneCaption18"
        Me.PaneCaption18.Size = New System.Drawing.Size(63, 63)
        Me.PaneCaption18.TabIndex = 15
        '
        'PaneCaption10
        '
        Me.PaneCaption10.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption10.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption10.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption10.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption10.Name = "PaneCaption10"
        Me.PaneCaption10.Size = New System.Drawing.Size(63, 61)
        Me.PaneCaption10.TabIndex = 13
        '
        'SplitContainer7
        '
        Me.SplitContainer7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer7.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer7.Name = "SplitContainer7"
        '
        'SplitContainer7.Panel1
        '
        Me.SplitContainer7.Panel1.Controls.Add(Me.SplitContainer15)
        '
        'SplitContainer7.Panel2
        '
        Me.SplitContainer7.Panel2.Controls.Add(Me.SplitContainer16)
        Me.SplitContainer7.Size = New System.Drawing.Size(124, 132)
        Me.SplitContainer7.SplitterDistance = 57
        Me.SplitContainer7.SplitterWidth = 1
        Me.SplitContainer7.TabIndex = 0
        '
        'SplitContainer15
        '
        Me.SplitContainer15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer15.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer15.Name = "SplitContainer15"
        Me.SplitContainer15.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer15.Panel1
        '
        Me.SplitContainer15.Panel1.Controls.Add(Me.PaneCaption11)
        '
        'SplitContainer15.Panel2
        '
        Me.SplitContainer15.Panel2.Controls.Add(Me.PaneCaption19)
        Me.SplitContainer15.Size = New System.Drawing.Size(57, 132)
        Me.SplitContainer15.SplitterDistance = 63
        Me.SplitContainer15.SplitterWidth = 1
        Me.SplitContainer15.TabIndex = 0
        '
        'PaneCaption11
        '
        Me.PaneCaption11.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption11.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption11.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption11.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption11.Name = "PaneCaption11"
        Me.PaneCaption11.Size = New System.Drawing.Size(57, 61)
        Me.PaneCaption11.TabIndex = 13
        '
        'PaneCaption19
        '
        Me.PaneCaption19.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption19.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption19.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption19.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption19.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption19.Name = "PaneCaption19"
        Me.PaneCaption19.Size = New System.Drawing.Size(57, 68)
        Me.PaneCaption19.TabIndex = 15
        '
        'SplitContainer16
        '
        Me.SplitContainer16.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer16.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer16.Name = "SplitContainer16"
        Me.SplitContainer16.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer16.Panel1
        '
        Me.SplitContainer16.Panel1.Controls.Add(Me.PaneCaption20)
        '
        'SplitContainer16.Panel2
        '
        Me.SplitContainer16.Panel2.Controls.Add(Me.PaneCaption12)
        Me.SplitContainer16.Size = New System.Drawing.Size(66, 132)
        Me.SplitContainer16.SplitterDistance = 63
        Me.SplitContainer16.SplitterWidth = 1
        Me.SplitContainer16.TabIndex = 0
        '
        'PaneCaption20
        '
        Me.PaneCaption20.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption20.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption20.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption20.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption20.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption20.Name = "PaneCaption20"
        Me.PaneCaption20.Size = New System.Drawing.Size(66, 63)
        Me.PaneCaption20.TabIndex = 15
        '
        'PaneCaption12
        '
        Me.PaneCaption12.Dock = System.Windows.Forms.DockStyle.Top
        Me.PaneCaption12.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption12.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption12.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption12.Name = "PaneCaption12"
        Me.PaneCaption12.Size = New System.Drawing.Size(66, 61)
        Me.PaneCaption12.TabIndex = 13
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblVersion.Location = New System.Drawing.Point(97, 13)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(37, 13)
        Me.lblVersion.TabIndex = 15
        Me.lblVersion.Text = "v4.1.0"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(22, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "All rights reserved."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(22, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(153, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Copyright 2006 SelmeNex."
        '
        'lblBottomVersion
        '
        Me.lblBottomVersion.AutoSize = True
        Me.lblBottomVersion.BackColor = System.Drawing.Color.Transparent
        Me.lblBottomVersion.Location = New System.Drawing.Point(22, 13)
        Me.lblBottomVersion.Name = "lblBottomVersion"
        Me.lblBottomVersion.Size = New System.Drawing.Size(77, 13)
        Me.lblBottomVersion.TabIndex = 3
        Me.lblBottomVersion.Text = "iTradeConnect"
        '
        'PaneCaption4
        '
        Me.PaneCaption4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PaneCaption4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption4.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption4.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption4.Location = New System.Drawing.Point(0, 0)
        Me.PaneCaption4.Name = "PaneCaption4"
        Me.PaneCaption4.Size = New System.Drawing.Size(496, 87)
        Me.PaneCaption4.TabIndex = 14
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(30, 29)
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        '
        'PaneCaptionTopVersion
        '
        Me.PaneCaptionTopVersion.AutoSize = True
        Me.PaneCaptionTopVersion.BackColor = System.Drawing.Color.Transparent
        Me.PaneCaptionTopVersion.Caption = "Version 4.1"
        Me.PaneCaptionTopVersion.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PaneCaptionTopVersion.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaptionTopVersion.Location = New System.Drawing.Point(374, 33)
        Me.PaneCaptionTopVersion.Name = "PaneCaptionTopVersion"
        Me.PaneCaptionTopVersion.Size = New System.Drawing.Size(122, 22)
        Me.PaneCaptionTopVersion.TabIndex = 1
        '
        'frmSplashScreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(496, 303)
        Me.ControlBox = False
        Me.Controls.Add(Me.PaneCaptionTopVersion)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.PaneCaption3)
        Me.Controls.Add(Me.PaneCaptionTitle)
        Me.Controls.Add(Me.PaneCaption1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSplashScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer8.Panel1.ResumeLayout(False)
        Me.SplitContainer8.Panel2.ResumeLayout(False)
        Me.SplitContainer8.ResumeLayout(False)
        Me.SplitContainer9.Panel1.ResumeLayout(False)
        Me.SplitContainer9.Panel2.ResumeLayout(False)
        Me.SplitContainer9.ResumeLayout(False)
        Me.SplitContainer10.Panel1.ResumeLayout(False)
        Me.SplitContainer10.Panel2.ResumeLayout(False)
        Me.SplitContainer10.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        Me.SplitContainer5.ResumeLayout(False)
        Me.SplitContainer11.Panel1.ResumeLayout(False)
        Me.SplitContainer11.Panel2.ResumeLayout(False)
        Me.SplitContainer11.ResumeLayout(False)
        Me.SplitContainer12.Panel1.ResumeLayout(False)
        Me.SplitContainer12.Panel2.ResumeLayout(False)
        Me.SplitContainer12.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        Me.SplitContainer6.ResumeLayout(False)
        Me.SplitContainer13.Panel1.ResumeLayout(False)
        Me.SplitContainer13.Panel2.ResumeLayout(False)
        Me.SplitContainer13.ResumeLayout(False)
        Me.SplitContainer14.Panel1.ResumeLayout(False)
        Me.SplitContainer14.Panel2.ResumeLayout(False)
        Me.SplitContainer14.ResumeLayout(False)
        Me.SplitContainer7.Panel1.ResumeLayout(False)
        Me.SplitContainer7.Panel2.ResumeLayout(False)
        Me.SplitContainer7.ResumeLayout(False)
        Me.SplitContainer15.Panel1.ResumeLayout(False)
        Me.SplitContainer15.Panel2.ResumeLayout(False)
        Me.SplitContainer15.ResumeLayout(False)
        Me.SplitContainer16.Panel1.ResumeLayout(False)
        Me.SplitContainer16.Panel2.ResumeLayout(False)
        Me.SplitContainer16.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PaneCaption1 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaptionTitle As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption3 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents PaneCaption4 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer8 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer9 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer4 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer6 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer7 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer10 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer11 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer12 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer13 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer14 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer15 As System.Windows.Forms.SplitContainer
    Friend WithEvents PaneCaption5 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption13 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption14 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption6 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption7 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption15 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption16 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption8 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption9 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption17 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption18 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption10 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption11 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption19 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents SplitContainer16 As System.Windows.Forms.SplitContainer
    Friend WithEvents PaneCaption20 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PaneCaption12 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblBottomVersion As System.Windows.Forms.Label
    Friend WithEvents PaneCaptionTopVersion As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents lblVersion As System.Windows.Forms.Label
End Class
