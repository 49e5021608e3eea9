Public Class Form1
#Region "Declarations"
#Region "Controls"
    ''' <summary>
    ''' This is added to every Top so the board sits below the menu strip.
    ''' </summary>
    Const menuHeight As Integer = 24
#End Region
#Region "TextExactMatchConstants"
    'Title
    Public Const gameName As String = "Animalopoly"
    'Board Surrounds
    Const squaresAcross As Integer = 8
    Const squaresDown As Integer = 7
    Public Const squareMin As Integer = 0
    ''' <summary>
    ''' squareMax is both the last board index and the wrap limit in playerMove.
    ''' </summary>
    Public Const squareMax As Integer = 25
    'Important Squares
    Const squareStart As Integer = 0
    Const squareMissATurn As Integer = 13
    'Animal Levels
    Const animalMinLevel As Integer = 0
    Const animalMaxLevel As Integer = 3
    'Marker for an unowned square
    Public Const unowned As String = "free"
    'Animal Set-ups
    Const animalBaseValue As Integer = 10
    Const animalIncrementValue As Integer = 10
    'Buy Animal Message and Title
    Const buyMessageStart As String = "Do you want to purchase the "
    Const upgradeMessageStart As String = "Do you want to upgrade the "
    Const upgradeMessageMiddle As String = " to Level "
    Const forMessage As String = " for £"
    Const querySymbol As String = "?"
    Const thingSingle As String = "Animal"
    Public Const thingPlural As String = "Animals"
    Const buyTitle As String = "Buy " + thingSingle
    Const upgradeTitle As String = "Upgrade " + thingSingle
    'An array of tags for a maximum number of players
    Const maxNumberOfPlayers As Integer = 4
    ''' <summary>
    ''' This changes from the menu before a game starts. Loops over the active players use it, but
    ''' the arrays always keep 4 entries.
    ''' </summary>
    Public numberOfPlayers As Integer = 4
    Const playerID As String = "P"
    Const inGameYes As String = "yes"
    Public inGameNo As String = "no"
    Const inGameMissTurn As String = "miss"
    Const displayMoney As String = ": £"
    Const comma As String = ", "
    'Money
    Const startSquareMoney As Integer = 100
    Const startingMoney As Integer = 1000
    'Process Animals
    Const squareWidth As Integer = 70
    Const squareHeight As Integer = 70
    Const squareBaseHorOffset As Integer = 10
    Const squareBaseVertOffset As Integer = 10
    Const squareHorPadding As Integer = 2
    Const squareVertPadding As Integer = 6
    'Animals
    Const fileNameRoot = "Resources/"
    Const animalsFileName As String = "Animals.txt"
    Const deckFileName As String = "Deck.txt"
    'Levels
    Const l0 As Double = 0.2
    Const l1 As Double = 0.5
    Const l2 As Double = 1.5
    Const l3 As Double = 5.0
    'Visiting a square when another is already on that square messages/titles
    Const owesMessage As String = " owes "
    Const owesMoney As String = " £"
    Public Const owesTitle As String = "Visiting fee"
    'Deck Messages
    Const deckFine As String = "a deck fine of"
    Public Const deckFineTitle As String = "Deck fine"
    Const deckAwardTitle As String = "Deck award"
    Const deckAward As String = " is awarded £"
    'Deck
    Const minCards As Integer = 0
    ''' <summary>
    ''' This is the last card index, so the deck holds 40 cards.
    ''' </summary>
    Const maxCards As Integer = 39
    'Fine to Pass twice
    Public fineAmountToPass As Double
    'For Dice Display
    Const minDieValue As Integer = 1
    Const maxDieValue As Integer = 6
    Const numberOfDice As Integer = 2
    Const buttonText As String = "ROLL"
#End Region
#Region "Arrays"
    ''' <summary>
    ''' VB arrays take the upper bound, so this holds 26 squares, 0 to 25.
    ''' </summary>
    Public board(squareMax) As animal
    ''' <summary>
    ''' These arrays are sized once from the initial 4 and never resized. numberOfPlayers must
    ''' therefore stay between 2 and 4.
    ''' </summary>
    Public players(numberOfPlayers - 1) As Player
    Public playersDisplay(numberOfPlayers - 1) As Label
    Public currentPlayer As Integer = 0
#End Region
#Region "Deck"
    Private deck(maxCards) As card
    Private deckHeadPointer As Integer = 0
    Private deckDisplay As New Label
    Const deckDefaultText = "DECK"
#End Region
#Region "Dice display"
    Private lblDice(numberOfDice) As Label
    Public WithEvents rollButton As New Button()
    Private logoBox As New PictureBox()
    Private infoBox As New TextBox
#End Region
#Region "Colours"
    Private NonHilite As System.Drawing.Color = System.Drawing.SystemColors.Control
    Private Hilite As System.Drawing.Color = System.Drawing.Color.Gold
    Private p1Colour As System.Drawing.Color = System.Drawing.Color.Crimson
    Private p2Colour As System.Drawing.Color = System.Drawing.Color.LightGreen
    Private p3Colour As System.Drawing.Color = System.Drawing.Color.Yellow
    Private p4Colour As System.Drawing.Color = System.Drawing.Color.Cyan
    Public unownedColour As System.Drawing.Color = System.Drawing.Color.Black
