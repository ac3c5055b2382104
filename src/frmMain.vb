' Runs a hangman game on one form, with an untimed mode and a timed mode. Resources and the word
' list are loaded once at startup, and settings and high scores are read from a text file beside
' the program. Mouse clicks, menu items and a timer change the shared GameStatus, GameType, Word,
' Tries, Time and Score fields, then call DrawScreen. DrawScreen paints the whole frame into an
' off-screen bitmap and copies it to the form, and the paint overrides reuse that bitmap so a
' repaint shows the last frame.
Imports System.Drawing.Imaging

Partial Public Class frmMain
    ''' <summary>
    ''' Starts as the assembly's CodeBase; frmMain_Load cuts it back to the folder with its trailing
    ''' backslash, and Setting.dat and Custom.txt are then appended to it.
    ''' </summary>
    Dim strAppPath As String = System.Reflection.Assembly.GetExecutingAssembly.GetName().CodeBase

    ''' <summary>
    ''' These values serve both GameStatus and GameType: as a game type, PLAYING means the untimed
    ''' mode and STOPPLAY the timed mode.
    ''' </summary>
    Const PLAYING As Integer = 1
    Const STOPPLAY As Integer = 2
    Const HIGHSCORE As Integer = 3
    Const CREDITS As Integer = 4
    Const NEXTLEVEL As Integer = 5
    Const LOSE As Integer = 6
    Const ANIMATION As Integer = 7

    Dim GameStatus As Byte
    Dim GameType As Byte

    ''' <summary>
    ''' Every frame is composed on bmpOff through gxOff and then copied to the screen in a single
    ''' draw.
    ''' </summary>
    Dim bmpOff As Bitmap
    Dim gxOff As Graphics
    ''' <summary>
    ''' Backgrounds are stored at indexes 1 to 4 (main, game, high scores, credits); index 0 is
    ''' never filled.
    ''' </summary>
    Const MaxSkinBackground As Integer = 4
    Dim bmpBackground(MaxSkinBackground) As Bitmap
    Dim bmpChosen As Bitmap
    Dim bmpCensored As Bitmap
    Dim bmpYouWin As Bitmap
    Dim bmpYouLose As Bitmap
    ''' <summary>
    ''' Filled at indexes 0 to 4 and picked by the remaining Tries, so each wrong guess shows a
    ''' different picture.
    ''' </summary>
    Dim bmpTries(MaxSkinBackground + 1) As Bitmap

    Dim SoundShout As CSound
    Dim SoundYouLose As CSound
    Dim SoundYouWin As CSound
    Dim SoundClick As CSound

    Dim IsUsingSound As Boolean
    Dim First As Boolean

    ''' <summary>
    ''' Holds "clue;word" lines from index 1 upward. Preset words come first and custom words are
    ''' appended after them, so WordListCount alone chooses which range StartNewLevel can pick from.
    ''' </summary>
    Dim WordList(25000) As String
    Dim WordListCount As Integer
    Dim WordListCountPreset As Integer
    Dim WordListCountCustom As Integer
    ''' <summary>
    ''' Indexes 1 to 26 stand for the letters A to Z; index 0 is unused.
    ''' </summary>
    Dim CharUsed(26) As Boolean
    ''' <summary>
    ''' One flag for each character position of Word; true means that character is drawn.
    ''' </summary>
    Dim WordCharShow(30) As Boolean
    Dim Word As String
    Dim Clue As String
    Dim Tries As Integer
    Dim Level As Integer
    Dim Time As Integer
    Dim Score As Integer

    ''' <summary>
    ''' Index 1 is the best score and 3 the lowest. EG holds the untimed mode and TT the timed mode;
    ''' index 0 is unused.
    ''' </summary>
    Dim HighEGScore(3) As Integer
    Dim HighEGName(3) As String
    Dim HighTTScore(3) As Integer
    Dim HighTTName(3) As String

    Sub PreInitGame()
        Dim b As Byte
        ' The buffer matches the client area at load time and is never resized afterwards.
        bmpOff = New Bitmap(Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        gxOff = Graphics.FromImage(bmpOff)
        For b = 1 To MaxSkinBackground
            bmpBackground(b) = New Bitmap(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.Background" & b & ".jpg"))
        Next
        For b = 0 To MaxSkinBackground
            bmpTries(b) = New Bitmap(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.Tries" & b & ".jpg"))
        Next
        bmpChosen = New Bitmap(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.Chosen.gif"))
        bmpCensored = New Bitmap(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.Censored.gif"))
        bmpYouWin = New Bitmap(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.YouWin.gif"))
        bmpYouLose = New Bitmap(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.YouLose.gif"))
        SoundShout = New CSound(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.Shout.wav"))
        SoundYouLose = New CSound(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.YouLose.wav"))
        SoundYouWin = New CSound(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.YouWin.wav"))
        SoundClick = New CSound(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.Click.wav"))

        Dim stream As IO.StreamReader
        Dim temp As String
        Try
            stream = New IO.StreamReader(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("PocketHangman.Wordlist.txt"))
            WordListCount = 0
            ' A Nothing line skips the count through Continue Do, and the Loop While test then
            ' ends the loop, so the word list stays 1-based and has no gaps.
            Do
                temp = stream.ReadLine
                If temp Is Nothing Then Continue Do
                WordListCount += 1
                WordList(WordListCount) = temp
            Loop While Not temp Is Nothing
            stream.Close()
            WordListCountPreset = WordListCount
            WordListCountCustom = WordListCount
        Catch ex As Exception
            MsgBox("Wordlist cannot be loaded")
            Exit Sub
        End Try

        ' Ready for the main screen. First stays true until custom words have been loaded once.
        GameStatus = STOPPLAY
        GameType = PLAYING
        First = True

    End Sub
    Sub LoadSetting()

        Dim strRead As String
        Dim sr As IO.StreamReader
        ' When there is no file, defaults are written first and then read straight back by the
        ' code below, so both paths fill the fields the same way.
        If Not IO.File.Exists(strAppPath & "Setting.dat") Then
            IsUsingSound = True
            HighEGName(1) = "AAA"
            HighEGName(2) = "BBB"
            HighEGName(3) = "CCC"
            HighEGScore(1) = 100
            HighEGScore(2) = 90
            HighEGScore(3) = 80
            HighTTName(1) = "AAA"
            HighTTName(2) = "BBB"
            HighTTName(3) = "CCC"
            HighTTScore(1) = 100
            HighTTScore(2) = 90
            HighTTScore(3) = 80
            WriteSetting()
        End If
        sr = IO.File.OpenText(strAppPath & "Setting.dat")
        strRead = sr.ReadLine
        Dim i As Integer = 1

        While Not strRead Is Nothing
            If i = 2 Then
                If strRead = "1" Then
                    IsUsingSound = True
                Else
                    IsUsingSound = False
                End If
                mnuSound.Checked = IsUsingSound
            ElseIf i >= 3 And i <= 5 Then
                ' The name is everything before the last semicolon and the score is everything
                ' after it, so a name may hold a semicolon.
                HighEGName(i - 2) = strRead.Substring(0, strRead.LastIndexOf(";"))
                HighEGScore(i - 2) = CInt(strRead.Substring(strRead.LastIndexOf(";") + 1))
            ElseIf i >= 6 And i <= 8 Then
                HighTTName(i - 5) = strRead.Substring(0, strRead.LastIndexOf(";"))
                HighTTScore(i - 5) = CInt(strRead.Substring(strRead.LastIndexOf(";") + 1))
            End If
            strRead = sr.ReadLine
            i += 1
        End While

        sr.Close()

    End Sub
    Sub WriteSetting()
        ' The file is always rewritten in full, in the same line order that LoadSetting reads.
        If IO.File.Exists(strAppPath & "Setting.dat") Then
            IO.File.Delete(strAppPath & "Setting.dat")
        End If

        Dim sw As IO.StreamWriter
        sw = IO.File.CreateText(strAppPath & "Setting.dat")
        sw.WriteLine("100")
        If IsUsingSound Then
            sw.WriteLine("1")
        Else
            sw.WriteLine("0")
        End If
        For i As Integer = 1 To 3
            sw.WriteLine(HighEGName(i) & ";" & HighEGScore(i).ToString)
        Next
        For i As Integer = 1 To 3
            sw.WriteLine(HighTTName(i) & ";" & HighTTScore(i).ToString)
        Next
        sw.Close()
    End Sub
    Sub StartNewLevel(ByVal Level As Integer)

        If Level = 1 Then Score = 0
        ' Rnd returns a value from 0 up to but not including 1, so Number runs from 1 to
        ' WordListCount. For example, with 100 words and Rnd = 0.537, Int(54.7) gives 54.
        Dim Number As Integer = Int(WordListCount * Rnd() + 1)
        ' The answer is the text after the first semicolon, in upper case, which matches the
        ' Chr(65 + n) letters checked in frmMain_MouseUp.
        Word = WordList(Number).Substring(WordList(Number).IndexOf(";") + 1).ToUpper
        Clue = WordList(Number).Substring(0, WordList(Number).IndexOf(";"))
        For i As Integer = 0 To Word.Length - 1
            ' Spaces are shown from the start, so they never need guessing and never keep a level
            ' from being completed.
            If Word.Chars(i) = " " Then
                WordCharShow(i) = True
            Else
                WordCharShow(i) = False
            End If
        Next
        For i As Integer = 1 To 26
            CharUsed(i) = False
        Next
        ' Five misses end the game: each miss lowers Tries, and Tries = 0 loses.
        Tries = 5

        GameStatus = PLAYING
        If GameType = PLAYING Then
            lblTimer.Visible = False
            tmrMain.Enabled = False
            ' In the untimed mode Time is set far above zero, so the Time = 0 test for losing
            ' cannot succeed.
            Time = 9999
        ElseIf GameType = STOPPLAY Then
            ' The time limit shrinks by 5 for each level, with a floor of 15: level 1 gives 45,
            ' level 7 gives 15, and level 8 would give 10 and so is raised to 15.
            Time = 50 - 5 * Level
            If Time <= 15 Then Time = 15
            lblTimer.Text = Time.ToString
            lblTimer.Visible = True
            tmrMain.Enabled = True
        End If
        DrawScreen()

    End Sub
    Sub ShowHighscore()
        GameStatus = HIGHSCORE
        lblTimer.Visible = False
        tmrMain.Enabled = False
        DrawScreen()
    End Sub
    Sub ShowCredits()
        GameStatus = CREDITS
        lblTimer.Visible = False
        tmrMain.Enabled = False
        DrawScreen()
    End Sub
    Sub ShowMainScreen()
        ' The timer is not stopped here; every path into this screen comes from a screen that had
        ' already stopped it.
        GameStatus = STOPPLAY
        lblTimer.Visible = False
        DrawScreen()
    End Sub
    ''' <summary>
    ''' Overlays the censored image on the frame already in bmpOff without redrawing anything else,
    ''' so it appears on top of the last game frame until the next DrawScreen.
    ''' </summary>
    Sub DrawCensored()
        Dim gx As Graphics

        Dim iaMaskTrans As New ImageAttributes
        ' White pixels in the overlay are treated as transparent.
        iaMaskTrans.SetColorKey(Color.White, Color.White)
        gxOff.DrawImage(bmpCensored, _
            New Rectangle(1, 1, bmpCensored.Width, bmpCensored.Height), _
            0, 0, bmpCensored.Width, bmpCensored.Height, _
            GraphicsUnit.Pixel, iaMaskTrans)
        gx = Me.CreateGraphics
        gx.DrawImage(bmpOff, 0, 0, Me.ClientRectangle, GraphicsUnit.Pixel)
        gx.Dispose()

    End Sub
    Sub DrawScreen()

        Dim gx As Graphics
        Dim iaMaskTrans As New ImageAttributes
        iaMaskTrans.SetColorKey(Color.White, Color.White)

        ' Every state redraws its background first, which clears the previous frame in the buffer.
        If GameStatus = STOPPLAY Then
            gxOff.DrawImage(bmpBackground(1), New Rectangle(0, 0, bmpBackground(1).Width, bmpBackground(1).Height), New Rectangle(0, 0, bmpBackground(1).Width, bmpBackground(1).Height), GraphicsUnit.Pixel)
        ElseIf GameStatus = PLAYING Or GameStatus = NEXTLEVEL Or GameStatus = LOSE Then
            gxOff.DrawImage(bmpBackground(2), New Rectangle(0, 0, bmpBackground(2).Width, bmpBackground(2).Height), New Rectangle(0, 0, bmpBackground(2).Width, bmpBackground(1).Height), GraphicsUnit.Pixel)
            ' At full tries no gallows picture is drawn; values 0-4 select the matching picture.
            If Tries < 5 Then
                gxOff.DrawImage(bmpTries(Tries), New Rectangle(35, 0, bmpTries(Tries).Width, bmpTries(Tries).Height), _
                                   New Rectangle(0, 0, bmpTries(Tries).Width, bmpTries(Tries).Height), GraphicsUnit.Pixel)
            End If
            'Draw Score
            gxOff.DrawString(("0000" & Score.ToString).Substring(("0000" & Score.ToString).Length - 4), New Font("Arial", 10, FontStyle.Bold), New SolidBrush(Color.White), 6, 25)

            ' Only the last two digits of the level are shown, for example 7 becomes "07".
            gxOff.DrawString(("00" & Level.ToString).Substring(("00" & Level.ToString).Length - 2), New Font("Arial", 10, FontStyle.Bold), New SolidBrush(Color.SaddleBrown), 184, 229)

            gxOff.DrawString("Clue : " & Clue, New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.SaddleBrown), 45, 200)

            ' Words up to 16 characters long, or with no space, go on one line centred on x = 120
            ' with 9 pixels per character. A 6-character word starts at 120 - 27 = 93.
            If Word.Length <= 16 Or Word.IndexOf(" ") < 0 Then
                For i As Integer = 0 To Word.Length - 1
                    ' Hidden letters appear as underscores while playing; after a loss they are
                    ' shown in white, while guessed letters stay black.
                    If Not WordCharShow(i) And GameStatus = PLAYING Then
                        gxOff.DrawString("_", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.Black), 120 - 9 * Word.Length / 2 + 9 * i, 173)
                    ElseIf Not WordCharShow(i) And GameStatus = LOSE Then
                        gxOff.DrawString(Word.Chars(i), New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.White), 120 - 9 * Word.Length / 2 + 9 * i, 173)
                    Else
                        gxOff.DrawString(Word.Chars(i), New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.Black), 120 - 9 * Word.Length / 2 + 9 * i, 173)
                    End If

                Next
            Else
                Dim words1, words2 As String
                words1 = ""
                words2 = Word
                ' The first line grows one whole word at a time until it is longer than 16
                ' characters or no spaces remain. For "THE QUICK BROWN FOX", words1 becomes "THE
                ' QUICK BROWN " and words2 "FOX".
                While words1.Length <= 16 And words2.IndexOf(" ") >= 0
                    words1 = words1 & words2.Substring(0, words2.IndexOf(" ")) & " "
                    words2 = words2.Substring(words2.IndexOf(" ") + 1)
                End While
                ' Removes the trailing space added after the last word of the first line.
                words1 = words1.Substring(0, words1.Length - 1)
                For i As Integer = 0 To words1.Length - 1
                    If Not WordCharShow(i) And GameStatus = PLAYING Then
                        gxOff.DrawString("_", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.Black), 120 - 9 * words1.Length / 2 + 9 * i, 167)
                    ElseIf Not WordCharShow(i) And GameStatus = LOSE Then
                        gxOff.DrawString(words1.Chars(i), New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.White), 120 - 9 * words1.Length / 2 + 9 * i, 167)
                    Else
                        gxOff.DrawString(words1.Chars(i), New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.Black), 120 - 9 * words1.Length / 2 + 9 * i, 167)
                    End If

                Next
                For i As Integer = 0 To words2.Length - 1
                    ' The position in Word is offset by the first line's length plus one for the
                    ' space dropped at the break. With "THE QUICK BROWN" (15), the F of FOX is
                    ' Word index 16.
                    If Not WordCharShow(words1.Length + i + 1) And GameStatus = PLAYING Then
                        gxOff.DrawString("_", New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.Black), 120 - 9 * words2.Length / 2 + 9 * i, 180)
                    ElseIf Not WordCharShow(words1.Length + i + 1) And GameStatus = LOSE Then
                        gxOff.DrawString(words2.Chars(i), New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.White), 120 - 9 * words2.Length / 2 + 9 * i, 180)
                    Else
                        gxOff.DrawString(words2.Chars(i), New Font("Arial", 8, FontStyle.Bold), New SolidBrush(Color.Black), 120 - 9 * words2.Length / 2 + 9 * i, 180)
                    End If

                Next
            End If

            Dim x, y As Integer
            For i As Integer = 1 To 26
                If CharUsed(i) Then
                    If i >= 1 And i <= 9 Then
                        x = i
                        y = 1
                    ElseIf i >= 10 And i <= 18 Then
                        x = i - 9
                        y = 2
                    ElseIf i >= 19 And i <= 26 Then
                        x = i - 18
                        y = 3
                    End If
                    gxOff.DrawImage(bmpChosen, New Rectangle(35 + 15 * (x - 1), 218 + 17 * (y - 1), 15, 17), _
                                   0, 0, bmpChosen.Width, bmpChosen.Height, _
                                   GraphicsUnit.Pixel, iaMaskTrans)
                End If
            Next
            If GameStatus = NEXTLEVEL Then
                ' The win or lose sound plays on every redraw in that state, not only when the
                ' state begins.
                If IsUsingSound Then SoundYouWin.Play()
                gxOff.DrawImage(bmpYouWin, New Rectangle(38, 105, bmpYouWin.Width, bmpYouWin.Height), _
                       0, 0, bmpYouWin.Width, bmpYouWin.Height, _
                       GraphicsUnit.Pixel, iaMaskTrans)
            ElseIf GameStatus = LOSE Then
                If IsUsingSound Then SoundYouLose.Play()
                gxOff.DrawImage(bmpYouLose, New Rectangle(38, 105, bmpYouLose.Width, bmpYouLose.Height), _
                       0, 0, bmpYouLose.Width, bmpYouLose.Height, _
                       GraphicsUnit.Pixel, iaMaskTrans)
            End If
        ElseIf GameStatus = HIGHSCORE Then
            gxOff.DrawImage(bmpBackground(3), New Rectangle(0, 0, bmpBackground(3).Width, bmpBackground(3).Height), New Rectangle(0, 0, bmpBackground(3).Width, bmpBackground(1).Height), GraphicsUnit.Pixel)
            For i As Integer = 1 To 3
                gxOff.DrawString(i & ". " & HighTTName(i).ToUpper, New Font("Arial", 9, FontStyle.Bold), New SolidBrush(Color.Black), 55, 120 + i * 13)
                gxOff.DrawString(HighTTScore(i).ToString, New Font("Arial", 9, FontStyle.Bold), New SolidBrush(Color.Black), 160, 120 + i * 13)
            Next
            For i As Integer = 1 To 3
                gxOff.DrawString(i & ". " & HighEGName(i).ToUpper, New Font("Arial", 9, FontStyle.Bold), New SolidBrush(Color.Black), 55, 205 + i * 13)
                gxOff.DrawString(HighEGScore(i).ToString, New Font("Arial", 9, FontStyle.Bold), New SolidBrush(Color.Black), 160, 205 + i * 13)
            Next
        ElseIf GameStatus = CREDITS Then
            gxOff.DrawImage(bmpBackground(4), New Rectangle(0, 0, bmpBackground(4).Width, bmpBackground(4).Height), New Rectangle(0, 0, bmpBackground(4).Width, bmpBackground(1).Height), GraphicsUnit.Pixel)
        End If

        ' The finished frame is copied to the screen in one step, so partial drawing is never
        ' shown.
        gx = Me.CreateGraphics
        gx.DrawImage(bmpOff, 0, 0, Me.ClientRectangle, GraphicsUnit.Pixel)
        gx.Dispose()

    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        ' Releases the drawing buffer and the backgrounds before the application exits.
        If Not bmpOff Is Nothing Then bmpOff.Dispose()
        If Not gxOff Is Nothing Then gxOff.Dispose()
        For b As Byte = 1 To MaxSkinBackground
            If Not bmpBackground(b) Is Nothing Then bmpBackground(b).Dispose()
        Next
        Application.Exit()
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Keeps everything up to and including the last backslash, leaving the program's folder.
        strAppPath = strAppPath.Substring(0, strAppPath.LastIndexOf("\") + 1)
        ' Seeds Rnd so each run picks different words.
        Randomize()
        PreInitGame()
        LoadSetting()
        ' Loading must come first: DrawScreen reads bmpOff, the backgrounds and GameStatus, which
        ' PreInitGame sets.
        DrawScreen()
    End Sub

    ''' <summary>
    ''' Left empty so only the off-screen frame is ever drawn to the form.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Repaints requested by the system reuse the last frame composed in bmpOff.
        e.Graphics.DrawImage(bmpOff, 0, 0, Me.ClientRectangle, GraphicsUnit.Pixel)
    End Sub

    Private Sub frmMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        If GameStatus = STOPPLAY Then
            ' The main menu items sit in the column x 129-206, in 15-pixel bands from y = 206:
            ' below 221 starts the untimed mode, below 236 the timed mode, and below 251 shows the
            ' high scores.
            If e.X >= 129 And e.X <= 206 Then
                If e.Y - 206 < 15 Then
                    GameType = PLAYING
                    Level = 1
                    StartNewLevel(1)
                ElseIf e.Y - 206 < 30 Then
                    GameType = STOPPLAY
                    Level = 1
                    StartNewLevel(1)
                ElseIf e.Y - 206 < 45 Then
                    ShowHighscore()
                End If
            End If
        ElseIf GameStatus = PLAYING Then
            If e.X >= 35 And e.X < 35 + 15 * 9 And e.Y > 218 And e.Y < 218 + 17 * 3 Then
                ' Converts the click to a cell of the letter grid. For x = 80, y = 240: column
                ' Int(45/15)+1 = 4 and row Int(22/17)+1 = 2, so i = 9 + 4 = 13, the letter M.
                Dim charX As Integer = Int((e.X - 35) / 15) + 1
                Dim charY As Integer = Int((e.Y - 218) / 17) + 1
                Dim i As Integer
                i = (charY - 1) * 9 + charX
                ' Row 3, column 9 gives 27, which has no letter and is ignored, as is a letter
                ' that has already been tried.
                If i <= 26 AndAlso Not CharUsed(i) Then
                    CharUsed(i) = True
                    Dim found As Boolean = False
                    For j As Integer = 0 To Word.Length - 1
                        If Word.Chars(j) = Chr(65 + i - 1) Then
                            WordCharShow(j) = True
                            ' Points are added for each occurrence: at level 3, a letter that
                            ' appears twice adds 2 x 13 = 26.
                            Score += 10 + Level
                            found = True
                        End If
                    Next

                    If Not found Then
                        Tries -= 1
                        ' While the wrong-guess pause runs, GameStatus matches no branch here, so
                        ' clicks processed by DoEvents during the delay are ignored.
                        GameStatus = ANIMATION
                        If IsUsingSound Then SoundShout.Play()
                        Dim tmp As Integer
                        ' Busy-waits about 250 ms and then 500 ms while still handling messages,
                        ' so the censored overlay shows between the shout and the redraw.
                        tmp = Environment.TickCount
                        While (Environment.TickCount - tmp) < 250
                            Application.DoEvents()
                        End While
                        DrawCensored()
                        tmp = Environment.TickCount
                        While (Environment.TickCount - tmp) < 500
                            Application.DoEvents()
                        End While
                        GameStatus = PLAYING
                        DrawScreen()
                        If Tries = 0 Or Time = 0 Then
                            tmrMain.Enabled = False
                            GameStatus = LOSE
                            DrawScreen()
                        End If
                    Else
                        If IsUsingSound Then SoundClick.Play()
                        DrawScreen()
                        ' found is reused here to mean "some character is still hidden"; when
                        ' nothing is hidden, the level is won.
                        found = False
                        For j As Integer = 0 To Word.Length - 1
                            If Not WordCharShow(j) Then
                                found = True
                                Exit For
                            End If
                        Next
                        If Not found Then
                            tmrMain.Enabled = False
                            GameStatus = NEXTLEVEL
                            DrawScreen()
                        End If
                    End If
                End If
            End If
        ElseIf GameStatus = HIGHSCORE Then
            ShowMainScreen()
        ElseIf GameStatus = CREDITS Then
            ShowMainScreen()
        ElseIf GameStatus = NEXTLEVEL Then
            ' A click on the win screen moves to the next level, keeping the current score.
            Level += 1
            StartNewLevel(Level)
        ElseIf GameStatus = LOSE Then
            ' A score enters the table only by beating the third-place score of the mode just
            ' played; otherwise the high scores are shown.
            If GameType = PLAYING And Score > HighEGScore(3) Or GameType = STOPPLAY And Score > HighTTScore(3) Then
                txtName.Text = ""
                lblScore.Text = Score.ToString
                pnlInputScore.Visible = True
            Else
                ShowHighscore()
            End If
        End If
    End Sub

    Private Sub mnuEasyGame_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEasyGame.Click
        GameType = PLAYING
        Level = 1
        StartNewLevel(1)
    End Sub

    Private Sub mnuTimeTrial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTimeTrial.Click
        GameType = STOPPLAY
        Level = 1
        StartNewLevel(1)
    End Sub

    Private Sub mnuHighScore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHighScore.Click
        ShowHighscore()
    End Sub

    Private Sub mnuCredits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCredits.Click
        ShowCredits()
    End Sub

    Private Sub tmrMain_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMain.Tick
        Time -= 1
        ' Shows the remaining time as two digits, for example 9 becomes "09".
        lblTimer.Text = ("00" & Time.ToString).Substring(("00" & Time.ToString).Length - 2)
        ' Stops the timer at zero so Time does not go negative and the lose screen is drawn once.
        If Time = 0 Then
            tmrMain.Enabled = False
            GameStatus = LOSE
            DrawScreen()
        End If
    End Sub

    Private Sub mnuSound_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSound.Click
        ' The menu check mark is the source of the sound setting, and the change is saved
        ' immediately.
        mnuSound.Checked = Not (mnuSound.Checked)
        IsUsingSound = mnuSound.Checked
        WriteSetting()
    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        ShowCredits()
    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Hides the on-screen keyboard that txtName_GotFocus enabled, together with the name
        ' panel.
        sip.Enabled = False
        pnlInputScore.Visible = False
        ' A blank name is saved as "---" so the high score line never has an empty name.
        If txtName.Text = "" Then
            txtName.Text = "---"
        End If


        If GameType = PLAYING Then
            ' Inserts the score into the untimed table and shifts lower entries down one place.
            ' Because the comparisons are strict, a tie does not displace an existing entry.
            If Score > HighEGScore(1) Then
                HighEGScore(3) = HighEGScore(2)
                HighEGName(3) = HighEGName(2)
                HighEGScore(2) = HighEGScore(1)
                HighEGName(2) = HighEGName(1)
                HighEGScore(1) = Score
                HighEGName(1) = txtName.Text
            ElseIf Score > HighEGScore(2) Then
                HighEGScore(3) = HighEGScore(2)
                HighEGName(3) = HighEGName(2)
                HighEGScore(2) = Score
                HighEGName(2) = txtName.Text
            ElseIf Score > HighEGScore(3) Then
                HighEGScore(3) = Score
                HighEGName(3) = txtName.Text
            End If

        ElseIf GameType = STOPPLAY Then
            ' Same insertion for the timed table.
            If Score > HighTTScore(1) Then
                HighTTScore(3) = HighTTScore(2)
                HighTTName(3) = HighTTName(2)
                HighTTScore(2) = HighTTScore(1)
                HighTTName(2) = HighTTName(1)
                HighTTScore(1) = Score
                HighTTName(1) = txtName.Text
            ElseIf Score > HighTTScore(2) Then
                HighTTScore(3) = HighTTScore(2)
                HighTTName(3) = HighTTName(2)
                HighTTScore(2) = Score
                HighTTName(2) = txtName.Text
            ElseIf Score > HighTTScore(3) Then
                HighTTScore(3) = Score
                HighTTName(3) = txtName.Text
            End If
        End If
        ' Saves before showing the table, so the new entry survives a restart.
        WriteSetting()
        ShowHighscore()
    End Sub

    Private Sub txtName_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.GotFocus

        ' Brings up the on-screen keyboard for entering the name.
        sip.Enabled = True

    End Sub

    Private Sub mnuCustom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCustom.Click
        mnuCustom.Checked = Not (mnuCustom.Checked)
        If mnuCustom.Checked Then
            Dim temp As String
            Dim stream As IO.StreamReader
            ' Custom.txt is read only the first time custom words are turned on. Later toggles
            ' just switch WordListCount between the preset count and the combined count.
            If First Then
                If IO.File.Exists(strAppPath & "Custom.txt") Then
                    stream = New IO.StreamReader(strAppPath & "Custom.txt")
                    Do
                        temp = stream.ReadLine
                        ' Only "clue;word" lines whose word fits WordCharShow are kept.
                        If temp Is Nothing OrElse temp.IndexOf(";") < 0 OrElse temp.Length - temp.IndexOf(";") - 1 > WordCharShow.Length Then Continue Do
                        ' Custom entries continue numbering after the preset words, because
                        ' WordListCountCustom starts equal to the preset count.
                        WordListCountCustom += 1
                        WordList(WordListCountCustom) = temp
                    Loop Until temp Is Nothing Or WordListCountCustom > 20000
                    stream.Close()
                End If
            End If
            ' The combined count lets StartNewLevel pick from preset and custom words alike.
            WordListCount = WordListCountCustom
            First = False
        Else
            ' Turning custom words off limits picks to the preset range; the custom entries stay
            ' stored for the next time.
            WordListCount = WordListCountPreset
        End If

    End Sub
End Class
