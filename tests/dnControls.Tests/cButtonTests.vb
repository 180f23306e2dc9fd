Imports System.Reflection
Imports dnControls

' Each test shows a cButton on a real Form and reads back from the screen what it drew.
Public Class cButtonTests
    Private Const WM_LBUTTONDOWN As Integer = &H201, WM_LBUTTONUP As Integer = &H202

    ''' <summary>
    ''' Adds a fresh cButton, sizes the form's client area to the button's own size, and pumps
    ''' messages ten times with 20 ms pauses so the window is shown and painted before any
    ''' screenshot is taken.
    ''' </summary>
    Private Shared Function ShowButton(form As Form) As cButton
        Dim button As New cButton()
        form.Controls.Add(button)
        form.ClientSize = button.Size
        form.Show()
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
        Return button
    End Function

    ' What is on the screen over the control right now, with no Paint in between.
    Private Shared Function Shot(button As cButton) As Bitmap
        Dim bmp As New Bitmap(button.Width, button.Height)
        Using g As Graphics = Graphics.FromImage(bmp)
            ' Copies the button's screen area, so the result is correct only while the form is
            ' visible and nothing covers it.
            g.CopyFromScreen(button.PointToScreen(Point.Empty), Point.Empty, button.Size)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Compares every pixel of a against b; callers pass two shots of the same button, so both
    ''' bitmaps have the same size.
    ''' </summary>
    Private Shared Function Same(a As Bitmap, b As Bitmap) As Boolean
        For y As Integer = 0 To a.Height - 1
            For x As Integer = 0 To a.Width - 1
                If a.GetPixel(x, y) <> b.GetPixel(x, y) Then Return False
            Next
        Next
        Return True
    End Function

    ' The face is a vertical gradient, so a row inside the border that is not of one colour holds text.
    Private Shared Function HasText(bmp As Bitmap) As Boolean
        ' Skips the outer row on each side and starts at column 2, comparing each pixel with
        ' column 1 of its own row; a gradient changes only from row to row, so any difference
        ' within a row must come from text.
        For y As Integer = 1 To bmp.Height - 2
            For x As Integer = 2 To bmp.Width - 2
                If bmp.GetPixel(x, y) <> bmp.GetPixel(1, y) Then Return True
            Next
        Next
        Return False
    End Function

    Private Shared Function HasFace(bmp As Bitmap) As Boolean
        ' With a vertical gradient, the top and bottom inner rows differ; a flat or unpainted area
        ' gives equal colours.
        Return bmp.GetPixel(1, 1) <> bmp.GetPixel(1, bmp.Height - 2)
    End Function

    ' Runs a protected member of the control, as the window system does when the mouse acts on it.
    Private Shared Sub Raise(button As cButton, member As String, arg As Object)
        ' Looks the member up on Control with NonPublic so that protected members such as
        ' OnMouseEnter and WndProc can be called.
        GetType(Control).GetMethod(member, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(button, {arg})
    End Sub

    Private Shared Function Message(button As cButton, msg As Integer) As Message
        ' lParam packs y into the high word and x into the low one, so 20 << 16 Or 20 = 1310740
        ' puts the cursor at (20, 20); wParam 1 marks the left button as down.
        Return System.Windows.Forms.Message.Create(button.Handle, msg, New IntPtr(1), New IntPtr(20 << 16 Or 20))
    End Function

    <Fact>
    Public Sub Shown_PaintsFaceWithButtonCaption()
        Using form As New Form()
            Dim button = ShowButton(form)
            Dim bmp = Shot(button)
            Assert.Equal("Button", button.Caption)
            Assert.True(HasFace(bmp))
            Assert.True(HasText(bmp))
        End Using
    End Sub

    <Fact>
    Public Sub Caption_RedrawsAtOnce_AndNothingDrawsNoText()
        Using form As New Form()
            Dim button = ShowButton(form)
            Dim before = Shot(button)
            button.Caption = "Other caption"
            ' No message pumping happens between the setter and the shot, so the new caption must
            ' already have been drawn.
            Dim after = Shot(button)
            Assert.False(Same(before, after))
            Assert.True(HasText(after))

            button.Caption = Nothing
            Dim blank = Shot(button)
            Assert.Null(button.Caption)
            Assert.True(HasFace(blank))
            Assert.False(HasText(blank))
        End Using
    End Sub

    <Fact>
    Public Sub MouseEnter_ShowsHoverLook_MouseLeave_RestoresNormal()
        Using form As New Form()
            Dim button = ShowButton(form)
            Dim normal = Shot(button)
            Raise(button, "OnMouseEnter", EventArgs.Empty)
            ' The hover look must be on screen as soon as OnMouseEnter returns.
            Assert.False(Same(normal, Shot(button)))
            Raise(button, "OnMouseLeave", EventArgs.Empty)
            Assert.True(Same(normal, Shot(button)))
        End Using
    End Sub

    <Fact>
    Public Sub MouseDown_ShowsPressedLook_MouseUp_ReturnsToHoverAndClicks()
        Using form As New Form()
            Dim button = ShowButton(form)
            Dim clicks As Integer
            AddHandler button.Click, Sub() clicks += 1
            Dim normal = Shot(button)
            Raise(button, "OnMouseEnter", EventArgs.Empty)
            Dim hover = Shot(button)

            Raise(button, "WndProc", Message(button, WM_LBUTTONDOWN))
            Dim pressed = Shot(button)
            Assert.False(Same(pressed, hover))
            Assert.False(Same(pressed, normal))
            ' Pressing alone must not raise Click.
            Assert.Equal(0, clicks)

            Raise(button, "WndProc", Message(button, WM_LBUTTONUP))
            ' The mouse is still over the button after release, so it goes back to the hover look,
            ' not the normal one.
            Assert.True(Same(hover, Shot(button)))
            Assert.Equal(1, clicks)
        End Using
    End Sub
End Class