#End Region
#End Region
#Region "Code Methods"
    Private Function playerMove(ByVal currentPlayer As Player)
        'Moves the current player
        Dim theDie As New Random()
        'Simulates a die rolls for die 1 and die 2
        Dim dieVal0 As Integer = theDie.Next(minDieValue, maxDieValue + 1)
        Dim dieVal1 As Integer = theDie.Next(minDieValue, maxDieValue + 1)
        'Displays the die values as the text of the die labels
        lblDice(0).Text = dieVal0
        lblDice(1).Text = dieVal1
        'Gets the current players position
        Dim playerSquare As Integer = currentPlayer.getPosition()
        ' The position is stored unwrapped here and corrected below if it passes square 25.
        playerSquare = playerSquare + dieVal0 + dieVal1
        currentPlayer.setPosition(playerSquare)
        'If the dice rolls the same values
        If dieVal0 = dieVal1 Then
            'Draws a deck card
            Dim deckCard As Integer = deckHeadPointer
            deckDisplay.Text = pickDeck(currentPlayer)
            deckDisplay.BackColor = Hilite
            'Action the card
            doDeckMoney(currentPlayer, (-1) * deck(deckCard).getAmount())
        End If
        'If the square is higher than the completed lap square, remove 26 squares (to represent going around the board), 
        'and add £100 to the players pocket
        If playerSquare > squareMax Then
            'Adds the money, unless a deck fine has just put the player out
            If currentPlayer.getInGame() <> inGameNo Then currentPlayer.setMoney(currentPlayer.getMoney() + startSquareMoney)
            ' This wraps the position onto 0..25 and adds £100 for passing start. For example,
            ' square 22 plus a roll of 6 gives 28, and 28 - 25 - 1 = 2.
            playerSquare = playerSquare - squareMax - 1
            currentPlayer.setPosition(playerSquare)
        End If
        'Updates display
        updateDisplay()
        'If the player lands on a miss a go square, the player can't move next go 
        If playerSquare = squareMissATurn And currentPlayer.getInGame() <> inGameNo Then
            ' Landing on the miss square only flags the player. makeMove does the skipping.
            missAGo(currentPlayer)
        ElseIf playerSquare <> squareStart And currentPlayer.getInGame() <> inGameNo Then
            checkAnimal(currentPlayer)
        End If
        'Returns the square number for use in tests
        Return playerSquare
    End Function
    Private Function pickDeck(ByVal currentPlayer As Player)
        'Returns the card picked from the deck, and if the end of the deck is reached, resets the deck head pointer
        Dim cardText = deck(deckHeadPointer).getTextToDisplay()
        'If at the end of the deck, back to the start, otherwise increase the deckHeadPointer
        If deckHeadPointer = maxCards Then
            deckHeadPointer = minCards
        Else
            deckHeadPointer += 1
        End If
        'Returns the card text
        Return cardText
    End Function
    Private Sub doDeckMoney(ByVal currentplayer As Player, ByVal amount As Double)
        'Adds (if negative) or takes (if positive) the amount from the player's account
        If amount < 0 Then
            ' Amount is negative on this branch, so subtracting it adds money. A card of 50
            ' arrives as -50, the player gains £50, and the message shows 50.00.
            currentplayer.setMoney(currentplayer.getMoney() - amount)
            Using New Centered_MessageBox(Me)
                MessageBox.Show(currentplayer.getID() + deckAward + Format((-amount), "0.00"), deckAwardTitle, MessageBoxButtons.OK)
            End Using
        ElseIf currentplayer.getMoney() >= amount Then
            currentplayer.setMoney(currentplayer.getMoney() - amount)
            Using New Centered_MessageBox(Me)
                MessageBox.Show(currentplayer.getID() + owesMessage + deckFine + owesMoney + Format(amount, "0.00"), deckFineTitle, MessageBoxButtons.OK)
            End Using
        Else
            ' Assets are cash plus the purchase cost of every square the player owns. The player
            ' drops out only when those assets do not exceed the fine. Otherwise the fine goes to
            ' the Form3 dialog.
            If getAssets(currentplayer.getID, currentplayer.getMoney) <= amount Then
                Using New Centered_MessageBox(Me)
                    MessageBox.Show(currentplayer.getID() + owesMessage + deckFine + owesMoney + Format(amount, "0.00") + " but only has assets of £" + Format(getAssets(currentplayer.getID, currentplayer.getMoney), "0.00") + " and is out of the game", deckFineTitle, MessageBoxButtons.OK)
                End Using
                'If you owe, the amount of the other player if playing (if so, take (makes all the same as unowned), if not, and is owned, just unowned
                currentplayer.setInGame(inGameNo)
                ' After a deck bankruptcy the squares go back to the bank, not to another player.
                ' Each one is reset to level 0, marked unowned and painted unownedColour.
                currentplayer.setMoney(0)
                Dim i As Integer
                For i = 0 To squareMax
                    If board(i).getOwned() = currentplayer.getID() Then
                        board(i).resetLevel()
                        board(i).setowned(unowned)
                        board(i).setColour(unownedColour)
                    End If
                Next
            Else
                ' This is the only place in this file that assigns fineAmountToPass. It is set
                ' before the dialog opens.
                fineAmountToPass = amount
                'The player can pass twice
                Form3.ShowDialog()
            End If
        End If
    End Sub
    Private Sub checkAnimal(ByVal currentPlayer As Player)
        'Tracks if the animal is successfully purchased
        Dim purchaseSuccess As Boolean = False
        'If it is unowned then do buy animal decision
        If board(currentPlayer.getPosition()).getOwned() = unowned Then
            ' Buying needs cash of at least the square's cost. There is no partial payment.
            If board(currentPlayer.getPosition()).getCost() <= currentPlayer.getMoney() Then
                Dim thePurchase As DialogResult
                Using New Centered_MessageBox(Me)
                    thePurchase = MessageBox.Show(buyMessageStart + board(currentPlayer.getPosition()).getName() + forMessage + Format(board(currentPlayer.getPosition()).getCost(), "0.00") + querySymbol, buyTitle, MessageBoxButtons.YesNo)
                    If thePurchase = DialogResult.Yes Then
                        purchase(currentPlayer, board(currentPlayer.getPosition()))
                        purchaseSuccess = True
                    End If
                End Using
            End If
        End If
        'If it is owned by the player then do upgrade decision (if not purchased, and below level 3)
        If board(currentPlayer.getPosition()).getOwned() = currentPlayer.getID() And board(currentPlayer.getPosition()).getCurrentLevel() < animalMaxLevel And purchaseSuccess = False Then
            ' An upgrade costs the square's base cost at every level, and the cost does not change
            ' after upgrading. That is why charging after upgrade() gives the same amount as
            ' charging before it.
            If board(currentPlayer.getPosition()).getCost() <= currentPlayer.getMoney() Then
                Dim thePurchase As DialogResult
                Using New Centered_MessageBox(Me)
                    thePurchase = MessageBox.Show(upgradeMessageStart + board(currentPlayer.getPosition()).getName() + upgradeMessageMiddle + CStr(board(currentPlayer.getPosition()).getCurrentLevel() + 1) + forMessage + Format(board(currentPlayer.getPosition()).getCost(), "0.00") + querySymbol, upgradeTitle, MessageBoxButtons.YesNo)
                    If thePurchase = DialogResult.Yes Then
                        board(currentPlayer.getPosition()).upgrade()
                        currentPlayer.setMoney(currentPlayer.getMoney() - board(currentPlayer.getPosition()).getCost())
                    End If
                End Using
            End If
        End If
        'Make sure if the animal is owned by another player or ANOTHER player of the same player then charge the amount indicated on the square
        If board(currentPlayer.getPosition()).getOwned() <> currentPlayer.getID() And board(currentPlayer.getPosition()).getOwned() <> Form1.unowned Then
            ' Only squares owned by someone else are charged. Unowned and own squares never reach
            ' chargeStay.
            chargeStay(currentPlayer)
        End If

    End Sub
    Private Sub purchase(ByVal currentPlayer As Player, ByVal currentAnimal As animal)
        'Sets the animal's owner & changes colour of animal background
        currentPlayer.setMoney(currentPlayer.getMoney() - currentAnimal.getCost())
        currentAnimal.setowned(currentPlayer.getID())
        currentAnimal.setColour(getPlayerColour(currentPlayer.getID()))

    End Sub
    Private Sub chargeStay(ByVal currentPlayer As Player)
        'Charges the player an amount for visiting if they stop on a square owned by another player
        Dim amountToCharge As Double = board(currentPlayer.getPosition()).getAmountToCharge()
        Dim playerToCharge As Integer
        'Searches for the right player to charge, and stores for later use
        For i = 0 To numberOfPlayers - 1
            If players(i).getID() = board(currentPlayer.getPosition()).getOwned() Then
                playerToCharge = i
            End If
        Next
        ' Paying is allowed when cash exactly equals the charge, leaving the player on £0.
        If currentPlayer.getMoney() >= amountToCharge Then
            'If the current player has enough money, remove the money from the current player and add it to the owner
            currentPlayer.setMoney(currentPlayer.getMoney() - amountToCharge)
            players(playerToCharge).setMoney(players(playerToCharge).getMoney() + amountToCharge)
            Using New Centered_MessageBox(Me)
                MessageBox.Show(currentPlayer.getID() + owesMessage + players(playerToCharge).getID() + owesMoney + Format(amountToCharge, "0.00"), owesTitle, MessageBoxButtons.OK)
            End Using
        Else
            ' Assets equal to the charge still count as bankrupt, matching the deck fine rule.
            If getAssets(currentPlayer.getID, currentPlayer.getMoney) <= amountToCharge Then
                Using New Centered_MessageBox(Me)
                    MessageBox.Show(currentPlayer.getID() + owesMessage + board(currentPlayer.getPosition()).getOwned() + owesMoney + Format(amountToCharge, "0.00") + " but only has assets of £" + Format(getAssets(currentPlayer.getID, currentPlayer.getMoney), "0.00") + " and is out of the game", owesTitle, MessageBoxButtons.OK)
                End Using
                'If you lose, the amount of the other player if playing (if so, take (makes all the same as unowned), if not, and is owned, just unowned
                For i = 0 To numberOfPlayers - 1
                    If players(i).getID() = board(currentPlayer.getPosition()).getOwned() Then
                        ' This must run before money is zeroed and before ownership moves below,
                        ' because getAssets reads both. The owner receives the debtor's cash plus
                        ' the purchase cost of the debtor's squares.
                        players(i).setMoney(players(i).getMoney() + getAssets(currentPlayer.getID, currentPlayer.getMoney))
                    End If
                Next
                currentPlayer.setInGame(inGameNo)
                currentPlayer.setMoney(0)
                For i = 0 To squareMax
                    If board(i).getOwned() = currentPlayer.getID() Then
                        board(i).resetLevel()
                        ' The debtor's squares pass to the owner at level 0 and take the owner's
                        ' colour.
                        board(i).setowned(players(playerToCharge).getID())
                        board(i).setColour(getPlayerColour(players(playerToCharge).getID()))
                    End If
                Next

            Else
                Form2.ShowDialog()
            End If
        End If
    End Sub
    ''' <summary>
    ''' theAmount is passed ByVal, so the caller's cash value is not changed. For example, cash 30
    ''' plus squares costing 50 and 120 gives 200. Upgrades add nothing, because getCost returns the
    ''' base cost.
    ''' </summary>
    Public Function getAssets(ByVal playerID As String, ByVal theAmount As Double) As Double
        'looks through each square to get amount of the player's cash assets
        For i = 0 To squareMax
            If board(i).getOwned() = playerID Then
                theAmount += board(i).getCost()
            End If
        Next
        Return theAmount
    End Function
    Private Sub missAGo(ByVal currentPlayer As Player)
        'Makes the player miss a go next turn
        currentPlayer.setInGame(Form1.inGameMissTurn)
    End Sub
#End Region
#Region "Events"
#Region "byForm"
    ''' <summary>
    ''' drawBoard must run before setUpPlayers, because updateDisplay reads each player's square
    ''' name. setPlayerColours must run after setUpPlayers creates the labels. New Game stays
    ''' disabled because the first game is already in progress.
    ''' </summary>
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'All form set-up work
        sizeBoard()
        'Sets the position of the form to the center of the screen
        StartPosition = FormStartPosition.CenterScreen
        'Puts the form in a fixed dialog form as not resizable
        MaximizeBox = False
        'Draw board
        drawBoard()
        'Build Deck
        buildDeck()
        'Draw Deck Display
        drawDeckDisplay()
        'Set-up players
        setUpPlayers()
        'Draw Dice
        drawDice()
        'Draw Button
        drawButton()
        'Draw Logo
        drawLogo()
        'Place a text box for player information
        drawInfoBox()
        'Set player display colours
        setPlayerColours()
        'Test Start Setting
        NewGameToolStripMenuItem.Enabled = False
        rollButton.Select()
    End Sub
