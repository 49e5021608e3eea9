''' <summary>
''' Builds a fixed-size dialog in which the current player settles a charge owed to the owner of the
''' square they stand on, using cash plus any squares they own. On load it lists every square the
''' current player owns, with its cost and a check box, and records the board index behind each row.
''' Every check-box change recalculates how much cash goes toward the charge, refreshes the cash and
''' owed figures, and enables Pay only when nothing remains owed. Pay then writes the player's
''' remaining cash back, hands the ticked squares to the owner, and credits that owner with the cash
''' paid. The nested check box reaches the form's fields through the Form2 default instance, so it
''' relies on the dialog shown being that instance.
''' </summary>
Public Class Form2

    Const titleBarHeight As Integer = 30
    Const vOffset As Integer = 10
    Const hOffset As Integer = 10
    Const txtHeadingWidth As Integer = 250
    Const txtHeadingHeight As Integer = 30
    Const btnFinishWidth As Integer = 80
    Const btnFinishHeight As Integer = 25
    Const animalsLabelWidth As Integer = 100
    Const animalsLabelHeight As Integer = 25
    Const pricesLabelWidth As Integer = 50
    Const pricesLabelHeight As Integer = 25
    Const checkBoxHeight As Integer = 25
    Const formWidth As Integer = 280

    Dim txtHeading As New TextBox()
    ''' <summary>
    ''' animals, prices, choices and positions are parallel arrays indexed by row; sized to
    ''' squareMax + 1, they can hold one row per board square.
    ''' </summary>
    Dim animals(Form1.squareMax) As Label
    Dim prices(Form1.squareMax) As Label
    Public choices(Form1.squareMax) As choiceBox
    ''' <summary>
    ''' Maps each row back to its board index, so Pay and the recalculation can reach the square
    ''' behind a ticked box.
    ''' </summary>
    Dim positions(Form1.squareMax) As Integer
    Dim cashLabel As Label = New Label()
    Public cashAmount As Label = New Label()
    Dim owedLabel As Label = New Label()
    Public owedAmount As Label = New Label()
    Dim overpaidLabel As Label = New Label()
    Public WithEvents btnFinish As Button = New Button()
    ''' <summary>
    ''' Counts rows while loading; the load handler then decrements it to the last row index, or -1
    ''' when the player owns nothing, and every row loop runs 0 To theCounter.
    ''' </summary>
    Public theCounter As Integer = 0
    ''' <summary>
    ''' Set only by a check-box change; Pay starts disabled, so at least one change has run before
    ''' Pay reads this value.
    ''' </summary>
    Private cashLeft As Double = 0
    ''' <summary>
    ''' Captured from the current player when the form is constructed, before the load handler runs.
    ''' </summary>
    Private cash As Double = Form1.players(Form1.currentPlayer).getMoney()
    Private cashPaid As Double = cash

    Private Sub Form2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Form1.owesTitle
        do_txtHeading()
        ' Each owned square gets one row; for example row 2 sits at Top 30 + 10 + 2 * 25 = 90,
        ' with the name at Left 10, the price at 120 and the box at 180.
        For ctr As Integer = Form1.squareMin To Form1.squareMax
            If Form1.board(ctr).getOwned() = Form1.players(Form1.currentPlayer).getID() Then
                animals(theCounter) = New Label

                With animals(theCounter)
                    .Left = hOffset
                    .Top = titleBarHeight + vOffset + theCounter * animalsLabelHeight
                    .Width = animalsLabelWidth
                    .Height = animalsLabelHeight
                    .TextAlign = ContentAlignment.MiddleRight
                    .Text = Form1.board(ctr).getName()
                End With

                Me.Controls.Add(animals(theCounter))

                prices(theCounter) = New Label

                With prices(theCounter)
                    .Left = hOffset + 11 * hOffset
                    .Top = titleBarHeight + vOffset + theCounter * pricesLabelHeight
                    .Width = pricesLabelWidth
                    .Height = pricesLabelHeight
                    .TextAlign = ContentAlignment.MiddleLeft
                    .Text = "£" + Format(Form1.board(ctr).getCost(), "0.00")
                End With

                Me.Controls.Add(prices(theCounter))

                choices(theCounter) = New choiceBox

                With choices(theCounter)
                    .Left = hOffset + 17 * hOffset
                    .Top = titleBarHeight + vOffset + theCounter * checkBoxHeight
                    .Width = checkBoxHeight
                    .Height = checkBoxHeight
                    .Text = ""
                End With

                Me.Controls.Add(choices(theCounter))

                positions(theCounter) = ctr
                theCounter += 1
            End If
        Next

        ' The cash, owed, warning and Pay rows continue below the square rows, using theCounter
        ' (still the row count here) plus 0 to 3 as their row numbers.
        With cashLabel
            .Left = hOffset
            .Top = titleBarHeight + vOffset + theCounter * animalsLabelHeight
            .Width = animalsLabelWidth
            .Height = animalsLabelHeight
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Cash"
        End With

        Me.Controls.Add(cashLabel)

        With cashAmount
            .Left = hOffset + 11 * hOffset
            .Top = titleBarHeight + vOffset + theCounter * pricesLabelHeight
            .Width = pricesLabelWidth
            .Height = pricesLabelHeight
            .TextAlign = ContentAlignment.MiddleLeft
            .Text = "£" + Format(Form1.players(Form1.currentPlayer).getMoney(), "0.00")
        End With

        Me.Controls.Add(cashAmount)

        With owedLabel
            .Left = hOffset
            .Top = titleBarHeight + vOffset + (theCounter + 1) * animalsLabelHeight
            .Width = animalsLabelWidth
            .Height = animalsLabelHeight
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "AMOUNT OWED"
        End With

        Me.Controls.Add(owedLabel)

        With owedAmount
            .Left = hOffset + 11 * hOffset
            .Top = titleBarHeight + vOffset + (theCounter + 1) * pricesLabelHeight
            .Width = pricesLabelWidth
            .Height = pricesLabelHeight
            .TextAlign = ContentAlignment.MiddleLeft
            ' Before any box is ticked, this shows the charge minus the player's money; the first
            ' check-box change overwrites it.
            .Text = "£" + Format(Form1.board(Form1.players(Form1.currentPlayer).getPosition()).getAmountToCharge() - Form1.players(Form1.currentPlayer).getMoney(), "0.00")
        End With

        Me.Controls.Add(owedAmount)

        With overpaidLabel
            .Left = hOffset
            .Top = titleBarHeight + vOffset + (theCounter + 2) * animalsLabelHeight
            .Width = formWidth - 2 * hOffset
            .Height = animalsLabelHeight
            .ForeColor = Color.Red
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = ""
        End With

        Me.Controls.Add(overpaidLabel)

        With btnFinish
            .Left = 10 * hOffset
            .Top = titleBarHeight + vOffset + (theCounter + 3) * btnFinishHeight
            .Width = btnFinishWidth
            .Height = btnFinishHeight
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "Pay"
            .Enabled = False
        End With

        Me.Controls.Add(btnFinish)

        Me.Width = formWidth
        ' The height fits the heading plus every row; with 3 square rows it is 30 + 40 + 7 * 25 +
        ' 20 = 265. Setting the minimum and maximum to this size with a fixed dialog border
        ' prevents resizing.
        Me.Height = txtHeadingHeight + vOffset * 4 + (theCounter + 4) * btnFinishHeight + 2 * vOffset
        Me.MinimumSize = Me.Size
        Me.MaximumSize = Me.Size
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' Turns the row count into the last row index, which the loops in btnFinish_click and
        ' choiceBox expect.
        theCounter -= 1
        btnFinish.Select()
    End Sub

    Private Sub do_txtHeading()
        With txtHeading
            .BorderStyle = BorderStyle.None
            ' Names the payer, the owner of the square the payer stands on, and that square's
            ' charge.
            .Text = Form1.players(Form1.currentPlayer).getID + " needs to pay " + Form1.board(Form1.players(Form1.currentPlayer).getPosition()).getOwned() + " £" + Format(Form1.board(Form1.players(Form1.currentPlayer).getPosition()).getAmountToCharge(), "0.00") + " with cash and Animals" + vbCrLf + "Please choose how you want to pay"
            .Left = hOffset
            .Top = hOffset
            .Width = txtHeadingWidth
            .Height = txtHeadingHeight
            .TextAlign = HorizontalAlignment.Center
            .Multiline = True
            .ReadOnly = True
        End With

        Me.Controls.Add(txtHeading)
    End Sub

    ''' <summary>
    ''' The current player's money becomes cashLeft first; ticked squares then change owner, and
    ''' finally the owner receives the cash.
    ''' </summary>
    Private Sub btnFinish_click() Handles btnFinish.Click
        Form1.players(Form1.currentPlayer).setMoney(cashLeft)

        For counter As Integer = 0 To theCounter
            If choices(counter).CheckState() = CheckState.Checked Then
                ' Each ticked square passes to the owner of the square the current player is on,
                ' loses its level and takes that owner's colour.
                Form1.board(positions(counter)).setowned(Form1.board(Form1.players(Form1.currentPlayer).getPosition()).getOwned())
                Form1.board(positions(counter)).resetLevel()
                Form1.board(positions(counter)).setColour(Form1.getPlayerColour(Form1.board(Form1.players(Form1.currentPlayer).getPosition()).getOwned()))
            End If
        Next

        ' Credits cashPaid, not the full charge, to the player whose ID matches the owner; squares
        ' handed over are not converted into money.
        For counter As Integer = 0 To Form1.numberOfPlayers - 1
            If Form1.players(counter).getID() = Form1.board(Form1.players(Form1.currentPlayer).getPosition()).getOwned Then
                Form1.players(counter).setMoney(Form1.players(counter).getMoney() + cashPaid)
            End If
        Next

        Me.Close()
        Me.Dispose()
    End Sub

    Public Class choiceBox : Inherits CheckBox

        ''' <summary>
        ''' Runs on every state change of any box and recomputes from all boxes rather than
        ''' adjusting for the one that changed, so the order of ticking does not matter.
        ''' </summary>
        Private Sub choiceBox_CheckChanged() Handles MyBase.CheckStateChanged
            Dim amountOwed As Double = Form1.board(Form1.players(Form1.currentPlayer).getPosition()).getAmountToCharge
            Dim amountStillOwed As Double = 0
            Dim animalsCost As Double = 0

            ' Pay is disabled and the warning cleared first, so they only return if this pass
            ' finds the charge covered.
            Form2.btnFinish.Enabled = False
            Form2.overpaidLabel.Text = ""

            For ctr As Integer = 0 To Form2.theCounter
                If Form2.choices(ctr).CheckState() = CheckState.Checked Then
                    animalsCost += Form1.board(Form2.positions(ctr)).getCost()
                End If
            Next

            ' Cash covers whatever the ticked squares leave, capped at the player's cash and
            ' floored at zero. Example: owed 200, cash 50, squares worth 120: the remaining 80
            ' exceeds 50, so 50 is paid and 30 stays owed, leaving Pay disabled. With squares
            ' worth 180, 20 comes from cash and nothing stays owed.
            If amountOwed - animalsCost > Form2.cash Then
                Form2.cashPaid = Form2.cash
            ElseIf amountOwed - animalsCost < 0 Then
                Form2.cashPaid = 0
            Else
                Form2.cashPaid = amountOwed - animalsCost
            End If

            ' Negative only when the ticked squares alone exceed the charge; squares worth 250
            ' against 200 give -50, so the owed figure shows 0 and the warning asks the player to
            ' review the selection.
            If amountOwed - animalsCost - Form2.cashPaid < 0 Then
                amountStillOwed = 0
                Form2.overpaidLabel.Text = "REVIEW " + UCase(Form1.thingPlural)
            Else
                amountStillOwed = amountOwed - animalsCost - Form2.cashPaid
            End If

            ' cashLeft is what Pay later writes back as the current player's money.
            Form2.cashLeft = Form2.cash - Form2.cashPaid
            Form2.cashAmount.Text = "£" + Format(Form2.cashPaid, "0.00")
            Form2.owedAmount.Text = "£" + Format(amountStillOwed, "0.00")

            ' Pay becomes usable whenever nothing is still owed, which includes selections that
            ' overpay.
            If amountStillOwed = 0 Then
                Form2.btnFinish.Enabled = True

            End If

        End Sub
    End Class

End Class
