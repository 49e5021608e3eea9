''' <summary>
''' The standings when a game is stopped: each player's cash, the value of their Animals and the
''' total, counted by Form1.getAssets. The highest total among the players still in wins.
''' </summary>
Public Class Form4

    Const vOffset As Integer = 10
    Const hOffset As Integer = 10
    Const columnWidth As Integer = 70
    Const rowHeight As Integer = 25
    Const btnOKWidth As Integer = 80
    Const btnOKHeight As Integer = 25
    ''' <summary>
    ''' The width is 4 * 70 + 4 * 10 = 320 pixels.
    ''' </summary>
    Const formWidth As Integer = 4 * columnWidth + 4 * hOffset

    Dim headings() As String = {"Player", "Cash", Form1.thingPlural, "Total"}
    Dim winnerLabel As Label = New Label()
    Public WithEvents btnOK As Button = New Button()

    Private Sub Form4_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Game stopped"
        ' The best total starts at -1, so the first player still in becomes the winner even with a
        ' total of 0.
        Dim bestTotal As Double = -1
        Dim winners As String = ""
        ' Row 0 holds the headings and row i the player at index i - 1.
        For row As Integer = 0 To Form1.numberOfPlayers
            ' Row 0 uses the headings array itself. Each player row gets a new array, so the "out"
            ' written into cells(3) never changes the headings.
            Dim cells() As String = headings
            If row > 0 Then
                Dim thePlayer As Form1.Player = Form1.players(row - 1)
                ' getAssets returns the cash plus the value of the player's Animals. The Animals
                ' column is that total minus the cash. For example, £500 cash and a total of £560
                ' shows £60.
                Dim total As Double = Form1.getAssets(thePlayer.getID(), thePlayer.getMoney())
                cells = {thePlayer.getID(), "£" + Format(thePlayer.getMoney(), "0.00"), "£" + Format(total - thePlayer.getMoney(), "0.00"), "£" + Format(total, "0.00")}
                ' A player who is out shows "out" instead of a total and is skipped by the winner
                ' comparison.
                If thePlayer.getInGame() = Form1.inGameNo Then
                    cells(3) = "out"
                ElseIf total > bestTotal Then
                    bestTotal = total
                    winners = thePlayer.getID()
                ElseIf total = bestTotal Then
                    winners = winners + " and " + thePlayer.getID()
                End If
            End If
            For column As Integer = 0 To 3
                Dim cell As New Label
                With cell
                    .Left = hOffset + column * columnWidth
                    .Top = vOffset + row * rowHeight
                    .Width = columnWidth
                    .Height = rowHeight
                    .TextAlign = ContentAlignment.MiddleLeft
                    .Text = cells(column)
                End With
                Me.Controls.Add(cell)
            Next
        Next

        With winnerLabel
            .Left = hOffset
            ' The winner line goes in the row after the last player. If every player is out, no
            ' one was named, so it reads "Winner: " alone.
            .Top = vOffset + (Form1.numberOfPlayers + 1) * rowHeight
            .Width = formWidth - 2 * hOffset
            .Height = rowHeight
            .TextAlign = ContentAlignment.MiddleCenter
            .Font = New System.Drawing.Font("microsoft sans serif", 8.25!, System.Drawing.FontStyle.Bold)
            .Text = "Winner: " + winners
        End With

        Me.Controls.Add(winnerLabel)

        With btnOK
            .Left = (formWidth - btnOKWidth) \ 2
            .Top = vOffset + (Form1.numberOfPlayers + 2) * rowHeight
            .Width = btnOKWidth
            .Height = btnOKHeight
            .Text = "OK"
        End With

        Me.Controls.Add(btnOK)

        Me.Width = formWidth
        ' For three players the height is 40 + 6 * 25 + 25 = 215 pixels.
        Me.Height = 4 * vOffset + (Form1.numberOfPlayers + 3) * rowHeight + btnOKHeight
        ' Setting the minimum and maximum to the current size, together with the fixed dialog
        ' border, stops the standings from being resized.
        Me.MinimumSize = Me.Size
        Me.MaximumSize = Me.Size
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        btnOK.Select()
    End Sub

    Private Sub btnOK_click() Handles btnOK.Click
        Me.Close()
        Me.Dispose()
    End Sub
End Class