#End Region
#Region "Code Procedures"
    Private Sub sizeBoard()
        'Resizes the board based on screen size
        Width = 596
        Height = 576
        ' Pinning the minimum and maximum size to the same value stops resizing.
        MinimumSize = Size
        MaximumSize = Size
        'SKILL: 5.3 Is a predefined value in .NET used to set the border style to fixed size
        FormBorderStyle = FormBorderStyle.FixedDialog
        Text = gameName
    End Sub
    Private Sub drawBoard()
        'Constants for board reading
        Dim maxColSquares As Integer = 7
        Dim maxRowSquares As Integer = 6
        'Variable to hold the image file name when drawing animals
        Dim theImageSource As String
        'Streams through file
        Dim theFile As New IO.StreamReader(fileNameRoot + animalsFileName)
        'SKILL: 2.2 FOR loop that prepares and draws the board with constant HEIGHT, WIDTH, and increasing horizontal and vertical coordinates
        'Process the squares in a loop
        For i = squareMin To squareMax
            theImageSource = fileNameRoot
            If i < 10 Then
                theImageSource = theImageSource + "0"
            End If
            theImageSource = theImageSource + i.ToString() + ".jpg"
            'Draws animals horizontally
            If i < squaresAcross Then
                ' Squares 0 to 7 form the top row, with x = 10 + i * 70 and y = 34.
                board(i) = New animal(theFile.ReadLine(), ((animalBaseValue) + (i * animalIncrementValue)), theImageSource, Me, (squareBaseHorOffset + (i * squareWidth)), (squareBaseVertOffset + menuHeight), squareStart + 1, i.ToString())
            End If
            'Draws animals vertically, starting with square 8 below the last of the first row
            If i >= squaresAcross And i < (squaresAcross + squaresDown - 1) Then
                ' Squares 8 to 13 run down the right column at x = 500, with y = 34 + (i - 7) *
                ' 70. Square 13 lands on the bottom row at y = 454.
                board(i) = New animal(theFile.ReadLine(), ((animalBaseValue) + (i * animalIncrementValue)), theImageSource, Me, (squareBaseHorOffset + ((squaresAcross - 1) * squareWidth)), (squareBaseVertOffset + menuHeight) + ((i - squaresAcross + 1) * squareHeight), squareStart + 1, i.ToString())
            End If
            'Draws animals horizontally, 7 from the end and going left
            If i >= (squaresAcross + squaresDown - 1) And i < (2 * squaresAcross + squaresDown - 2) Then
                ' Squares 14 to 20 run left along the bottom row. The counter falls from 6 to 0,
                ' giving x from 430 down to 10.
                maxColSquares = maxColSquares - 1
                board(i) = New animal(theFile.ReadLine(), ((animalBaseValue) + (i * animalIncrementValue)), theImageSource, Me, (squareBaseHorOffset + (maxColSquares * squareWidth)), (squareBaseVertOffset + menuHeight + ((squaresDown - 1) * squareHeight)), squareStart + 1, i.ToString())
            End If
            'Draws animals vertically, 6 from the end and going up
            If i >= (2 * squaresAcross + squaresDown - 2) Then
                ' Squares 21 to 25 run up the left column. The counter falls from 5 to 1, giving y
                ' from 384 up to 104, so square 25 sits just below square 0 and the loop closes.
                maxRowSquares = maxRowSquares - 1
                board(i) = New animal(theFile.ReadLine(), ((animalBaseValue) + (i * animalIncrementValue)), theImageSource, Me, (squareBaseHorOffset), (squareBaseVertOffset + menuHeight + (maxRowSquares * squareHeight)), squareStart + 1, i.ToString())
            End If
            'If not squareStart or missATurn then add (rent) text to it
            If i <> squareStart And i <> squareMissATurn Then
                board(i).setAnimalText(board(i).getName())
            End If

        Next
        theFile.Close()
    End Sub
    Private Sub buildDeck()
        'Variable used to generate deck random picks
        Dim theDrawNumber As New Random()
        ' The array has 40 entries, indices 0 to 39. An entry becomes True once that deck slot is
        ' filled.
        Dim cardDrawn(maxCards) As Boolean

        'Initialises the cardDrawn(maxCards) (corresponding to the number of the card) to false since the card have not been drawn
        For i = minCards To maxCards
            cardDrawn(i) = False
        Next
        'Declares and opens the deck text file
        Dim theFile As New IO.StreamReader(fileNameRoot + deckFileName)




        ' Cards are read in file order, and each is placed at a random unused index, which
        ' shuffles the deck. Deck.txt must hold 40 cards of two lines each: the text, then an
        ' integer amount. CInt fails on a non-numeric amount line.
        For i = minCards To maxCards
            Dim needToDraw As Boolean = True
            ' This retries until it hits a free slot. The last card has a 1 in 40 chance per try.
            While needToDraw = True
                'Draws the card number (index to cardDrawn(maxCards)), using a random number
                Dim cardNumberToDraw = theDrawNumber.Next(minCards, maxCards + 1)
                'First of all check to see if it is as not drawn (as false)
                If cardDrawn(cardNumberToDraw) = False Then
                    'The cards has not been drawn, so draws, indicated by true in the cardDrawn(maxCards)
                    cardDrawn(cardNumberToDraw) = True
                    'In the deck put the deck info
                    deck(cardNumberToDraw) = New card(theFile.ReadLine(), CInt(theFile.ReadLine()))
                    needToDraw = False
                End If
            End While
        Next
        theFile.Close()
    End Sub
    Private Sub drawDeckDisplay()
        'Draws the pick deck deck
        With deckDisplay 'SKILL: 5.12 The With statement forms a shortcut to reference the deckDisplay properties 
            .Text = deckDefaultText
            .BorderStyle = BorderStyle.Fixed3D
            'SKILL: 5.2 A property is used - the left, top, width, and height of the deck
            .Left = 2 * squareBaseHorOffset + squareWidth
            .Top = 2 * squareBaseVertOffset + menuHeight + squareHeight
            .Width = squareWidth * 2
            .Height = squareHeight * 2
            'SKILL: 7.7 Setting properties are used to change the appearance of the DECK
            .TextAlign = ContentAlignment.MiddleCenter
        End With
        Controls.Add(deckDisplay)
    End Sub
    Private Sub setUpPlayers()
        'Sets the boardPosition of each player to Start (1) and stores the boardPosition of the player
        For i = 0 To numberOfPlayers - 1
            'SKILL: 1.4 An ARRAY of objects
            players(i) = New Player(playerID + (i + 1).ToString())
            playersDisplay(i) = New Label
            'SKILL: 5.2 A property is used - the left, top, width, and height of the different players names' display
            'SKILL: 5.12 The With statement forms a shortcut to reference the playersDisplay properties
            With playersDisplay(i)
                .BorderStyle = BorderStyle.Fixed3D
                .Left = 2 * squareBaseHorOffset + 4 * squareWidth
                ' Each player label is 35 pixels high, so the four labels stack into the 140-pixel
                ' band starting at y = 114.
                .Top = (2 * squareBaseVertOffset + menuHeight + squareHeight) + (squareHeight / 2 * i)
                .Width = squareWidth * 2
                .Height = squareHeight / 2
                'SKILL: 7.7 Setting properties are used to change the appearance of the screen
                .TextAlign = ContentAlignment.MiddleLeft
            End With
            Controls.Add(playersDisplay(i))
        Next
        updateDisplay()
        'Sets the initial hilite
        hilitePlayer(0)
    End Sub

    Private Sub updateDisplay()
        Dim i As Integer
        For i = 0 To numberOfPlayers - 1
            playersDisplay(i).Text = players(i).getID() + displayMoney + Format(players(i).getMoney(), "0.00")
            ' A player who is out shows only their ID and money, with the label greyed out.
            If players(i).getInGame() <> inGameNo Then
                playersDisplay(i).Text = playersDisplay(i).Text + comma + board(players(i).getPosition()).getName()
                playersDisplay(i).Enabled = True
            Else
                playersDisplay(i).Enabled = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' All fonts are reset first, so only one player is ever shown in bold italic.
    ''' </summary>
    Private Sub hilitePlayer(ByVal currentPlayer As Integer)
        'Emphasises the player by italicizing and emboldening the current text
        For i = 0 To numberOfPlayers - 1
            playersDisplay(i).Font = New System.Drawing.Font("microsoft sans serif", 8.25!, FontStyle.Regular)
            playersDisplay(i).ForeColor = Color.Black
        Next
        playersDisplay(currentPlayer).Font = New System.Drawing.Font("microsoft sans serif", 8.25!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic)
    End Sub
    Private Sub drawDice()
        'Draws the labels for the information of the die rolls
        For i = 0 To numberOfDice - 1
            'SKILL: 1.4 An ARRAY of objects
            lblDice(i) = New Label 'SKILL: 5.12 The With statement forms a shortcut to reference the label lblDice properties 
            With lblDice(i) 'SKILL: 5.2 A property is used - the left, top, width, and height of the different lblDice names' display
                .BorderStyle = BorderStyle.Fixed3D
                .Left = 2 * squareBaseHorOffset + 5 * squareWidth + squareHeight / 2 * i
                .Top = 3 * squareBaseVertOffset + menuHeight + 3 * squareHeight
                .Width = squareHeight / 2
                .Height = squareHeight / 2
                'SKILL: 7.7 Setting properties are used to change the appearance of the screen
                .TextAlign = ContentAlignment.MiddleCenter
                .Font = New System.Drawing.Font("microsoft sans serif", 20.0!, System.Drawing.FontStyle.Bold)
            End With
            Controls.Add(lblDice(i))
        Next
    End Sub
    Private Sub drawButton()
        'Draws the roll button
        With rollButton 'SKILL: 5.12 The With statement forms a shortcut to reference the form button properties 
            .Left = 2 * squareBaseHorOffset + 4 * squareWidth
            .Top = 3 * squareBaseVertOffset + menuHeight + 3 * squareHeight
            .Width = squareHeight
            .Height = squareHeight / 2
            'SKILL: 7.7 Setting properties are used to change the appearance of the screen
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = buttonText
        End With
        Controls.Add(rollButton)
    End Sub
    Private Sub drawLogo()
        'Draws a picture box for the game logo
        With logoBox
            'SKILL: 7.7 Setting properties are used to change the appearance of the screen
            .Left = 2 * squareBaseHorOffset + squareWidth
            .Top = menuHeight + 4 * squareHeight
            .Width = 2 * squareWidth + squareBaseHorOffset
            .Height = 2 * squareHeight + squareBaseVertOffset
            .ImageLocation = (fileNameRoot + "GameImage.png")
            .SizeMode = PictureBoxSizeMode.Zoom
        End With
        Controls.Add(logoBox)
    End Sub
    Public Sub drawInfoBox()
        'Draws the info box
        With infoBox 'SKILL: 5.12 The With statement forms a shortcut to reference the infoBox properties 
            .BorderStyle = BorderStyle.Fixed3D
            'SKILL: 5.2 A property is used - the left, top, width, and height of the info box
            .Left = 2 * squareBaseHorOffset + 4 * squareWidth
            .Top = menuHeight + 4 * squareHeight
            .Width = squareHeight * 2
            .Height = squareHeight * 2
            'SKILL: 7.7 Setting properties are used to change the appearance of the screen
            .TextAlign = HorizontalAlignment.Center
            'SKILL: 5.1 The dot operator is used to access a property
            .Multiline = True
            .ReadOnly = True
        End With
        Controls.Add(infoBox)
        infoBox.Hide()
    End Sub


    Private Sub setPlayerColours()
        'Sets the display colours for each of the players
        playersDisplay(0).BackColor = p1Colour
        playersDisplay(1).BackColor = p2Colour
        playersDisplay(2).BackColor = p3Colour
        ' The fourth colour goes to the last index, which is 3 while the arrays are sized for four
        ' players.
        playersDisplay(numberOfPlayers - 1).BackColor = p4Colour
    End Sub
#End Region
#Region "Button Event"
    Private Sub rollButton_Click() Handles rollButton.Click
        ' Start settings lock the player-count menu as soon as anyone rolls.
        doStartSettings()
        makeMove()
    End Sub
    Private Sub makeMove()
        'Moves the current player
        playerMove(players(currentPlayer))
        'Figures out the next player, also accounting for those out of the game
        currentPlayer = moveOn(currentPlayer)
        ' This skips players who are out and clears a missed turn as it passes, so a miss costs
        ' exactly one turn. The loop ends because bankruptcy always leaves at least one player in.
        While players(currentPlayer).getInGame() = inGameNo Or players(currentPlayer).getInGame() = Form1.inGameMissTurn
            If players(currentPlayer).getInGame() = Form1.inGameMissTurn Then
                players(currentPlayer).setInGame(inGameYes)
            End If
            currentPlayer = moveOn(currentPlayer)
        End While
        updateDisplay()
        hilitePlayer(currentPlayer)
        'Resets the deck Square
        deckDisplay.Text = deckDefaultText
        deckDisplay.BackColor = NonHilite
        ' The winner check runs after the turn has moved on and the display has been refreshed.
        If getNumberLeftInGame() = 1 Then
            getWinner()
        End If
    End Sub
    ''' <summary>
    ''' The index wraps to 0 after numberOfPlayers - 1, so players beyond the chosen count are never
    ''' reached.
    ''' </summary>
    Private Function moveOn(ByVal currentPlayer As Integer)
        'Get the next player
        If currentPlayer < numberOfPlayers - 1 Then
            'Increments the current player index if it is less than the number of players - 1
            currentPlayer = currentPlayer + 1
        Else
            'Sets the current player index to 0 if it gets to the last player
            currentPlayer = 0
        End If
        Return currentPlayer
    End Function
    Private Function getNumberLeftInGame() As Integer
        'Counts the number of players in the game
        Dim noInGame As Integer = 0
        For i = 0 To numberOfPlayers - 1
            If players(i).getInGame() <> inGameNo Then
                noInGame = noInGame + 1
            End If
        Next
        Return noInGame
    End Function
    Private Sub getWinner()
        Dim noInGame As Integer = 0
        For i = 0 To numberOfPlayers - 1
            If players(i).getInGame() <> inGameNo Then
                Using New Centered_MessageBox(Me)
                    MessageBox.Show(players(i).getID() + " Wins!", "Game Over", MessageBoxButtons.OK)
                End Using
                doStopSettings()
            Else
                noInGame = noInGame + 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Disabling the roll button also acts as the game-over flag that FormClosing checks.
    ''' </summary>
    Private Sub doStopSettings()
        rollButton.Enabled = False
        TwoToolStripMenuItem.Enabled = True
        ThreeToolStripMenuItem.Enabled = True
        FourToolStripMenuItem.Enabled = True
        NewGameToolStripMenuItem.Enabled = True
        StopGameToolStripMenuItem.Enabled = False
    End Sub
    Private Sub doStartSettings()
        TwoToolStripMenuItem.Enabled = False
        ThreeToolStripMenuItem.Enabled = False
        FourToolStripMenuItem.Enabled = False
        NewGameToolStripMenuItem.Enabled = False
        StopGameToolStripMenuItem.Enabled = True
    End Sub
    'Get the colour of a player
    'SKILL: 2.1 Analyse a situation to use a subprogram that has an argument 
    Public Function getPlayerColour(ByVal playerID As String) As System.Drawing.Color
        ' An ID other than "free" or P1 to P4 returns an empty Color. These literals must match
        ' the IDs built in setUpPlayers.
        Dim currentColour As System.Drawing.Color
        ' The info box shows unowned squares in the control colour, while the board paints them
        ' unownedColour.
        If playerID = Form1.unowned Then
            currentColour = NonHilite
        End If
        If playerID = "P1" Then
            currentColour = p1Colour
        End If
        If playerID = "P2" Then
            currentColour = p2Colour
        End If
        If playerID = "P3" Then
            currentColour = p3Colour
        End If
        If playerID = "P4" Then
            currentColour = p4Colour
        End If
        Return currentColour
    End Function
    'Display info box
    Private Sub putInInfo(ByVal theAnimal As Integer)
        'Places info in the infoBox text field when appropriate
        Dim theLevel As Integer = board(theAnimal).getCurrentLevel()
        infoBox.Text = vbCrLf + board(theAnimal).getName() + vbCrLf + vbCrLf
        infoBox.Text = infoBox.Text + "Price: £" + Format(board(theAnimal).getCost(), "0.00") + vbCrLf + vbCrLf
        ' A square that is unowned is also at level 0, so the level 0 tick shows only for owned
        ' squares.
        If theLevel = 0 And board(theAnimal).getOwned() <> Form1.unowned Then
            infoBox.Text = infoBox.Text + " ✔"
        End If
        infoBox.Text = infoBox.Text + "Level 0 Fine: £" + Format(board(theAnimal).getFine(0), "0.00") + vbCrLf
        If theLevel = 1 Then
            infoBox.Text = infoBox.Text + " ✔"
        End If
        infoBox.Text = infoBox.Text + "Level 1 Fine: £" + Format(board(theAnimal).getFine(1), "0.00") + vbCrLf
        If theLevel = 2 Then
            infoBox.Text = infoBox.Text + " ✔"
        End If
        infoBox.Text = infoBox.Text + "Level 2 Fine: £" + Format(board(theAnimal).getFine(2), "0.00") + vbCrLf
        If theLevel = 3 Then
            infoBox.Text = infoBox.Text + " ✔"
        End If
        infoBox.Text = infoBox.Text + "Level 3 Fine: £" + Format(board(theAnimal).getFine(3), "0.00")
        'Changes background information to the colour of the player
        infoBox.BackColor = getPlayerColour(board(theAnimal).getOwned())
    End Sub
