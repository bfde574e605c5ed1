Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace Global.CalnoRix.Windows.Control.Base

    ''' <summary>A caption bar: its Caption drawn over a gradient from InactiveGradientHighColor to InactiveGradientLowColor.</summary>
    Public Class PaneCaption
        Inherits UserControl

        ''' <summary>
        ''' Default caption text; OnPaint passes it to TextRenderer.DrawText, so the bar starts with
        ''' no text.
        ''' </summary>
        Private mstrCaption As String = ""
        ''' <summary>
        ''' Top and bottom colours of the default gradient. The InactiveGradientHighColor and
        ''' InactiveGradientLowColor setters replace them and repaint.
        ''' </summary>
        Private mclrHigh As Color = Color.FromArgb(90, 135, 215)
        Private mclrLow As Color = Color.FromArgb(3, 55, 145)
        Private mclrText As Color = Color.White

        Public Sub New()
            ' UserPaint with AllPaintingInWmPaint makes OnPaint draw the whole control, background
            ' included, in one pass. OptimizedDoubleBuffer draws it off-screen first, so the
            ' gradient does not flicker. ResizeRedraw repaints after every resize, which matters
            ' because the gradient is stretched over the whole client area and would otherwise be
            ' left at its old size.
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            ' Starting height of the bar. It is a plain Height and can be changed by docking or by
            ' the designer.
            Height = 20
        End Sub

        <Category("Appearance")> _
        Public Property Caption() As String
            Get
                Return mstrCaption
            End Get
            Set(ByVal value As String)
                mstrCaption = value
                ' Each setter calls Invalidate, so a new value shows at the next paint without the
                ' caller refreshing the control.
                Invalidate()
            End Set
        End Property

        <Category("Appearance")> _
        Public Property InactiveGradientHighColor() As Color
            Get
                Return mclrHigh
            End Get
            Set(ByVal value As Color)
                mclrHigh = value
                Invalidate()
            End Set
        End Property

        <Category("Appearance")> _
        Public Property InactiveGradientLowColor() As Color
            Get
                Return mclrLow
            End Get
            Set(ByVal value As Color)
                mclrLow = value
                Invalidate()
            End Set
        End Property

        <Category("Appearance")> _
        Public Property InactiveTextColor() As Color
            Get
                Return mclrText
            End Get
            Set(ByVal value As Color)
                mclrText = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            ' A LinearGradientBrush cannot be built on a rectangle with no width or height, so a
            ' collapsed bar skips its own drawing and only the base paint runs.
            If Width > 0 AndAlso Height > 0 Then
                Using objBrush As New LinearGradientBrush(ClientRectangle, mclrHigh, mclrLow, LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(objBrush, ClientRectangle)
                End Using
                ' The text area starts 4 pixels in from the left and ends at the right edge, so at
                ' Width 200 it spans x 4 to 200. The text is centred vertically and ends in an
                ' ellipsis when it is wider than that.
                TextRenderer.DrawText(e.Graphics, mstrCaption, Font, New Rectangle(4, 0, Width - 4, Height), mclrText, _
                    TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            End If
            ' The base call raises the Paint event after the gradient and text are drawn, so
            ' handlers attached to this control draw on top of them.
            MyBase.OnPaint(e)
        End Sub
    End Class
End Namespace
