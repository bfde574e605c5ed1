' Drives a code-update window. The host passes a CR number, user ID and date through write-only
' properties, and Load copies the first two into the status strip, selects Live mode and hides the
' progress bar. A download running elsewhere reports through ChangeTexts, which turns byte counts
' into KB text and a percent on the bar. When the download ends, DownloadComplete either shows a
' failure message and re-enables the buttons, or switches the bar to marquee and starts
' UpdateWorker for the update step. These methods set control properties directly, so callers on
' another thread must marshal to the UI thread first.
Imports CalnoRix.Utilities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCodeUpdates
    Inherits System.Windows.Forms.Form

    Dim whereToSave As String
    Dim URL As String
    Dim bolError As Boolean
    Private mstrCRNumber As String
    Private mstrUserID As String
    Private mstrDate As Date
    Private mstrDatabaseName As String
    Private dtExcelList As DataTable
    ''' <summary>
    ''' Text shown after "Downloading  : " by ChangeTexts; it starts empty, so the label shows no
    ''' file name until it is assigned.
    ''' </summary>
    Private mstrDownloadingFileNameInfo As String = ""
    Private mstrImportFilePath As String = ""
    Private mstrImportCASCCode As String = ""
    Private mstrImportCountryCode As String = ""
    Private mstrImportCPCCode As String = ""
    Private mstrImportHSCode As String = ""
    Private mstrImportPortCode As String = ""
    Private mstrImportSGPlaceCode As String = ""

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCodeUpdates))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TradeEProgressBar = New System.Windows.Forms.ProgressBar
        Me.txtFileName = New System.Windows.Forms.TextBox
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.lblStatusinfo = New System.Windows.Forms.Label
        Me.lblDownload = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.PaneCaption4 = New CalnoRix.Windows.Control.Base.PaneCaption
        Me.DownloadWorker = New System.ComponentModel.BackgroundWorker
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.sbarBackup = New System.Windows.Forms.StatusStrip
        Me.tsCRNumber = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsUserID = New System.Windows.Forms.ToolStripStatusLabel
        Me.tsDateTime = New System.Windows.Forms.ToolStripStatusLabel
        Me.UpdateWorker = New System.ComponentModel.BackgroundWorker
        Me.OpenFiledlg = New System.Windows.Forms.OpenFileDialog
        Me.rbLive = New System.Windows.Forms.RadioButton
        Me.rbManual = New System.Windows.Forms.RadioButton
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sbarBackup.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(87, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "File to download:"
        Me.Label1.Visible = False
        '
        'TradeEProgressBar
        '
        Me.TradeEProgressBar.Location = New System.Drawing.Point(12, 100)
        Me.TradeEProgressBar.Name = "TradeEProgressBar"
        Me.TradeEProgressBar.Size = New System.Drawing.Size(495, 23)
        Me.TradeEProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.TradeEProgressBar.TabIndex = 3
        '
        'txtFileName
        '
        Me.txtFileName.Location = New System.Drawing.Point(109, 15)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(74, 20)
        Me.txtFileName.TabIndex = 4
        Me.txtFileName.Visible = False
        '
        'btnUpdate
        '
        Me.btnUpdate.Location = New System.Drawing.Point(364, 29)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(83, 23)
        Me.btnUpdate.TabIndex = 5
        Me.btnUpdate.Text = "&Update Now"
        Me.btnUpdate.UseVisualStyleBackColor = True
        '
        'lblStatusinfo
        '
        Me.lblStatusinfo.AutoSize = True
        Me.lblStatusinfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblStatusinfo.Location = New System.Drawing.Point(12, 129)
        Me.lblStatusinfo.Name = "lblStatusinfo"
        Me.lblStatusinfo.Size = New System.Drawing.Size(91, 13)
        Me.lblStatusinfo.TabIndex = 6
        Me.lblStatusinfo.Text = "Download Status:"
        '
        'lblDownload
        '
        Me.lblDownload.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblDownload.Location = New System.Drawing.Point(12, 63)
        Me.lblDownload.Name = "lblDownload"
        Me.lblDownload.Size = New System.Drawing.Size(495, 33)
        Me.lblDownload.TabIndex = 7
        Me.lblDownload.Text = "Downloading:"
        '
        'btnCancel
        '
        Me.btnCancel.Enabled = False
        Me.btnCancel.Location = New System.Drawing.Point(453, 30)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(54, 22)
        Me.btnCancel.TabIndex = 9
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'PaneCaption4
        '
        Me.PaneCaption4.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.PaneCaption4.InactiveGradientHighColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption4.InactiveGradientLowColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.PaneCaption4.Location = New System.Drawing.Point(-1, -2)
        Me.PaneCaption4.Name = "PaneCaption4"
        Me.PaneCaption4.Size = New System.Drawing.Size(520, 163)
        Me.PaneCaption4.TabIndex = 16
        '
        'DownloadWorker
        '
        Me.DownloadWorker.WorkerReportsProgress = True
        Me.DownloadWorker.WorkerSupportsCancellation = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 7)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(55, 52)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 17
        Me.PictureBox1.TabStop = False
        '
        'sbarBackup
        '
        Me.sbarBackup.BackColor = System.Drawing.SystemColors.Control
        Me.sbarBackup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsCRNumber, Me.tsUserID, Me.tsDateTime})
        Me.sbarBackup.Location = New System.Drawing.Point(0, 164)
        Me.sbarBackup.Name = "sbarBackup"
        Me.sbarBackup.Size = New System.Drawing.Size(519, 22)
        Me.sbarBackup.TabIndex = 18
        '
        'tsCRNumber
        '
        Me.tsCRNumber.Margin = New System.Windows.Forms.Padding(0, 0, 30, 0)
        Me.tsCRNumber.Name = "tsCRNumber"
        Me.tsCRNumber.Size = New System.Drawing.Size(61, 22)
        Me.tsCRNumber.Text = "CR Number"
        '
        'tsUserID
        '
        Me.tsUserID.Margin = New System.Windows.Forms.Padding(0, 0, 30, 0)
        Me.tsUserID.Name = "tsUserID"
        Me.tsUserID.Size = New System.Drawing.Size(43, 22)
        Me.tsUserID.Text = "User ID"
        '
        'tsDateTime
        '
        Me.tsDateTime.Margin = New System.Windows.Forms.Padding(0, 0, 100, 0)
        Me.tsDateTime.Name = "tsDateTime"
        Me.tsDateTime.Size = New System.Drawing.Size(52, 22)
        Me.tsDateTime.Text = "DateTime"
        '
        'UpdateWorker
        '
        Me.UpdateWorker.WorkerReportsProgress = True
        Me.UpdateWorker.WorkerSupportsCancellation = True
        '
        'OpenFiledlg
        '
        Me.OpenFiledlg.Filter = "Excel Files|*.xls"
        Me.OpenFiledlg.Multiselect = True
        Me.OpenFiledlg.RestoreDirectory = True
        Me.OpenFiledlg.ShowHelp = True
        Me.OpenFiledlg.Title = "Select File(s) to Import  ..."
        '
        'rbLive
        '
        Me.rbLive.AutoSize = True
        Me.rbLive.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbLive.Location = New System.Drawing.Point(313, 32)
        Me.rbLive.Name = "rbLive"
        Me.rbLive.Size = New System.Drawing.Size(45, 17)
        Me.rbLive.TabIndex = 20
        Me.rbLive.TabStop = True
        Me.rbLive.Text = "Live"
        Me.rbLive.UseVisualStyleBackColor = False
        '
        'rbManual
        '
        Me.rbManual.AutoSize = True
        Me.rbManual.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.rbManual.ForeColor = System.Drawing.Color.Black
        Me.rbManual.Location = New System.Drawing.Point(247, 32)
        Me.rbManual.Name = "rbManual"
        Me.rbManual.Size = New System.Drawing.Size(60, 17)
        Me.rbManual.TabIndex = 21
        Me.rbManual.TabStop = True
        Me.rbManual.Text = "Manual"
        Me.rbManual.UseVisualStyleBackColor = False
        '
        'frmCodeUpdates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(519, 186)
        Me.Controls.Add(Me.rbManual)
        Me.Controls.Add(Me.rbLive)
        Me.Controls.Add(Me.sbarBackup)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblDownload)
        Me.Controls.Add(Me.lblStatusinfo)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.TradeEProgressBar)
        Me.Controls.Add(Me.PaneCaption4)
        Me.Controls.Add(Me.txtFileName)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmCodeUpdates"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Online Code Maintenance Update"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sbarBackup.ResumeLayout(False)
        Me.sbarBackup.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TradeEProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents lblStatusinfo As System.Windows.Forms.Label
    Friend WithEvents lblDownload As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents PaneCaption4 As CalnoRix.Windows.Control.Base.PaneCaption
    Friend WithEvents DownloadWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents sbarBackup As System.Windows.Forms.StatusStrip
    Friend WithEvents tsCRNumber As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsUserID As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsDateTime As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents UpdateWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents OpenFiledlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents rbLive As System.Windows.Forms.RadioButton
    Friend WithEvents rbManual As System.Windows.Forms.RadioButton

