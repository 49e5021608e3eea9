''' <summary>
''' Builds a fixed-size dialog in which the current player pays a fine, Form1.fineAmountToPass,
''' using cash plus any squares they own. Loading lists each owned square with its cost and a check
''' box, keeping the board index behind each row. Each check-box change recalculates the cash
''' needed, updates the displayed figures, and enables Pay once the fine is covered. Pay stores the
''' remaining cash and returns the ticked squares to the unowned state; the fine is credited to no
''' player. The nested check box uses the Form3 default instance to reach the form's fields.
''' </summary>
Public Class Form3

    Const titleBarHeight As Integer = 30
    Const vOffset As Integer = 10
    Const hOffset As Integer = 10
    Const txtHeadingWidth As Integer = 250
    Const txtHeadingHeight As Integer = 50
    Const btnFinishWidth As Integer = 80
    Const btnFinishHeight As Integer = 25
    Const animalsLabelWidth As Integer = 100
    Const animalsLabelHeight As Integer = 25
    Const pricesLabelWidth As Integer = 50
    Const pricesLabelHeight As Integer = 25
    Const checkBoxHeight As Integer = 25
    Const formWidth As Integer = 280

    Dim txtHeading As New TextBox()
    Dim animals(Form1.squareMax) As Label
    Dim prices(Form1.squareMax) As Label
    ''' <summary>
    ''' Rows are indexed from 0; choices is public so the nested check box can scan every box on
    ''' each change.
    ''' </summary>
    Public choices(Form1.squareMax) As choiceBox
    ''' <summary>
    ''' Holds the board index of the square shown in each row.
    ''' </summary>
    Dim positions(Form1.squareMax) As Integer
    Dim cashLabel As Label = New Label()
    Public cashAmount As Label = New Label()
    Dim owedLabel As Label = New Label()
    Public owedAmount As Label = New Label()
    Dim overpaidLabel As Label = New Label()
    Public WithEvents btnFinish As Button = New Button()
    ''' <summary>
    ''' Row count during loading, then the last row index after the load handler decrements it; -1
    ''' means no rows, so the row loops do nothing.
    ''' </summary>
    Public theCounter As Integer = 0
    Private cashLeft As Double = 0
    ''' <summary>
    ''' Read from the current player when the form is constructed; cashPaid starts at the full
    ''' amount until a box changes.
    ''' </summary>
    Private cash As Double = Form1.players(Form1.currentPlayer).getMoney()
    Private cashPaid As Double = cash

    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Form1.deckFineTitle
        do_txtHeading()
        ' The heading here is 50 tall, so rows start at 30 + 3 * 10 = 60; row 2 sits at Top 110.
        For ctr As Integer = Form1.squareMin To Form1.squareMax
            If Form1.board(ctr).getOwned() = Form1.players(Form1.currentPlayer).getID() Then
                animals(theCounter) = New Label

                With animals(theCounter)
                    .Left = hOffset
                    .Top = titleBarHeight + vOffset * 3 + theCounter * animalsLabelHeight
                    .Width = animalsLabelWidth
                    .Height = animalsLabelHeight
                    .TextAlign = ContentAlignment.MiddleRight
                    .Text = Form1.board(ctr).getName()
                End With

                Me.Controls.Add(animals(theCounter))

                prices(theCounter) = New Label

                With prices(theCounter)
                    .Left = hOffset + 11 * hOffset
                    .Top = titleBarHeight + vOffset * 3 + theCounter * pricesLabelHeight
                    .Width = pricesLabelWidth
                    .Height = pricesLabelHeight
                    .TextAlign = ContentAlignment.MiddleLeft
                    .Text = "£" + Format(Form1.board(ctr).getCost(), "0.00")
                End With

                Me.Controls.Add(prices(theCounter))

                choices(theCounter) = New choiceBox

                With choices(theCounter)
                    .Left = hOffset + 17 * hOffset
                    .Top = titleBarHeight + vOffset * 3 + theCounter * checkBoxHeight
                    .Width = checkBoxHeight
                    .Height = checkBoxHeight
                    .Text = ""
                End With

                Me.Controls.Add(choices(theCounter))

                positions(theCounter) = ctr
                theCounter += 1
            End If
        Next

        ' Summary rows follow the last square row, at row numbers theCounter through theCounter +
        ' 3.
        With cashLabel
            .Left = hOffset
            .Top = titleBarHeight + vOffset * 3 + theCounter * animalsLabelHeight
            .Width = animalsLabelWidth
            .Height = animalsLabelHeight
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "Cash"
        End With

        Me.Controls.Add(cashLabel)

        With cashAmount
            .Left = hOffset + 11 * hOffset
            .Top = titleBarHeight + vOffset * 3 + theCounter * pricesLabelHeight
            .Width = pricesLabelWidth
            .Height = pricesLabelHeight
            .TextAlign = ContentAlignment.MiddleLeft
            .Text = "£" + Format(Form1.players(Form1.currentPlayer).getMoney(), "0.00")
        End With

        Me.Controls.Add(cashAmount)

        With owedLabel
            .Left = hOffset
            .Top = titleBarHeight + vOffset * 3 + (theCounter + 1) * animalsLabelHeight
            .Width = animalsLabelWidth
            .Height = animalsLabelHeight
            .TextAlign = ContentAlignment.MiddleRight
            .Text = "AMOUNT OWED"
        End With

        Me.Controls.Add(owedLabel)

        With owedAmount
            .Left = hOffset + 11 * hOffset
            .Top = titleBarHeight + vOffset * 3 + (theCounter + 1) * pricesLabelHeight
            .Width = pricesLabelWidth
            .Height = pricesLabelHeight
            .TextAlign = ContentAlignment.MiddleLeft
            ' Initial figure is the fine minus the player's money; any check-box change replaces
            ' it.
            .Text = "£" + Format(Form1.fineAmountToPass - Form1.players(Form1.currentPlayer).getMoney(), "0.00")
        End With

        Me.Controls.Add(owedAmount)

        With overpaidLabel
            .Left = hOffset
            .Top = titleBarHeight + vOffset * 3 + (theCounter + 2) * animalsLabelHeight
            .Width = formWidth - 2 * hOffset
            .Height = animalsLabelHeight
            .ForeColor = Color.Red
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = ""
        End With

        Me.Controls.Add(overpaidLabel)

        With btnFinish
            .Left = 10 * hOffset
            .Top = titleBarHeight + vOffset * 3 + (theCounter + 3) * btnFinishHeight
            .Width = btnFinishWidth
            .Height = btnFinishHeight
            .TextAlign = ContentAlignment.MiddleCenter
            .Text = "Pay"
            .Enabled = False
        End With

        Me.Controls.Add(btnFinish)

        Me.Width = formWidth
        ' With 3 square rows the height is 50 + 40 + 7 * 25 + 20 = 285, then locked by equal
        ' minimum and maximum sizes.
        Me.Height = txtHeadingHeight + vOffset * 4 + (theCounter + 4) * btnFinishHeight + 2 * vOffset
        Me.MinimumSize = Me.Size
        Me.MaximumSize = Me.Size
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        ' Leaves theCounter as the last valid row index for the loops below.
        theCounter -= 1
        btnFinish.Select()
    End Sub

    Private Sub do_txtHeading()
        With txtHeading
            .BorderStyle = BorderStyle.None
            ' Two-line heading naming the payer and the fine.
            .Text = Form1.players(Form1.currentPlayer).getID + " needs to pay a fine of £" + Format(Form1.fineAmountToPass, "0.00") + " with cash and Animals" + vbCrLf + "Please choose how you want to pay"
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
    ''' The player's money is replaced by cashLeft; squares given up become unowned rather than
    ''' passing to another player.
    ''' </summary>
    Private Sub btnFinish_click() Handles btnFinish.Click
        Form1.players(Form1.currentPlayer).setMoney(cashLeft)

        For counter As Integer = 0 To theCounter
            If choices(counter).CheckState() = CheckState.Checked Then
                ' Resetting the level and colour along with ownership leaves the square in the
                ' unowned state.
                Form1.board(positions(counter)).setowned(Form1.unowned)
                Form1.board(positions(counter)).resetLevel()
                Form1.board(positions(counter)).setColour(Form1.unownedColour)
            End If
        Next


        Me.Close()
        Me.Dispose()
    End Sub

    Public Class choiceBox : Inherits CheckBox

        ''' <summary>
        ''' Recomputes the whole selection on each change: the ticked squares' costs are summed, and
        ''' cash covers the rest of the fine up to what the player holds.
        ''' </summary>
        Private Sub choiceBox_CheckChanged() Handles MyBase.CheckStateChanged
            Dim amountOwed As Double = Form1.fineAmountToPass
            Dim amountStillOwed As Double = 0
            Dim animalsCost As Double = 0

            ' Cleared before recalculating so a stale enabled Pay or warning never survives a
            ' change.
            Form3.btnFinish.Enabled = False
            Form3.overpaidLabel.Text = ""

            For ctr As Integer = 0 To Form3.theCounter
                If Form3.choices(ctr).CheckState() = CheckState.Checked Then
                    animalsCost += Form1.board(Form3.positions(ctr)).getCost()
                End If
            Next

            ' Example: fine 100, cash 30, squares worth 60: the remaining 40 exceeds 30, so all 30
            ' is paid and 10 stays owed. With squares worth 150, the difference is -50, so no cash
            ' is paid.
            If amountOwed - animalsCost > Form3.cash Then
                Form3.cashPaid = Form3.cash
            ElseIf amountOwed - animalsCost < 0 Then
                Form3.cashPaid = 0
            Else
                Form3.cashPaid = amountOwed - animalsCost
            End If

            ' When the squares alone exceed the fine, nothing is shown as owed and the warning
            ' asks the player to review the selection.
            If amountOwed - animalsCost - Form3.cashPaid < 0 Then
                amountStillOwed = 0
                Form3.overpaidLabel.Text = "REVIEW " + UCase(Form1.thingPlural)
            Else
                amountStillOwed = amountOwed - animalsCost - Form3.cashPaid
            End If

            ' cashLeft is the value Pay stores as the player's money.
            Form3.cashLeft = Form3.cash - Form3.cashPaid
            Form3.cashAmount.Text = "£" + Format(Form3.cashPaid, "0.00")
            Form3.owedAmount.Text = "£" + Format(amountStillOwed, "0.00")

            ' Pay is enabled for both exact and overpaying selections, since both leave nothing
            ' still owed.
            If amountStillOwed = 0 Then
                Form3.btnFinish.Enabled = True

            End If

        End Sub
    End Class
End Class
