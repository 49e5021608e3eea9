''' <summary>
''' Help > About: the product name, version and description, read from the assembly.
''' </summary>
Public Class AboutBox1

    ''' <summary>
    ''' Layout sizes in pixels: each text row is lineHeight tall, the rows start vOffset below the
    ''' top edge, and the form is formWidth wide.
    ''' </summary>
    Const vOffset As Integer = 10
    Const hOffset As Integer = 10
    Const lineHeight As Integer = 25
    Const btnOKWidth As Integer = 80
    Const btnOKHeight As Integer = 25
    Const formWidth As Integer = 300

    Public WithEvents btnOK As Button = New Button()

    Private Sub AboutBox1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "About " + Form1.gameName
        Dim lines() As String = {My.Application.Info.ProductName, "Version " + My.Application.Info.Version.ToString(), My.Application.Info.Description}
        For row As Integer = 0 To lines.Length - 1
            Dim line As New Label
            With line
                .Left = hOffset
                .Top = vOffset + row * lineHeight
                ' This leaves 300 - 4 * 10 = 260 pixels per line, starting 10 pixels in.
                .Width = formWidth - 4 * hOffset
                .Height = lineHeight
                .TextAlign = ContentAlignment.MiddleCenter
                .Text = lines(row)
            End With
            Me.Controls.Add(line)
        Next

        With btnOK
            ' The button is centred on the form width: (300 - 80) \ 2 = 110.
            .Left = (formWidth - btnOKWidth) \ 2
            ' One empty row sits between the text lines and the button. With three lines, Top = 10
            ' + 4 * 25 = 110.
            .Top = vOffset + (lines.Length + 1) * lineHeight
            .Width = btnOKWidth
            .Height = btnOKHeight
            .Text = "OK"
        End With

        Me.Controls.Add(btnOK)

        Me.Width = formWidth
        ' With three lines, the height is 40 + 5 * 25 + 25 = 190 pixels.
        Me.Height = 4 * vOffset + (lines.Length + 2) * lineHeight + btnOKHeight
        btnOK.Select()
    End Sub

    Private Sub btnOK_click() Handles btnOK.Click
        Me.Close()
        Me.Dispose()
    End Sub
End Class
