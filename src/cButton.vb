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
            ' Nothing is stored as given, and every set redraws immediately.
            mCaption = value
            DrawButton()
        End Set
    End Property

    Private Sub cCommandButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        isMouseDown = True
        DrawButton()
    End Sub

    Private Sub cCommandButton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        isMouseDown = False
        ' Refresh repaints at once, which raises Paint and so runs DrawButton through its Handles
        ' clause.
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

    ''' <summary>
    ''' Runs on every Paint as well as on direct calls after each state or caption change.
    ''' </summary>
    Private Sub DrawButton() Handles Me.Paint
        
    End Sub

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Caption = "Button"

    End Sub
End Class