#Region "Events"
    'Declare the events
    Public Event FileDownloadComplete As FileDownloadCompleteEventHandler
    Public Event FileDownloadCancel As FileDownloadCancelEventHandler
    Public Event FileDownloadFailed As FileDownloadFailedEventHandler
#End Region

#Region "Public Routines and Functions"
    ''' <summary>
    ''' Set the CR Number of the Main Version
    ''' </summary>
    ''' <value>Host CR Number value</value>
    ''' <remarks></remarks>
    Public WriteOnly Property DisplayCRNumber() As String
        Set(ByVal value As String)
            ' Set these properties before the form is shown, because Load copies mstrCRNumber and
            ' mstrUserID into the status strip once and later assignments do not change the
            ' labels.
            mstrCRNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Set the User ID of the Main Version
    ''' </summary>
    ''' <value>String Host UserID Value</value>
    ''' <remarks></remarks>
    Public WriteOnly Property DisplayUserID() As String
        Set(ByVal value As String)
            mstrUserID = value
        End Set
    End Property

    ''' <summary>
    ''' Set the Date and Time of the Main Verison.
    ''' </summary>
    ''' <value>Host Date time value</value>
    ''' <remarks></remarks>
    Public WriteOnly Property DisplayDateTime() As Date
        Set(ByVal value As Date)
            mstrDate = value
        End Set
    End Property

    ''' <summary>
    ''' Trigger once Downlaod File is completed
    ''' </summary>
    ''' <param name="cancelled">If true, file downloaded is cancelled. If false, the file download is completed successfully</param>
    ''' <remarks></remarks>
    Public Sub DownloadComplete(ByVal cancelled As Boolean)
        ' On cancellation the worker is asked to stop and then the field is cleared. Because the
        ' field is WithEvents, assigning Nothing also detaches any Handles-based handlers from the
        ' old worker, and any later use of DownloadWorker needs a new instance.
        If (cancelled = True) Then
            'Cancel the download worker
            Me.DownloadWorker.CancelAsync()
            'Set the download worker = nothing
            Me.DownloadWorker = Nothing

            lblStatusinfo.Text = "Download Status :" & vbCrLf & _
                                 "Due to a Server problem, code updates have failed. Please Try later."
            lblStatusinfo.ForeColor = System.Drawing.Color.Red
            lblStatusinfo.Update()
            ' The bar is reset to 0 and hidden so the next attempt starts empty, and both buttons
            ' are enabled again so the user can retry or close.
            TradeEProgressBar.Value = 0
            lblDownload.Text = ""
            TradeEProgressBar.Visible = False
            btnUpdate.Enabled = True
            btnCancel.Enabled = True
        Else
            'Change the style of the Progress bar
            TradeEProgressBar.Value = 0
            ' Marquee style ignores Value and animates continuously, since nothing here reports a
            ' percentage for the update step.
            TradeEProgressBar.Style = ProgressBarStyle.Marquee
            TradeEProgressBar.Update()
            lblDownload.Text = ""
            btnUpdate.Enabled = False
            btnCancel.Enabled = False
            lblStatusinfo.Text = "Code Updates Processing...Please wait..."
            Me.Invalidate()
            UpdateWorker.WorkerReportsProgress = True
            UpdateWorker.WorkerSupportsCancellation = True
            ' RunWorkerAsync throws InvalidOperationException if UpdateWorker is already busy;
            ' disabling both buttons above keeps this form from starting a second run while one is
            ' active.
            UpdateWorker.RunWorkerAsync()
        End If

    End Sub
    ''' <summary>
    ''' Triggers when progress is changed and change the content
    ''' </summary>
    ''' <param name="length">Total length of file being downloaded</param>
    ''' <param name="position">Current Position of file </param>
    ''' <param name="percent">Percentage of File that is downloaded</param>
    ''' <param name="speed">Downloading Speed</param>
    ''' <remarks></remarks>
    Public Sub ChangeTexts(ByVal length As Long, ByVal position As Integer, ByVal percent As Integer, ByVal speed As Double)
        lblDownload.Text = "Downloading  : " & mstrDownloadingFileNameInfo
        ' Sizes are bytes divided by 1024 and rounded to two places. For example, length 2097152,
        ' position 524288 and percent 25 give "Downloaded  : 512 KB of 2048KB (25%)".
        lblStatusinfo.Text = "Downloaded  : " & Math.Round(position / 1024, 2) & _
                             " KB of " & Math.Round(length / 1024, 2) & _
                             "KB (" & percent & "%)"
        ' The bar keeps its default 0 to 100 range, so a percent outside that range raises
        ' ArgumentOutOfRangeException.
        TradeEProgressBar.Value = percent
    End Sub

#End Region


#Region "ChooseDir"

    ''' <summary>
    ''' Read from the registry when the form is constructed, because field initializers run before
    ''' InitializeComponent in New.
    ''' </summary>
    Private mstrDatabasePath As String = CalnoRixRegReader.getDatabaseDirectory

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Form Load Events"

    Private Sub frmCodeUpdates_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        tsCRNumber.Text = mstrCRNumber

        tsUserID.Text = mstrUserID

        ' Shows the moment the form loads, converted to text with the current culture, rather than
        ' the value passed through DisplayDateTime.
        tsDateTime.Text = Date.Now

        ' Live is the default mode each time the form loads.
        rbLive.Checked = True

        If rbLive.Checked = True Then
            rbManual.Checked = False
        End If

        ' Stored upper-cased, whatever case the registry reader returns.
        mstrDatabaseName = UCase(CalnoRixRegReader.getDatabaseName)

        'Opening message
        lblStatusinfo.Text = "To Click Update Now button to start Live Updates."
        lblDownload.Text = ""
        btnUpdate.Enabled = True
        btnCancel.Enabled = True

        'hide progress bar
        TradeEProgressBar.Visible = False
    End Sub

#End Region
End Class