#End Region
#Region "Menu Item Click"
    Private Sub TwoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TwoToolStripMenuItem.Click
        ' Only the labels are hidden. All four Player objects stay allocated.
        numberOfPlayers = 2
        playersDisplay(0).Show()
        playersDisplay(1).Show()
        playersDisplay(2).Hide()
        playersDisplay(3).Hide()
    End Sub
    Private Sub ThreeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThreeToolStripMenuItem.Click
        numberOfPlayers = 3
        playersDisplay(0).Show()
        playersDisplay(1).Show()
        playersDisplay(2).Show()
        playersDisplay(3).Hide()
    End Sub
    Private Sub FourToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FourToolStripMenuItem.Click
        numberOfPlayers = 4
        playersDisplay(0).Show()
        playersDisplay(1).Show()
        playersDisplay(2).Show()
        playersDisplay(3).Show()
    End Sub
    Private Sub StopGameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopGameToolStripMenuItem.Click
        Dim stopGameResult As DialogResult
        Using New Centered_MessageBox(Me)
            stopGameResult = MessageBox.Show("The game is not finished. Do you want to stop it?", gameName, MessageBoxButtons.YesNo)
            If stopGameResult = Windows.Forms.DialogResult.Yes Then
                'Reset the menu to original settings
                doStopSettings()
                Form4.ShowDialog()
            End If
        End Using
    End Sub
    Private Sub NewGameToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewGameToolStripMenuItem.Click
        doStartSettings()
        rollButton.Enabled = True
        'Resets the players to start.
        For i = 0 To maxNumberOfPlayers - 1
            ' This loops over all four players, so seats outside the chosen count are also reset.
            players(i).setInGame(inGameYes)
            players(i).setMoney(startingMoney)
            players(i).setPosition(squareStart)
        Next
        currentPlayer = 0
        updateDisplay()
        hilitePlayer(currentPlayer)
        'Resets the game
        For i = squareMin To squareMax
            board(i).resetLevel()
            board(i).setColour(unownedColour)
            board(i).setowned(unowned)
        Next
    End Sub
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.ShowDialog()
    End Sub
    Private Sub Form1_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' While the roll button is enabled a game is in progress, so closing asks first.
        If rollButton.Enabled = True Then
            Dim closeGameResult As DialogResult
            Using New Centered_MessageBox(Me)
                closeGameResult = MessageBox.Show("The game is not finished. Do you want to close Animalopoly?", gameName, MessageBoxButtons.YesNo)
                If closeGameResult = DialogResult.No Then
                    e.Cancel = True
                End If
            End Using
        End If
    End Sub
    Private Sub HelpToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem1.Click
        System.Diagnostics.Process.Start("Animalopoly_Help.chm")
    End Sub
