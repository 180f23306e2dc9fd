' Paints a custom button face by hand: a vertical gradient, a dim gray border and a centred
' caption. Mouse events set the pressed and hover flags and repaint at once through DrawButton,
' which also handles Paint.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Public Class cButton
    Private mCaption As String
    Private isMouseDown As Boolean
    Private isMouseOver As Boolean

    Public Property Caption() As String
        Get
            Return mCaption
        End Get
        Set(ByVal value As String)
            mCaption = value
            DrawButton()
        End Set
    End Property

    Private Sub cButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        isMouseDown = True
        DrawButton()
    End Sub

    ''' <summary>
    ''' Refresh repaints through the Paint handler, so DrawButton runs with the pressed flag already
    ''' cleared.
    ''' </summary>
    Private Sub cButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        isMouseDown = False
        Me.Refresh()
    End Sub

    Private Sub cButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        isMouseOver = True
        DrawButton()
    End Sub

    Private Sub cButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        isMouseOver = False
        DrawButton()
    End Sub

    Private Sub DrawButton() Handles Me.Paint
        ' Before the control has a handle (as in the constructor) there is nothing to draw on yet;
        ' the first Paint draws it.
        If Not IsHandleCreated Then Return
        ' By default the face runs from white to silver; the pressed state wins over hover and
        ' only hover tints the bottom light sky blue.
        Dim topColor As Color = Color.White, bottomColor As Color = Color.Silver
        If isMouseDown Then
            topColor = Color.DarkGray : bottomColor = Color.WhiteSmoke
        ElseIf isMouseOver Then
            bottomColor = Color.LightSkyBlue
        End If
        ' Both the Graphics and the brush are disposed at the end of the block.
        Using g As Graphics = CreateGraphics(), face As New LinearGradientBrush(ClientRectangle, topColor, bottomColor, LinearGradientMode.Vertical)
            g.FillRectangle(face, ClientRectangle)
            ' Width - 1 and Height - 1 keep the one-pixel border inside the client area, since
            ' DrawRectangle extends to the right and bottom edge.
            g.DrawRectangle(Pens.DimGray, 0, 0, Width - 1, Height - 1)
            TextRenderer.DrawText(g, mCaption, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Using
    End Sub

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Caption = "Button"

    End Sub
End Class
