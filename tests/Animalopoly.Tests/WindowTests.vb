''' <summary>The window, its messages and the dialogs it opens from the menu.</summary>
Public Class WindowTests

    <Fact>
    Public Sub TheWindowHasTheBoardTheDeckAndFourPlayersOnStart()
        Play(Sub()
                 NewGame(4)
                 ' The relative path resolves from the base directory that Game sets as the
                 ' current directory. The file holds one name per square, in board order.
                 Dim names() As String = IO.File.ReadAllLines("Resources/Animals.txt")
                 Assert.True(Form1.Visible)
                 Assert.Equal("Animalopoly", Form1.Text)
                 Assert.Equal(names, Form1.board.Select(Function(square) square.getName()))
                 ' The squares at 0 and 13 have empty labels, while an Animal's label shows its
                 ' name.
                 Assert.Equal("", SquareLabel(0).Text)
                 Assert.Equal("", SquareLabel(13).Text)
                 Assert.Equal(names(1), SquareLabel(1).Text)
                 Dim deck As Array = Inside("deck")
                 ' The deck array holds 40 cards, all of them set.
                 Assert.Equal(40, deck.Cast(Of Object)().Count(Function(card) card IsNot Nothing))
                 For i = 0 To 3
                     Assert.Equal(0, Form1.players(i).getPosition())
                     Assert.Equal(1000.0, Form1.players(i).getMoney())
                     ' Each player's label shows their ID, their cash to two places and the name
                     ' of their square.
                     Assert.Equal("P" & (i + 1) & ": £1000.00, Start", Form1.playersDisplay(i).Text)
                 Next
                 Assert.Equal("ROLL", Form1.rollButton.Text)
             End Sub)
    End Sub

    <Fact>
    Public Sub AMessageOpensCentredOverForm1()
        Play(Sub()
                 NewGame(2)
                 Form1.Location = New Point(10, 10)
                 Dim offset As Point
                 Replies.Enqueue(Sub(box)
                                     ' This is the gap between the box's centre and Form1's
                                     ' centre. Integer halving allows up to 1 pixel either way.
                                     offset = New Point(box.Left + box.Width \ 2 - (Form1.Left + Form1.Width \ 2), box.Top + box.Height \ 2 - (Form1.Top + Form1.Height \ 2))
                                     Press(box, "No")
                                 End Sub)
                 Form1.StopGameToolStripMenuItem.PerformClick()
                 Assert.Equal({"Animalopoly: The game is not finished. Do you want to stop it?"}, Said)
                 Assert.InRange(offset.X, -1, 1)
                 Assert.InRange(offset.Y, -1, 1)
                 Assert.True(Form1.Left + Form1.Width \ 2 < Screen.PrimaryScreen.Bounds.Width \ 2 - 100)
             End Sub)
    End Sub

    ''' <summary>The labels of the stopped game's standings, row by row.</summary>
    Private Function StopAndReadStandings() As String
        Dim standings As String = ""
        ' The first reply confirms the stop. The second reads the standings dialog's labels in the
        ' order they were added, which is headings, then each player row, then the winner line,
        ' and then presses OK.
        Replies.Enqueue(Press("Yes"))
        Replies.Enqueue(Sub(dialog)
                            standings = String.Join("|", dialog.Controls.OfType(Of Label)().Select(Function(cell) cell.Text))
                            Press(dialog, "OK")
                        End Sub)
        Form1.StopGameToolStripMenuItem.PerformClick()
        Return standings
    End Function

    <Fact>
    Public Sub StopGameShowsEachTotalAndTheWinner()
        Play(Sub()
                 NewGame(3)
                 Form1.players(0).setMoney(500)
                 Own(5, "P1", 2)
                 Form1.players(1).setMoney(540)
                 Form1.players(2).setMoney(0)
                 Form1.players(2).setInGame(Form1.inGameNo)
                 ' P1 has £500 plus the Elephant, valued at £60, for £560, which beats P2's £540.
                 ' P3 is out, so P3 shows "out" and is never compared.
                 Assert.Equal("Player|Cash|Animals|Total|P1|£500.00|£60.00|£560.00|P2|£540.00|£0.00|£540.00|P3|£0.00|£0.00|out|Winner: P1", StopAndReadStandings())
                 Assert.False(Form1.rollButton.Enabled)
                 Assert.True(Form1.NewGameToolStripMenuItem.Enabled)
             End Sub)
    End Sub

    <Fact>
    Public Sub StopGameNamesEachPlayerOnTheHighestTotal()
        Play(Sub()
                 NewGame(3)
                 ' P1 has £940 plus the £60 Elephant, making £1000. That ties with P2 and P3 at
                 ' their starting £1000, so all three are named.
                 Form1.players(0).setMoney(940)
                 Own(5, "P1")
                 Assert.EndsWith("Winner: P1 and P2 and P3", StopAndReadStandings())
             End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheNameAndVersionOfTheBuiltAssembly()
        Play(Sub()
                 Dim title As String = "", lines As String = ""
                 Replies.Enqueue(Sub(about)
                                     title = about.Text
                                     lines = String.Join("|", about.Controls.OfType(Of Label)().Select(Function(line) line.Text))
                                     Press(about, "OK")
                                 End Sub)
                 Form1.AboutToolStripMenuItem.PerformClick()
                 Dim built As Reflection.AssemblyName = GetType(Global.Animalopoly.Form1).Assembly.GetName()
                 Assert.Equal("About Animalopoly", title)
                 ' The second line must match the version of the assembly that was built. Only the
                 ' start is compared, because the description follows it.
                 Assert.StartsWith("Animalopoly|Version " & built.Version.ToString() & "|", lines)
             End Sub)
    End Sub

    <Fact>
    Public Sub TheHelpFileBesideTheProgramIsCompiledHelp()
        ' The first four bytes of a compiled HTML Help file are the ASCII signature "ITSF". The
        ' file is opened relative to the base directory.
        Dim header(3) As Byte
        Using helpFile As IO.FileStream = IO.File.OpenRead("Animalopoly_Help.chm")
            helpFile.Read(header, 0, 4)
        End Using
        Assert.Equal("ITSF", Text.Encoding.ASCII.GetString(header))
    End Sub
End Class
