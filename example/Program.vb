' A host program: one form with two cButtons; each click on the first shows the count on the second.
Module Program
    Private clicks As Integer

    Sub Main()
        Dim form As New Form With {.Text = "dnControls example"}
        Dim first As New dnControls.cButton(), second As New dnControls.cButton()
        form.Controls.AddRange({first, second})
        ' Place them by the size that each has once it is scaled to the font.
        first.Location = New Point(10, 10)
        second.Location = New Point(first.Right + 10, 10)
        form.ClientSize = New Size(second.Right + 10, second.Bottom + 10)
        AddHandler first.Click, Sub()
                                    clicks += 1
                                    second.Caption = clicks.ToString()
                                End Sub
        Application.Run(form)
    End Sub
End Module