#End Region
#End Region
#Region "Classes"
    ''' <summary>
    ''' The nested class reads Form1's constants for the start square, starting money and in-game
    ''' marker.
    ''' </summary>
    Class Player
#Region "Declarations"
        Private Property playerID As String
        Private Property boardPosition As Integer
        Private Property money As Double
        Private Property inGame As String
#End Region
#Region "Constructors"
        Public Sub New(ByVal givenID As String)
            'Constructor for a player
            boardPosition = squareStart
            money = startingMoney
            inGame = inGameYes
            playerID = givenID
        End Sub
#End Region
#Region "Methods"
        Public Function getPosition() As Integer
            Return boardPosition
        End Function
        Public Sub setPosition(ByVal givenPosition As Integer)
            boardPosition = givenPosition
        End Sub
        Public Function getMoney() As Double
            Return money
        End Function
        Public Sub setMoney(ByVal amount As Double)
            money = amount
        End Sub
        Public Sub setInGame(ByVal givenInGame As String)
            inGame = givenInGame
        End Sub
        Public Function getInGame() As String
            Return inGame
        End Function
        Public Sub setID(ByVal givenID As String)
            playerID = givenID
        End Sub
        Public Function getID() As String
            Return playerID
        End Function
#End Region
    End Class
    ''' <summary>
    ''' One board square. It owns its label, its fixed base cost, its level from 0 to 3 and its
    ''' owner ID, or "free".
    ''' </summary>
    Public Class animal
        Private Property animalName As String
        'Instance variable representing a level of an animal, initialised to level 0
        Private Property currentLevel As Integer = animalMinLevel
        Private ReadOnly Property cost As Integer
        'An instance variable that stores a reference to the control array element of the animal
        Private Property imageLink As New LabelEX
        ''' <summary>
        ''' This holds four fines, one per level from 0 to 3.
        ''' </summary>
        Private ReadOnly Property levelStop As Double() = New Double(animalMaxLevel) {}
        Private Property setSquare As Integer
        Private Property owned As String = Form1.unowned
        Private Class LabelEX : Inherits Label
            'When the lablelEx is entered
            Public Sub infoBoxShow(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
                'Places information in the info box, of the animal name, cost, and fines at different levels
                If Name <> CStr(squareStart) And Name <> CStr(squareMissATurn) Then
                    Form1.infoBox.Show()
                    Form1.putInInfo(Name)
                End If
            End Sub
            'When the lablelEx is left
            Public Sub infoBoxHide(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.MouseLeave

                Form1.infoBox.Hide()
            End Sub
        End Class
#Region "Constructors"

        Public Sub New(ByVal givenName As String, ByVal givenCost As Integer, ByVal theImageSource As String, ByVal givenForm As Control, ByVal givenLeft As Integer, ByVal givenTop As Integer, givenSetSquare As Integer, givenSquare As String)
            'Draws the image
            With imageLink
                .Size = New Size(squareWidth, squareHeight)
                .Location = New Point(givenLeft, givenTop)
                'Scales the image to fit the label
                Dim imageFile As Bitmap = CType(Image.FromFile(theImageSource), Bitmap)
                ' The scale is the smaller of the width and height ratios, which keeps the aspect
                ' ratio. A 140 by 100 image gives 0.5 and 0.7, so it is drawn at 70 by 50.
                Dim scaleXCalc As Double = .Width / imageFile.Width
                Dim scaleYCalc As Double = .Height / imageFile.Height
                Dim scale As Double
                If scaleYCalc < scaleXCalc Then
                    scale = scaleYCalc
                Else
                    scale = scaleXCalc
                End If
                Dim resized As Bitmap
                resized = New Bitmap(CInt(imageFile.Width * scale), CInt(imageFile.Height * scale))
                Dim g As Graphics = Graphics.FromImage(resized)
                g.DrawImage(imageFile, 0, 0, resized.Width, resized.Height)
                g.Dispose()
                imageFile.Dispose()
                .Image = resized
                'Center the top of the picture on the label
                .ImageAlign = ContentAlignment.TopCenter
                'SKILL: 7.7 Setting properties are used to change the appearance of the screen

                .BorderStyle = BorderStyle.FixedSingle

                .TextAlign = ContentAlignment.BottomCenter
                .Font = New System.Drawing.Font("microsoft sans serif", 8.25!, System.Drawing.FontStyle.Bold)
                .ForeColor = Color.Gold
                .BackColor = Color.Black
                ' The label Name is the square index as text. LabelEX and putInInfo both rely on
                ' this.
                .Name = givenSquare
            End With
            'Labels the name of the animal
            animalName = givenName
            'Sets the cost of the animal (a multiple of the boardmember)
            _cost = givenCost
            ' The label is added to the given form's controls when the square is built.
            givenForm.Controls.Add(imageLink)
            'Sets setSquare
            setSquare = givenSetSquare
            'Sets charge amounts for the four levels using cost
            levelStop(0) = cost * l0
            ' All four fines are fixed from the base cost here and never change.
            levelStop(1) = cost * l1
            levelStop(2) = cost * l2
            levelStop(3) = cost * l3
        End Sub
#End Region
#Region "Methods"
        Public Sub setColour(ByVal theColour As Color)
            'Sets the background colour of the animal including the animal
            imageLink.BackColor = theColour
            ' Gold text on the unowned colour and black text on player colours keep the name
            ' readable.
            If theColour = Form1.unownedColour Then
                imageLink.ForeColor = Color.Gold
            Else
                imageLink.ForeColor = Color.Black
            End If
        End Sub
        Public Function getCost() As Integer
            'Returns the cost of the animal
            Return cost
        End Function
        Public Sub upgrade() 'SKILL: 1.3 A PROCEDURE is a subroutine that does not return a value
            'Increments the current level of the animal if its not the highest level
            If currentLevel < animalMaxLevel Then
                ' The level never passes 3, so getAmountToCharge always indexes inside levelStop.
                currentLevel += 1
            End If
        End Sub
        Public Sub resetLevel() 'SKILL: 1.3 A PROCEDURE is a subroutine that does not return a value
            currentLevel = animalMinLevel
        End Sub
        Public Function getCurrentLevel()
            Return currentLevel
        End Function
        'SKILL: 1.3 A PROCEDURE is a subroutine that does not return a value
        Public Sub setowned(ByVal player As String)
            'User-defined property to set whether as square is owned
            owned = player
        End Sub
        Public Function getOwned() As String
            'Determines if the current square is owned
            Return owned
        End Function
        ''' <summary>
        ''' This uses the current level's fine from levelStop.
        ''' </summary>
        Public Function getAmountToCharge() As Double
            'Charges original cost *level
            Return levelStop(currentLevel)
        End Function
        Public Function getName() As String
            Return animalName
        End Function
        Public Sub setAnimalText(ByVal animalName As String)
            imageLink.Text = animalName
        End Sub
        Public Function getFine(ByVal level As Integer) As Double
            Return levelStop(level)
        End Function
#End Region
    End Class
    ''' <summary>
    ''' A deck card. After playerMove negates the amount, a positive file amount is an award and a
    ''' negative one is a fine.
    ''' </summary>
    Private Class card
#Region "Declarations"
        Private Property textToDisplay As String
        Private Property amount As Integer
#End Region
#Region "Constructors"
        Public Sub New(ByVal givenText As String, ByVal givenAmount As Integer)
            'Constructor for a text for a deck card (puts into the text to display and the amount
            'SKILL: 1.2 Assigns the textToDisplay and amount
            textToDisplay = givenText
            amount = givenAmount
        End Sub
#End Region
#Region "Methods"
        Public Function getTextToDisplay() As String
            Return textToDisplay
        End Function
        Public Function getAmount() As Integer
            Return amount
        End Function
#End Region
    End Class
#End Region
End Class
