<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.GameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NumberOfPlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TwoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ThreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FourToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewGameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopGameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GameToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(334, 25)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'GameToolStripMenuItem
        '
        Me.GameToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NumberOfPlayersToolStripMenuItem, Me.NewGameToolStripMenuItem, Me.StopGameToolStripMenuItem})
        Me.GameToolStripMenuItem.Name = "GameToolStripMenuItem"
        Me.GameToolStripMenuItem.Size = New System.Drawing.Size(54, 21)
        Me.GameToolStripMenuItem.Text = "Game"
        '
        'NumberOfPlayersToolStripMenuItem
        '
        Me.NumberOfPlayersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TwoToolStripMenuItem, Me.ThreeToolStripMenuItem, Me.FourToolStripMenuItem})
        Me.NumberOfPlayersToolStripMenuItem.Name = "NumberOfPlayersToolStripMenuItem"
        Me.NumberOfPlayersToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.NumberOfPlayersToolStripMenuItem.Text = "Number of Players"
        '
        'TwoToolStripMenuItem
        '
        Me.TwoToolStripMenuItem.Name = "TwoToolStripMenuItem"
        Me.TwoToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.TwoToolStripMenuItem.Text = "Two"
        '
        'ThreeToolStripMenuItem
        '
        Me.ThreeToolStripMenuItem.Name = "ThreeToolStripMenuItem"
        Me.ThreeToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.ThreeToolStripMenuItem.Text = "Three"
        '
        'FourToolStripMenuItem
        '
        Me.FourToolStripMenuItem.Name = "FourToolStripMenuItem"
        Me.FourToolStripMenuItem.Size = New System.Drawing.Size(109, 22)
        Me.FourToolStripMenuItem.Text = "Four"
        '
        'NewGameToolStripMenuItem
        '
        Me.NewGameToolStripMenuItem.Name = "NewGameToolStripMenuItem"
        Me.NewGameToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.NewGameToolStripMenuItem.Text = "New Game"
        '
        'StopGameToolStripMenuItem
        '
        Me.StopGameToolStripMenuItem.Name = "StopGameToolStripMenuItem"
        Me.StopGameToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.StopGameToolStripMenuItem.Text = "Stop Game"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem1, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(47, 21)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.HelpToolStripMenuItem1.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(334, 186)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents GameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NumberOfPlayersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TwoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FourToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewGameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopGameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
