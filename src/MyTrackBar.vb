Imports System.Drawing.Drawing2D

' A track bar drawn by the program: rounded border and thumb, tick marks, Text and Value written
' on the bar. Logaritmicity bends the mapping: Value = Minimum + (Maximum - Minimum) * f ^ Logaritmicity
' where f (0..1) is the thumb position. A double click restores DefaultValue.
Public Class MyTrackBar
    Inherits Control

    ''' <summary>
    ''' Raised only from the Value setter, so keys, wheel, mouse, double click and a change of
    ''' Minimum or Maximum all go through it, and only when the clamped value differs from the old
    ''' one.
    ''' </summary>
    Public Event ValueChanged(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Read directly by the geometry and paint code. Each bound's setter pulls the other one along,
    ''' so _Minimum never exceeds _Maximum.
    ''' </summary>
    Private _Minimum As Integer = 0
    Private _Maximum As Integer = 100
    Private _Value As Integer = 0
    Private MouseIsOver As Boolean
    Private Dragging As Boolean

    ' the appearance is read at every paint
    Public Property DefaultValue As Integer
    ''' <summary>
    ''' The keys and the wheel add or subtract these steps, and the Value setter clamps the result,
    ''' so a step past an end stops at that end.
    ''' </summary>
    Public Property SmallChange As UInteger = 1
    Public Property LargeChange As UInteger = 5
    ''' <summary>
    ''' The exponent from thumb fraction to value: 1 is linear, and above 1 gives finer control near
    ''' Minimum. Example: range 0..100, Logaritmicity 2, thumb at half gives 100 * 0.5^2 = 25.
    ''' </summary>
    Public Property Logaritmicity As Single = 1
    Public Property Orientation As Orientation = Orientation.Horizontal
    Public Property TickStyle As TickStyle = TickStyle.BottomRight
    ''' <summary>
    ''' 10 draws 11 marks at fractions 0, 0.1 .. 1. With 0 or less, one mark is drawn at the Minimum
    ''' end.
    ''' </summary>
    Public Property TickCount As Integer = 10   ' number of intervals between the tick marks
    Public Property ShowTextAlways As Boolean   ' False: Text and Value only while the mouse is over
    Public Property BorderRoundRectSize As New Size(8, 8)
    Public Property ThumbRoundRectSize As New Size(12, 12)
    Public Property ColorRectangleBorder As Color = Color.LightGray
    Public Property TextColor As Color = Color.FromArgb(60, 60, 60)
    Public Property ThumbOuterColor As Color = Color.DarkGray

    ''' <summary>
    ''' ResizeRedraw is needed because the whole geometry is derived from Width and Height.
    ''' Selectable lets a click give it focus for the keys.
    ''' </summary>
    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.Selectable, True)
    End Sub

    Public Property Minimum As Integer
        Get
            Return _Minimum
        End Get
        Set(v As Integer)
            _Minimum = v
            If _Maximum < v Then _Maximum = v
            ' Assigning through the setter re-clamps the value into the new range and raises
            ' ValueChanged if it moved. Example: Value 10 with Minimum set to 20 becomes 20.
            Value = _Value
            Invalidate()
        End Set
    End Property

    Public Property Maximum As Integer
        Get
            Return _Maximum
        End Get
        Set(v As Integer)
            _Maximum = v
            If _Minimum > v Then _Minimum = v
            Value = _Value
            Invalidate()
        End Set
    End Property

    ' clamped to Minimum..Maximum; ValueChanged only when it really changes
    Public Property Value As Integer
        Get
            Return _Value
        End Get
        Set(v As Integer)
            ' Clamps before comparing, so setting 150 on 0..100 while already at 100 raises no
            ' event.
            v = Math.Max(_Minimum, Math.Min(_Maximum, v))
            If v = _Value Then Return
            _Value = v
            Invalidate()
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        Invalidate()
    End Sub

    ' ------------------------------------------------------------------ geometry
    ' "along" runs from the Minimum end (left, or bottom when vertical), "across" is the thickness
    Private Function LengthAlong() As Integer
        Return If(Orientation = Orientation.Horizontal, Width, Height)
    End Function

    Private Function LengthAcross() As Integer
        Return If(Orientation = Orientation.Horizontal, Height, Width)
    End Function

    Private Function ThumbLength() As Integer
        ' Half the thickness, at least 8 pixels.
        Return Math.Max(8, LengthAcross() \ 2)
    End Function

    ''' <summary>
    ''' When vertical, the along axis is flipped so a = 0 is the bottom edge, and Height - a - la
    ''' keeps the rectangle extending upward from a.
    ''' </summary>
    Private Function R(a As Single, c As Single, la As Single, lc As Single) As RectangleF
        If Orientation = Orientation.Horizontal Then Return New RectangleF(a, c, la, lc)
        Return New RectangleF(c, Height - a - la, lc, la)
    End Function

    ' centre of the thumb for a position fraction 0..1
    Private Function PosFromFraction(f As Double) As Single
        ' The centre travels with a 2-pixel margin so the thumb never leaves the control. Example:
        ' Width 200, Height 30 gives thumb 15, and the centre runs from 9.5 to 190.5.
        Return CSng(ThumbLength() / 2 + 2 + f * (LengthAlong() - ThumbLength() - 4))
    End Function

    ''' <summary>
    ''' Inverse of the mapping in SetValueFromPoint, so the thumb is drawn where a click would
    ''' produce this value. Example: 0..100, Logaritmicity 2, Value 25 gives 0.25^0.5 = 0.5. Equal
    ''' bounds return 0 instead of dividing by zero.
    ''' </summary>
    Private Function ValueFraction() As Double
        If _Maximum = _Minimum Then Return 0
        Return ((_Value - _Minimum) / (_Maximum - _Minimum)) ^ (1 / Logaritmicity)
    End Function

    Private Sub SetValueFromPoint(p As Point)
        ' Height - Y puts the Minimum end at the bottom, matching R.
        Dim a = If(Orientation = Orientation.Horizontal, p.X, Height - p.Y)
        ' Undoes PosFromFraction. Math.Max(1, ...) keeps the divisor positive when the control is
        ' shorter than the thumb plus margins.
        Dim f = (a - ThumbLength() / 2 - 2) / Math.Max(1, LengthAlong() - ThumbLength() - 4)
        ' A drag past either end stops at Minimum or Maximum.
        f = Math.Max(0, Math.Min(1, f))
        Value = _Minimum + CInt(Math.Round((_Maximum - _Minimum) * f ^ Logaritmicity))
    End Sub

    ''' <summary>
    ''' The corner ellipse is limited to the rectangle's size. An empty size or rectangle falls back
    ''' to a plain rectangle.
    ''' </summary>
    Private Shared Function RoundRect(r As RectangleF, s As Size) As GraphicsPath
        Dim gp As New GraphicsPath
        Dim w = Math.Min(s.Width, r.Width), h = Math.Min(s.Height, r.Height)
        If w <= 0 OrElse h <= 0 Then gp.AddRectangle(r) : Return gp
        gp.AddArc(r.X, r.Y, w, h, 180, 90)
        gp.AddArc(r.Right - w, r.Y, w, h, 270, 90)
        gp.AddArc(r.Right - w, r.Bottom - h, w, h, 0, 90)
        gp.AddArc(r.X, r.Bottom - h, w, h, 90, 90)
        gp.CloseFigure()
        Return gp
    End Function

    ' ------------------------------------------------------------------ drawing
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim c = LengthAcross(), t = ThumbLength()
        Dim a0 = PosFromFraction(0), a1 = PosFromFraction(1)
        Dim rc As RectangleF
        ' Drawn at Width - 1 and Height - 1 so the pen's right and bottom edges stay inside the
        ' client area.
        Using gp = RoundRect(New RectangleF(0, 0, Width - 1, Height - 1), BorderRoundRectSize), p As New Pen(ColorRectangleBorder)
            g.DrawPath(p, gp)
        End Using
        Using p As New Pen(ForeColor, 2)
            ' The track runs between the thumb centres at fractions 0 and 1, so the ticks and the
            ' thumb line up with it.
            rc = R(a0, c / 2.0F, a1 - a0, 0)
            g.DrawLine(p, rc.Left, rc.Top, rc.Right, rc.Bottom)
            p.Width = 1
            ' Marks 4 pixels long, 3 pixels inside the top or left edge, or from c - 7 to c - 3 on
            ' the other side.
            For i = 0 To Math.Max(TickCount, 0)
                Dim a = PosFromFraction(If(TickCount > 0, i / TickCount, 0))
                If TickStyle = TickStyle.TopLeft OrElse TickStyle = TickStyle.Both Then
                    rc = R(a, 3, 0, 4) : g.DrawLine(p, rc.Left, rc.Top, rc.Right, rc.Bottom)
                End If
                If TickStyle = TickStyle.BottomRight OrElse TickStyle = TickStyle.Both Then
                    rc = R(a, c - 7, 0, 4) : g.DrawLine(p, rc.Left, rc.Top, rc.Right, rc.Bottom)
                End If
            Next
        End Using
        ' While dragging, the text stays even after the pointer leaves the control.
        If ShowTextAlways OrElse MouseIsOver OrElse Dragging Then
            ' Text at the Minimum end (top when vertical), the value at the other end
            Dim box As New RectangleF(4, 2, Width - 8, Height - 4)
            Dim horiz = (Orientation = Orientation.Horizontal)
            Using b As New SolidBrush(TextColor), sf As New StringFormat
                sf.Alignment = If(horiz, StringAlignment.Near, StringAlignment.Center)
                sf.LineAlignment = If(horiz, StringAlignment.Center, StringAlignment.Near)
                g.DrawString(Text, Font, b, box, sf)
                ' The value goes at the far end: right when horizontal, bottom when vertical.
                If horiz Then sf.Alignment = StringAlignment.Far Else sf.LineAlignment = StringAlignment.Far
                g.DrawString(_Value.ToString, Font, b, box, sf)
            End Using
        End If
        ' Across, the thumb spans from 2 to c - 3. Along, it is centred on the value's position.
        rc = R(PosFromFraction(ValueFraction()) - t / 2.0F, 2, t, c - 5)
        Using gp = RoundRect(rc, ThumbRoundRectSize), b As New SolidBrush(ThumbOuterColor)
            g.FillPath(b, gp)
        End Using
        ' The white fill 2 pixels inside leaves a ring of ThumbOuterColor.
        rc.Inflate(-2, -2)
        Using gp = RoundRect(rc, ThumbRoundRectSize)
            g.FillPath(Brushes.White, gp)
        End Using
    End Sub

    ' ------------------------------------------------------------------ mouse and keys
    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button <> MouseButtons.Left Then Return
        ' Takes focus so the keys then move this bar. The click jumps the thumb to the pointer at
        ' once.
        Focus()
        Dragging = True
        SetValueFromPoint(e.Location)
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Dragging Then SetValueFromPoint(e.Location)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' Repaints so the text hides again if the mouse is no longer over the control.
        Dragging = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnDoubleClick(e)
        ' The second press of a double click sets Dragging before this event arrives. Clearing it
        ' keeps later moves from pulling the value away from DefaultValue.
        Dragging = False
        Value = DefaultValue
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        MouseIsOver = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        MouseIsOver = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        MyBase.OnMouseWheel(e)
        ' Math.Sign makes each wheel event one SmallChange, whatever the size of Delta.
        Value += Math.Sign(e.Delta) * SmallChange
    End Sub

    ' PageUp, PageDown, End, Home and the arrows (codes 33..40) belong to the track bar
    Protected Overrides Function IsInputKey(k As Keys) As Boolean
        ' Without this, the arrow keys would move focus to another control instead of reaching
        ' OnKeyDown.
        Dim code = k And Keys.KeyCode
        Return (code >= Keys.PageUp AndAlso code <= Keys.Down) OrElse MyBase.IsInputKey(k)
    End Function

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        Select Case e.KeyCode
            ' Left and Down both decrease the value, matching the Minimum end at the left and at
            ' the bottom.
            Case Keys.Left, Keys.Down : Value -= SmallChange
            Case Keys.Right, Keys.Up : Value += SmallChange
            Case Keys.PageDown : Value -= LargeChange
            Case Keys.PageUp : Value += LargeChange
            Case Keys.Home : Value = _Minimum
            Case Keys.End : Value = _Maximum
        End Select
    End Sub

End Class
