''' <summary>
''' The pop-up the notifiers use: a borderless skinned window above the task bar with a title, a text (and, for
''' updates, a link text), a close button, and a timer that shows it, keeps it and hides it again.
''' </summary>
Public Class TaskBarNotifier
    Inherits System.Windows.Forms.Form

    Public Event CloseButtonClick As EventHandler
    Public Event TitleClick As EventHandler
    Public Event TextClick As EventHandler

    ''' <summary>
    ''' The timer acts only in the Visible state. ShowUpdate sets it, and a hide by the timer or the
    ''' close button sets Hidden.
    ''' </summary>
    Private Enum TaskbarStates
        Hidden
        Appearing
        Visible
        Disappearing
    End Enum

    Private mbmpBackground As Bitmap
    Private mbmpClose As Bitmap
    Private mpntClose As Point
    Private mstrTitle As String = ""
    Private mstrContent As String = ""
    Private mstrUpdate As String = ""
    ''' <summary>
    ''' These are the durations from the last ShowUpdate call. The stay time sets the timer
    ''' interval.
    ''' </summary>
    Private mintShowMs, mintStayMs, mintHideMs As Integer
    Private mobjState As TaskbarStates = TaskbarStates.Hidden
    ''' <summary>
    ''' This is set while the pointer is over the window. It switches the text to the hover colours
    ''' and, with KeepVisibleOnMouseOver, holds the window open past its stay time.
    ''' </summary>
    Private mbolMouseOver As Boolean
    Private WithEvents mtmrNotifier As New Timer

    ''' <summary>
    ''' These are client coordinates set by the caller. An empty rectangle contains no point, so
    ''' until one is set nothing is drawn there and no click lands there.
    ''' </summary>
    Public TitleRectangle As Rectangle
    Public TextRectangle As Rectangle
    Public TextUpdateRectangle As Rectangle
    Public CloseButtonClickEnabled As Boolean = True
    Public TitleClickEnabled As Boolean
    Public TextClickEnabled As Boolean = True
    Public DrawTextFocusRect As Boolean
    Public KeepVisibleOnMouseOver As Boolean = True
    Public ReShowOnMouseOver As Boolean
    Public NormalTitleColor As Color = Color.White
    Public HoverTitleColor As Color = Color.White
    Public NormalContentColor As Color = Color.Black
    Public HoverContentColor As Color = Color.Blue

    ''' <summary>
    ''' The window is borderless, has no taskbar button and is placed by ShowUpdate. It stays 250 by
    ''' 150 unless a background bitmap gives it another size.
    ''' </summary>
    Public Sub New()
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        TopMost = True
        Size = New Size(250, 150)
    End Sub

    ''' <summary>Runs or stops the notifier's timer (it shows, keeps and hides the window).</summary>
    Public Property NotifierTimer() As Boolean
        Get
            Return mtmrNotifier.Enabled
        End Get
        Set(ByVal value As Boolean)
            mtmrNotifier.Enabled = value
        End Set
    End Property

    Public Sub SetBackgroundBitmap(ByVal bmpBackground As Bitmap, ByVal clrTransparent As Color)
        mbmpBackground = bmpBackground
        BackgroundImage = bmpBackground
        ' A 1-pixel-wide placeholder bitmap leaves the size alone, and OnPaint then fills the
        ' window with a plain colour instead.
        If bmpBackground.Width > 1 Then Size = bmpBackground.Size
    End Sub

    Public Sub SetCloseBitmap(ByVal bmpClose As Bitmap, ByVal pntPosition As Point)
        mbmpClose = bmpClose
        mpntClose = pntPosition
    End Sub

    Public Overloads Sub Show(ByVal strTitle As String, ByVal strContent As String, ByVal intShowMs As Integer, ByVal intStayMs As Integer, ByVal intHideMs As Integer)
        ' An empty update text means no link line is drawn.
        ShowUpdate(strTitle, strContent, "", intShowMs, intStayMs, intHideMs)
    End Sub

    Public Sub ShowUpdate(ByVal strTitle As String, ByVal strContent As String, ByVal strUpdate As String, ByVal intShowMs As Integer, ByVal intStayMs As Integer, ByVal intHideMs As Integer)
        mstrTitle = strTitle
        mstrContent = strContent
        mstrUpdate = strUpdate
        mintShowMs = intShowMs
        mintStayMs = intStayMs
        mintHideMs = intHideMs
        Dim rctArea As Rectangle = Screen.PrimaryScreen.WorkingArea
        ' The window is placed in the bottom-right corner of the primary screen's working area
        ' with a 2-pixel margin. For example, a 1920 by 1040 working area and a 250 by 150 window
        ' give (1668, 888).
        Location = New Point(rctArea.Right - Width - 2, rctArea.Bottom - Height - 2)
        ' The state becomes Visible before the window is shown, so the next tick can hide it.
        mobjState = TaskbarStates.Visible
        MyBase.Show()
        Invalidate()
        ' A timer interval must be positive, so a stay time of 0 or less becomes 1 millisecond.
        mtmrNotifier.Interval = Math.Max(1, intStayMs)
        mtmrNotifier.Enabled = True
    End Sub

    Private Function CloseRectangle() As Rectangle
        ' With no close bitmap, the hit area is a 12 by 12 square 4 pixels from the top and right
        ' edges. A bitmap is given at least 12 by 12, so a tiny image still has a usable target.
        If mbmpClose Is Nothing Then Return New Rectangle(Width - 16, 4, 12, 12)
        Return New Rectangle(mpntClose, New Size(Math.Max(mbmpClose.Width, 12), Math.Max(mbmpClose.Height, 12)))
    End Function

    Private Sub mtmrNotifier_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mtmrNotifier.Tick
        ' While the mouse is held over the window, the timer keeps running and checks again each
        ' interval until the pointer has left.
        If mobjState = TaskbarStates.Visible AndAlso Not (KeepVisibleOnMouseOver AndAlso mbolMouseOver) Then
            mobjState = TaskbarStates.Hidden
            mtmrNotifier.Enabled = False
            Hide()
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' The plain fill stands in for a missing or placeholder background.
        If mbmpBackground Is Nothing OrElse mbmpBackground.Width <= 1 Then e.Graphics.Clear(Color.LightSteelBlue)
        ' The close image is drawn only while close clicks are enabled, so a hidden button can't
        ' be clicked.
        If mbmpClose IsNot Nothing AndAlso CloseButtonClickEnabled Then e.Graphics.DrawImage(mbmpClose, CloseRectangle())
        Using fntTitle As New Font(Font, FontStyle.Bold)
            TextRenderer.DrawText(e.Graphics, mstrTitle, fntTitle, TitleRectangle, IIf(mbolMouseOver, HoverTitleColor, NormalTitleColor), TextFormatFlags.WordBreak)
        End Using
        TextRenderer.DrawText(e.Graphics, mstrContent, Font, TextRectangle, IIf(mbolMouseOver, HoverContentColor, NormalContentColor), TextFormatFlags.WordBreak)
        If mstrUpdate <> "" Then
            Using fntLink As New Font(Font, FontStyle.Underline)
                TextRenderer.DrawText(e.Graphics, mstrUpdate, fntLink, TextUpdateRectangle, Color.Blue, TextFormatFlags.WordBreak)
            End Using
        End If
        If DrawTextFocusRect AndAlso mbolMouseOver Then ControlPaint.DrawFocusRectangle(e.Graphics, TextRectangle)
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        mbolMouseOver = True
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        mbolMouseOver = False
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' The close button takes priority over the title, and the title over the text. The window
        ' is hidden and the timer stopped before CloseButtonClick is raised. A click on the update
        ' link counts as a text click.
        If CloseButtonClickEnabled AndAlso CloseRectangle().Contains(e.Location) Then
            mobjState = TaskbarStates.Hidden
            mtmrNotifier.Enabled = False
            Hide()
            RaiseEvent CloseButtonClick(Me, EventArgs.Empty)
        ElseIf TitleClickEnabled AndAlso TitleRectangle.Contains(e.Location) Then
            RaiseEvent TitleClick(Me, EventArgs.Empty)
        ElseIf TextClickEnabled AndAlso (TextRectangle.Contains(e.Location) OrElse TextUpdateRectangle.Contains(e.Location)) Then
            RaiseEvent TextClick(Me, EventArgs.Empty)
        End If
    End Sub
End Class
