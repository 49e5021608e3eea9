''' <summary>
''' While its Using block is open, the message box that opens is centred over the owner form
''' instead of the screen. Dispose ends it, so no later form is moved.
''' </summary>
Public Class Centered_MessageBox
    Implements IDisposable

    Private owner As Form
    Private finished As Boolean = False

    Public Sub New(ByVal givenOwner As Form)
        owner = givenOwner
        'Queued before MessageBox.Show, so it runs from the box's own message loop once it is open
        owner.BeginInvoke(New MethodInvoker(AddressOf centreBox))
    End Sub

    Private Sub centreBox()
        If finished Then
            Return
        End If
        'The box is the form opened last
        Dim theBox As Form = Application.OpenForms(Application.OpenForms.Count - 1)
        If theBox IsNot owner Then
            theBox.Location = New Point(owner.Left + (owner.Width - theBox.Width) \ 2, owner.Top + (owner.Height - theBox.Height) \ 2)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        finished = True
    End Sub
End Class
