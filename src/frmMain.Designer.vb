Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCredits As System.Windows.Forms.MenuItem
    Friend WithEvents tmrMain As System.Windows.Forms.Timer
    Friend WithEvents lblTimer As System.Windows.Forms.Label
    Friend WithEvents mnuOption As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSound As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents pnlInputScore As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblScore As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents sip As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents mnuCustom As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEasyGame As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTimeTrial As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHighScore As System.Windows.Forms.MenuItem

    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.mnuEasyGame = New System.Windows.Forms.MenuItem()
        Me.mnuTimeTrial = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.mnuHighScore = New System.Windows.Forms.MenuItem()
        Me.mnuCredits = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.mnuOption = New System.Windows.Forms.MenuItem()
        Me.mnuSound = New System.Windows.Forms.MenuItem()
        Me.mnuCustom = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.tmrMain = New System.Windows.Forms.Timer()
        Me.lblTimer = New System.Windows.Forms.Label()
        Me.pnlInputScore = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblScore = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.sip = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.mnuMain.MenuItems.Add(Me.MenuItem1)
        Me.mnuMain.MenuItems.Add(Me.mnuOption)
        Me.mnuMain.MenuItems.Add(Me.mnuAbout)
        Me.MenuItem1.MenuItems.Add(Me.mnuEasyGame)
        Me.MenuItem1.MenuItems.Add(Me.mnuTimeTrial)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem4)
        Me.MenuItem1.MenuItems.Add(Me.mnuHighScore)
        Me.MenuItem1.MenuItems.Add(Me.mnuCredits)
        Me.MenuItem1.MenuItems.Add(Me.MenuItem2)
        Me.MenuItem1.MenuItems.Add(Me.mnuExit)
        Me.MenuItem1.Text = "Game"
        Me.mnuEasyGame.Text = "Easy Game"
        Me.mnuTimeTrial.Text = "Time Trial"
        Me.MenuItem4.Text = "-"
        Me.mnuHighScore.Text = "Highscore"
        Me.mnuCredits.Text = "Credits"
        Me.MenuItem2.Text = "-"
        Me.mnuExit.Text = "Exit"
        Me.mnuOption.MenuItems.Add(Me.mnuSound)
        Me.mnuOption.MenuItems.Add(Me.mnuCustom)
        Me.mnuOption.Text = "Option"
        Me.mnuSound.Checked = True
        Me.mnuSound.Text = "Sound"
        Me.mnuCustom.Text = "Use Dictionary Word"
        Me.mnuAbout.Text = "About"
        Me.tmrMain.Interval = 1000
        Me.lblTimer.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblTimer.ForeColor = System.Drawing.Color.SaddleBrown
        Me.lblTimer.Location = New System.Drawing.Point(180, 253)
        Me.lblTimer.Size = New System.Drawing.Size(20, 15)
        Me.lblTimer.Text = "99"
        Me.lblTimer.Visible = False
        Me.pnlInputScore.Controls.Add(Me.Label3)
        Me.pnlInputScore.Controls.Add(Me.btnOK)
        Me.pnlInputScore.Controls.Add(Me.lblScore)
        Me.pnlInputScore.Controls.Add(Me.txtName)
        Me.pnlInputScore.Controls.Add(Me.Label2)
        Me.pnlInputScore.Controls.Add(Me.Label1)
        Me.pnlInputScore.Size = New System.Drawing.Size(240, 272)
        Me.pnlInputScore.Visible = False
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(48, 16)
        Me.Label3.Size = New System.Drawing.Size(144, 20)
        Me.Label3.Text = "--- New Highscore ---"
        Me.btnOK.Location = New System.Drawing.Point(88, 96)
        Me.btnOK.Text = "OK"
        Me.lblScore.Location = New System.Drawing.Point(56, 40)
        Me.lblScore.Text = "Label3"
        Me.txtName.Location = New System.Drawing.Point(56, 64)
        Me.txtName.Size = New System.Drawing.Size(160, 22)
        Me.txtName.Text = ""
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Size = New System.Drawing.Size(56, 20)
        Me.Label2.Text = "Name : "
        Me.Label1.Location = New System.Drawing.Point(8, 40)
        Me.Label1.Size = New System.Drawing.Size(56, 20)
        Me.Label1.Text = "Score : "
        Me.Controls.Add(Me.pnlInputScore)
        Me.Controls.Add(Me.lblTimer)
        Me.Menu = Me.mnuMain
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Text = "Hangman : Death Row"

    End Sub

End Class
