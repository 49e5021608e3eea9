Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once, on its own UI thread, the way its Sub Main does, so that Form1 here is
''' the default instance that Form2, Form3 and the squares' labels reach. Each test runs its body
''' on that thread with Play. A timer there answers each box or dialog that opens with the next
''' reply queued, or else presses No or OK, and keeps what each message box said.
''' </summary>
Public Module Game
    Public ReadOnly Form1 As Global.Animalopoly.Form1 = StartProgram()
    Public ReadOnly Replies As New Queue(Of Action(Of Form))
    Public ReadOnly Said As New List(Of String)

    Private Function StartProgram() As Global.Animalopoly.Form1
        'Only the UI thread touches Windows Forms until its loop is idle: Mono's start is not safe
        'against another thread's first use
        Dim idle As New ManualResetEvent(False)
        Dim ui As New Thread(Sub()
                                 Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
                                 AddHandler Application.Idle, Sub() idle.Set()
                                 Global.Animalopoly.My.MyProject.Application.Run(New String() {})
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        idle.WaitOne()
        'Lets the window settle where the program puts it
        Thread.Sleep(1000)
        Dim theForm As Global.Animalopoly.Form1 = Application.OpenForms(0)
        theForm.Invoke(Sub()
                           Dim answerer As New System.Windows.Forms.Timer With {.Interval = 50}
                           AddHandler answerer.Tick, AddressOf Answer
                           answerer.Start()
                       End Sub)
        Return theForm
    End Function

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each open As Form In Application.OpenForms
            If open IsNot Form1 AndAlso open.Visible Then
                Dim text As FieldInfo = open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                If text IsNot Nothing Then
                    Said.Add(open.Text + ": " + text.GetValue(open))
                End If
                If Replies.Count > 0 Then
                    Replies.Dequeue()(open)
                ElseIf Not (Press(open, "No") OrElse Press(open, "OK")) Then
                    'A dialog that its reply left open is closed, so that the test fails, not hangs
                    open.Close()
                End If
                Return
            End If
        Next
    End Sub

    Public Function Press(ByVal open As Form, ByVal buttonText As String) As Boolean
        For Each theButton As Button In open.Controls.OfType(Of Button)()
            If theButton.Text = buttonText Then
                theButton.PerformClick()
                Return True
            End If
        Next
        Return False
    End Function

    Public Function Press(ByVal buttonText As String) As Action(Of Form)
        Return Sub(open) Press(open, buttonText)
    End Function

    Public Sub Play(ByVal body As Action)
        Form1.Invoke(body)
    End Sub

    ''' <summary>A private member of Form1: a method is called with the arguments, a field read.</summary>
    Public Function Inside(ByVal name As String, ParamArray args() As Object) As Object
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim theField As FieldInfo = GetType(Global.Animalopoly.Form1).GetField(name, flags)
        If theField IsNot Nothing Then
            Return theField.GetValue(Form1)
        End If
        Return GetType(Global.Animalopoly.Form1).GetMethod(name, flags).Invoke(Form1, args)
    End Function

    ''' <summary>A new game of the given size, started from the menu as after a stopped game.</summary>
    Public Sub NewGame(ByVal numberOfPlayers As Integer)
        Replies.Clear()
        Inside("doStopSettings")
        Form1.NumberOfPlayersToolStripMenuItem.DropDownItems(numberOfPlayers - 2).PerformClick()
        Form1.NewGameToolStripMenuItem.PerformClick()
        Said.Clear()
    End Sub

    ''' <summary>Gives the square to the player at the level.</summary>
    Public Sub Own(ByVal square As Integer, ByVal playerID As String, Optional ByVal level As Integer = 0)
        Form1.board(square).setowned(playerID)
        Form1.board(square).setColour(Form1.getPlayerColour(playerID))
        For i = 1 To level
            Form1.board(square).upgrade()
        Next
    End Sub

    Public Function SquareLabel(ByVal square As Integer) As Label
        Return Form1.Controls(square.ToString())
    End Function
End Module
