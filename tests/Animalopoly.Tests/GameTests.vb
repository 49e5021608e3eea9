Imports System.Reflection

''' <summary>
''' The game's jobs, each through Form1's own code. Dice are random, so a test either sets a
''' player's square and calls the step that follows a roll, or rolls until the dice allow.
''' </summary>
Public Class GameTests

    Private Function Dice() As Integer()
        ' lblDice holds one label for each die, and each label shows that die's value as text.
        Dim labels() As Label = Inside("lblDice")
        Return {CInt(labels(0).Text), CInt(labels(1).Text)}
    End Function

    Private Sub SetInside(ByVal name As String, ByVal value As Object)
        ' Form1's private fields are written through reflection. The deck tests use this to choose
        ' which card a double draws.
        GetType(Global.Animalopoly.Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form1, value)
    End Sub

    <Fact>
    Public Sub NumberOfPlayersShowsTheirLabelsAndLocksOnceRollIsClicked()
        Play(Sub()
                 NewGame(4)
                 'The menu as the program starts: a game ready to roll, the count still open
                 Inside("doStopSettings")
                 ' The roll button is enabled by hand so the state matches a game that can be
                 ' rolled but has not been rolled yet, which is when the player count can still be
                 ' changed.
                 Form1.rollButton.Enabled = True
                 Form1.ThreeToolStripMenuItem.PerformClick()
                 Assert.Equal(3, Form1.numberOfPlayers)
                 ' playersDisplay holds one label per player in order. Choosing Three shows the
                 ' first three labels and hides the fourth.
                 Assert.Equal({True, True, True, False}, Form1.playersDisplay.Select(Function(label) label.Visible))
                 Form1.TwoToolStripMenuItem.PerformClick()
                 Assert.Equal(2, Form1.numberOfPlayers)
                 Assert.Equal({True, True, False, False}, Form1.playersDisplay.Select(Function(label) label.Visible))
                 ' The first roll locks the player count, so all three count items must be
                 ' disabled afterwards.
                 Form1.rollButton.PerformClick()
                 Assert.False(Form1.TwoToolStripMenuItem.Enabled Or Form1.ThreeToolStripMenuItem.Enabled Or Form1.FourToolStripMenuItem.Enabled)
             End Sub)
    End Sub

    <Fact>
    Public Sub RollMovesByTheDiceAndPassesTheTurnOverPlayersWhoAreOut()
        Play(Sub()
                 NewGame(3)
                 ' P2 is put out so that the turn after P1's roll has to skip index 1 and land on
                 ' index 2.
                 Form1.players(1).setInGame(Form1.inGameNo)
                 Form1.rollButton.PerformClick()
                 Dim thrown() As Integer = Dice()
                 ' From Start at square 0, a roll of 2 to 12 cannot wrap the 26-square board, so
                 ' the new square is the dice sum.
                 Dim square As Integer = thrown(0) + thrown(1)
                 Assert.Equal(square, Form1.players(0).getPosition())
                 ' The player's label ends with the name of the square they stand on, for example
                 ' "P1: £1000.00, Start".
                 Assert.EndsWith(", " + Form1.board(square).getName(), Form1.playersDisplay(0).Text)
                 ' The player whose turn it is has the only italic label.
                 Assert.Equal(2, Form1.currentPlayer)
                 Assert.True(Form1.playersDisplay(2).Font.Italic)
                 Assert.False(Form1.playersDisplay(0).Font.Italic)
             End Sub)
    End Sub

    <Fact>
    Public Sub PassingStartWrapsTheSquareAndPays100()
        Play(Sub()
                 NewGame(2)
                 Form1.players(0).setPosition(24)
                 ' The card at the head pointer is read before rolling, because it is the card
                 ' that a double would draw.
                 Dim card As Object = CType(Inside("deck"), Array)(Inside("deckHeadPointer"))
                 Form1.rollButton.PerformClick()
                 Dim thrown() As Integer = Dice()
                 Dim award As Integer = If(thrown(0) = thrown(1), card.getAmount(), 0)
                 ' From square 24, any roll of 2 to 12 passes Start. A roll of 5 gives 24 + 5 - 26
                 ' = 3.
                 Assert.Equal(24 + thrown(0) + thrown(1) - 26, Form1.players(0).getPosition())
                 ' Passing Start adds 100. Any offer for the square landed on gets the default No,
                 ' so only the card can change the cash further.
                 Assert.Equal(1100.0 + award, Form1.players(0).getMoney())
             End Sub)
    End Sub

    <Fact>
    Public Sub AnUnownedAnimalIsOfferedToAPlayerWhoseCashCoversItsPrice()
        Play(Sub()
                 NewGame(2)
                 Dim buyer = Form1.players(0)
                 ' Cash of exactly £60 is enough for the Elephant's price, so the offer is made.
                 ' Buying leaves 0 and colours the label in P1's colour.
                 buyer.setMoney(60)
                 buyer.setPosition(5)
                 Replies.Enqueue(Press("Yes"))
                 Inside("checkAnimal", buyer)
                 Assert.Equal({"Buy Animal: Do you want to purchase the Elephant for £60.00?"}, Said)
                 Assert.Equal("P1", Form1.board(5).getOwned())
                 Assert.Equal(Color.Crimson, SquareLabel(5).BackColor)
                 Assert.Equal(0.0, buyer.getMoney())
                 buyer.setMoney(1000)
                 buyer.setPosition(6)
                 ' With the queue empty, the timer presses No. The offer is still recorded, so
                 ' Said grows to 2, but the square stays unowned and the cash stays at 1000.
                 Inside("checkAnimal", buyer)
                 Assert.Equal(2, Said.Count)
                 Assert.Equal(Form1.unowned, Form1.board(6).getOwned())
                 Assert.Equal(1000.0, buyer.getMoney())
                 buyer.setMoney(79)
                 buyer.setPosition(7)
                 ' Cash of £79 is below square 7's price, so no offer is made and Said stays at 2.
                 Inside("checkAnimal", buyer)
                 Assert.Equal(2, Said.Count)
                 Assert.Equal(Form1.unowned, Form1.board(7).getOwned())
             End Sub)
    End Sub

    <Fact>
    Public Sub UpgradingRaisesTheLevelForTheBaseCostButNotPastThree()
        Play(Sub()
                 NewGame(2)
                 Dim owner = Form1.players(0)
                 ' At level 2, the Elephant can be upgraded to level 3 for its £60 base cost,
                 ' taking P1 from 1000 to 940.
                 Own(5, "P1", 2)
                 owner.setPosition(5)
                 Replies.Enqueue(Press("Yes"))
                 Inside("checkAnimal", owner)
                 Assert.Equal({"Upgrade Animal: Do you want to upgrade the Elephant to Level 3 for £60.00?"}, Said)
                 Assert.Equal(3, Form1.board(5).getCurrentLevel())
                 Assert.Equal(940.0, owner.getMoney())
                 ' At level 3 no upgrade is offered, so Said still holds only one message.
                 Inside("checkAnimal", owner)
                 Assert.Equal(1, Said.Count)
                 Assert.Equal(3, Form1.board(5).getCurrentLevel())
             End Sub)
    End Sub

    <Fact>
    Public Sub AVisitorPaysTheOwnerTheFineOfTheLevelEvenWithExactlyThatCash()
        Play(Sub()
                 NewGame(2)
                 Own(5, "P2", 1)
                 Dim visitor = Form1.players(0)
                 ' The Elephant's level 1 fine is £30. Cash of exactly 30 pays it without putting
                 ' P1 out: P1 goes to 0 and P2 goes from 1000 to 1030.
                 visitor.setMoney(30)
                 visitor.setPosition(5)
                 Inside("checkAnimal", visitor)
                 Assert.Equal({"Visiting fee: P1 owes P2 £30.00"}, Said)
                 Assert.Equal(0.0, visitor.getMoney())
                 Assert.Equal(1030.0, Form1.players(1).getMoney())
             End Sub)
    End Sub

    <Fact>
    Public Sub AFeeBeyondCashIsPaidWithTickedAnimalsThatPassToTheOwner()
        Play(Sub()
                 NewGame(2)
                 ' Square 10 at level 1 charges a £55 fee. P1 has only £10 cash plus the Animals
                 ' on squares 3 and 4 to cover it.
                 Own(10, "P2", 1)
                 Own(3, "P1")
                 Own(4, "P1", 2)
                 Dim payer = Form1.players(0)
                 payer.setMoney(10)
                 payer.setPosition(10)
                 Dim owed As String = "", payWhileOwing As Boolean = True
                 Replies.Enqueue(Sub(dialog)
                                     Dim payment As Global.Animalopoly.Form2 = dialog
                                     'The £40 Animal and £10 cash leave £5 of the £55 fee owed
                                     payment.choices(0).CheckState = CheckState.Checked
                                     owed = payment.owedAmount.Text
                                     payWhileOwing = payment.btnFinish.Enabled
                                     ' With choices(1) ticked instead, the Animal on square 4
                                     ' passes to P2, reset to level 0 and shown in P2's colour.
                                     ' Only £5 of P1's cash goes with it: P1 keeps 5 of 10, P2
                                     ' goes from 1000 to 1005, and square 3 stays with P1.
                                     payment.choices(0).CheckState = CheckState.Unchecked
                                     payment.choices(1).CheckState = CheckState.Checked
                                     Press(payment, "Pay")
                                 End Sub)
                 Inside("checkAnimal", payer)
                 Assert.Equal("£5.00", owed)
                 ' The finish button stays disabled while any amount is still owed.
                 Assert.False(payWhileOwing)
                 Assert.Equal(5.0, payer.getMoney())
                 Assert.Equal(1005.0, Form1.players(1).getMoney())
                 Assert.Equal("P2", Form1.board(4).getOwned())
                 Assert.Equal(0, Form1.board(4).getCurrentLevel())
                 Assert.Equal(Color.LightGreen, SquareLabel(4).BackColor)
                 Assert.Equal("P1", Form1.board(3).getOwned())
             End Sub)
    End Sub

    <Fact>
    Public Sub AVisitorWhoseAssetsDoNotExceedTheFeeIsOutAndTheOwnerTakesThem()
        Play(Sub()
                 NewGame(3)
                 Own(10, "P2", 1)
                 Own(3, "P1", 1)
                 Dim payer = Form1.players(0)
                 ' Cash of £15 plus the level 1 Animal on square 3 makes assets of £55. That
                 ' equals the £55 fee without exceeding it, so P1 is out instead of being asked to
                 ' pay.
                 payer.setMoney(15)
                 payer.setPosition(10)
                 Inside("checkAnimal", payer)
                 Assert.Equal({"Visiting fee: P1 owes P2 £55.00 but only has assets of £55.00 and is out of the game"}, Said)
                 Assert.Equal(Form1.inGameNo, payer.getInGame())
                 Assert.Equal(0.0, payer.getMoney())
                 ' P2 gains £55, and square 3 passes to P2 at level 0.
                 Assert.Equal(1055.0, Form1.players(1).getMoney())
                 Assert.Equal("P2", Form1.board(3).getOwned())
                 Assert.Equal(0, Form1.board(3).getCurrentLevel())
                 Assert.Equal(Color.LightGreen, SquareLabel(3).BackColor)
             End Sub)
    End Sub

    <Fact>
    Public Sub ADoubleDrawsADeckCardThatPaysAnAwardOrTakesAFine()
        Play(Sub()
                 NewGame(2)
                 Dim deck As Array = Inside("deck")
                 For Each sign As Integer In {1, -1}
                     ' The index of the first card in the 40-card deck with a positive amount,
                     ' then of the first with a negative amount.
                     Dim index As Integer = Enumerable.Range(0, 40).First(Function(i) Math.Sign(CInt(deck(i).getAmount())) = sign)
                     Dim player As Integer, thrown() As Integer
                     Do
                         ' The turn moves on after each roll, so the current player is read again
                         ' on every try. Each try resets that player's square, cash and the next
                         ' card, so only the double's card changes the money.
                         player = Form1.currentPlayer
                         Form1.players(player).setPosition(0)
                         Form1.players(player).setMoney(1000)
                         SetInside("deckHeadPointer", index)
                         Form1.rollButton.PerformClick()
                         thrown = Dice()
                     Loop Until thrown(0) = thrown(1)
                     Assert.Equal(1000.0 + deck(index).getAmount(), Form1.players(player).getMoney())
                 Next
             End Sub)
    End Sub

    <Fact>
    Public Sub ADeckFineIsPaidFromCashThenWithAnimalsOrPutsThePlayerOut()
        Play(Sub()
                 NewGame(3)
                 Own(3, "P1")
                 Own(4, "P1", 2)
                 Dim payer = Form1.players(0)
                 payer.setMoney(10)
                 ' A £10 fine against £10 cash is paid in full from cash and leaves 0, with no
                 ' dialog.
                 Inside("doDeckMoney", payer, 10.0)
                 Assert.Equal(0.0, payer.getMoney())
                 payer.setMoney(10)
                 Replies.Enqueue(Sub(dialog)
                                     Dim payment As Global.Animalopoly.Form3 = dialog
                                     payment.choices(1).CheckState = CheckState.Checked
                                     Press(payment, "Pay")
                                 End Sub)
                 ' A £55 fine against £10 cash opens the Form3 dialog. Ticking choices(1) returns
                 ' square 4 to the bank: unowned, level 0 and black. P1 ends with £5.
                 Inside("doDeckMoney", payer, 55.0)
                 Assert.Equal(5.0, payer.getMoney())
                 Assert.Equal(Form1.unowned, Form1.board(4).getOwned())
                 Assert.Equal(0, Form1.board(4).getCurrentLevel())
                 Assert.Equal(Color.Black, SquareLabel(4).BackColor)
                 Assert.Equal("P1", Form1.board(3).getOwned())
                 Said.Clear()
                 ' P1's £5 cash and the Animal on square 3 make £45, equal to the fine, so P1 is
                 ' out and square 3 returns to the bank.
                 Inside("doDeckMoney", payer, 45.0)
                 Assert.Equal({"Deck fine: P1 owes a deck fine of £45.00 but only has assets of £45.00 and is out of the game"}, Said)
                 Assert.Equal(Form1.inGameNo, payer.getInGame())
                 Assert.Equal(Form1.unowned, Form1.board(3).getOwned())
                 Assert.Equal(Color.Black, SquareLabel(3).BackColor)
                 'A double of 3s from square 7 draws a fine that puts the player out on Miss a Turn
                 Dim deck As Array = Inside("deck")
                 Dim fine As Integer = Enumerable.Range(0, 40).First(Function(i) deck(i).getAmount() < 0)
                 Do
                     ' A try that does not roll 3 and 3 may pass the turn or change the player.
                     ' Every try therefore resets the current player, P1's in-game state, square
                     ' and next card before rolling.
                     Form1.currentPlayer = 0
                     payer.setInGame("yes")
                     payer.setPosition(7)
                     SetInside("deckHeadPointer", fine)
                     Form1.rollButton.PerformClick()
                 Loop Until Dice().SequenceEqual({3, 3})
                 Assert.Equal(Form1.inGameNo, payer.getInGame())
             End Sub)
    End Sub

    <Fact>
    Public Sub TheMissATurnSquareCostsExactlyOneTurn()
        Play(Sub()
                 NewGame(3)
                 Do
                     Form1.currentPlayer = 0
                     Form1.players(0).setPosition(6)
                     Form1.rollButton.PerformClick()
                 Loop Until Form1.players(0).getPosition() = 13
                 Form1.rollButton.PerformClick()
                 Form1.rollButton.PerformClick()
                 ' P2 and P3 have rolled, and the turn skips P1 once, so it falls to P2 at index
                 ' 1.
                 Assert.Equal(1, Form1.currentPlayer)
                 Form1.rollButton.PerformClick()
                 Form1.rollButton.PerformClick()
                 ' After P2 and P3 roll again, P1 has served the missed turn and plays again.
                 Assert.Equal(0, Form1.currentPlayer)
             End Sub)
    End Sub

    <Fact>
    Public Sub WhenOnePlayerIsLeftTheyWinAndTheGameStops()
        Play(Sub()
                 NewGame(3)
                 Form1.players(1).setInGame(Form1.inGameNo)
                 Form1.players(2).setInGame(Form1.inGameNo)
                 ' With P2 and P3 out, P1's roll ends the game. The last message names P1 as the
                 ' winner, roll is disabled and New Game is enabled.
                 Form1.rollButton.PerformClick()
                 Assert.Equal("Game Over: P1 Wins!", Said.Last())
                 Assert.False(Form1.rollButton.Enabled)
                 Assert.True(Form1.NewGameToolStripMenuItem.Enabled)
             End Sub)
    End Sub

    <Fact>
    Public Sub NewGamePutsEveryoneOnStartWith1000AndFreesTheBoard()
        Play(Sub()
                 NewGame(2)
                 Own(5, "P1", 2)
                 Form1.players(0).setMoney(5)
                 Form1.players(0).setPosition(7)
                 Form1.players(1).setInGame(Form1.inGameNo)
                 Form1.currentPlayer = 1
                 ' The Yes reply confirms the stop. New Game must then put every player on square
                 ' 0 with 1000 and in the game, and make every square unowned at level 0.
                 Replies.Enqueue(Press("Yes"))
                 Form1.StopGameToolStripMenuItem.PerformClick()
                 Form1.NewGameToolStripMenuItem.PerformClick()
                 Assert.True(Form1.rollButton.Enabled)
                 Assert.Equal(0, Form1.currentPlayer)
                 Assert.All(Form1.players, Sub(player) Assert.Equal("0 1000 yes", player.getPosition() & " " & player.getMoney() & " " & player.getInGame()))
                 Assert.All(Form1.board, Sub(square) Assert.Equal(Form1.unowned & " 0", square.getOwned() & " " & square.getCurrentLevel()))
                 Assert.Equal(Color.Black, SquareLabel(5).BackColor)
             End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowDuringAGameAsksFirstAndNoKeepsItOpen()
        Play(Sub()
                 NewGame(2)
                 ' With no reply queued, the timer presses No on the confirmation, so the window
                 ' stays open.
                 Form1.Close()
                 Assert.Equal({"Animalopoly: The game is not finished. Do you want to close Animalopoly?"}, Said)
                 Assert.True(Form1.Visible)
             End Sub)
    End Sub

    <Fact>
    Public Sub HoveringOverASquareShowsItsFinesAndLevelInTheOwnersColour()
        Play(Sub()
                 NewGame(2)
                 Own(5, "P2", 2)
                 Dim info As TextBox = Inside("infoBox")
                 Dim mouse As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                 ' OnMouseEnter is protected, so it is called through reflection to raise the
                 ' label's MouseEnter handlers. Start, square 0, shows no information.
                 GetType(Control).GetMethod("OnMouseEnter", mouse).Invoke(SquareLabel(0), {EventArgs.Empty})
                 Assert.False(info.Visible)
                 GetType(Control).GetMethod("OnMouseEnter", mouse).Invoke(SquareLabel(5), {EventArgs.Empty})
                 Assert.True(info.Visible)
                 ' The text lists the price and the fine for each level, with a tick before the
                 ' current level (2). The box takes P2's colour.
                 Assert.Equal(vbCrLf + "Elephant" + vbCrLf + vbCrLf + "Price: £60.00" + vbCrLf + vbCrLf + "Level 0 Fine: £12.00" + vbCrLf + "Level 1 Fine: £30.00" + vbCrLf + " ✔Level 2 Fine: £90.00" + vbCrLf + "Level 3 Fine: £300.00", info.Text)
                 Assert.Equal(Color.LightGreen, info.BackColor)
                 GetType(Control).GetMethod("OnMouseLeave", mouse).Invoke(SquareLabel(5), {EventArgs.Empty})
                 Assert.False(info.Visible)
             End Sub)
    End Sub
End Class
