''' <summary>
''' One test for each job, through frmMain as the program starts it: the form shown, menu items
''' clicked and taps raised as mouse events on the form, with the real embedded resources.
''' Setting.dat and Custom.txt are read from the folder the program runs in, so each test gets a
''' new one.
''' </summary>
Public Class frmMainTests
    Implements IDisposable

    ''' <summary>
    ''' Each test class instance gets a fresh random folder name under the temp path, and xUnit
    ''' builds a new instance for every test, so no test sees another's Setting.dat or Custom.txt.
    ''' </summary>
    Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    ''' <summary>
    ''' Every form made by Start is kept here so Dispose can release it, including forms started
    ''' only to check what was saved.
    ''' </summary>
    Dim forms As New List(Of frmMain)

    Public Sub New()
        IO.Directory.CreateDirectory(folder)
        ' The program finds Setting.dat and Custom.txt by relative name, so moving the current
        ' directory points every form at this test's folder.
        Environment.CurrentDirectory = folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As frmMain In forms
            form.Dispose()
        Next
        ' The current directory is moved off the folder first, because on Windows a directory that
        ' is a process's current directory can fail to delete.
        Environment.CurrentDirectory = IO.Path.GetTempPath()
        IO.Directory.Delete(folder, True)
    End Sub

    Function Start() As frmMain
        Dim form As New frmMain
        forms.Add(form)
        form.Show()
        ' Processes the messages that Show queued, so the first screen is drawn before the test
        ' inspects it.
        Application.DoEvents()
        Return form
    End Function

    Shared Function GetField(ByVal form As frmMain, ByVal name As String) As Object
        Return GetType(frmMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    Shared Sub SetField(ByVal form As frmMain, ByVal name As String, ByVal value As Object)
        GetType(frmMain).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(form, value)
    End Sub

    ''' <summary>
    ''' The name of the state constant that GameStatus holds, such as "PLAYING".
    ''' </summary>
    Shared Function Status(ByVal form As frmMain) As String
        ' Picks the private constant named in capitals whose value equals GameStatus. First throws
        ' if none matches, so a state with no such constant fails the test here.
        Return GetType(frmMain).GetFields(BindingFlags.NonPublic Or BindingFlags.Static).First( _
            Function(f) f.IsLiteral AndAlso f.Name = f.Name.ToUpper AndAlso CInt(f.GetValue(Nothing)) = CInt(GetField(form, "GameStatus"))).Name
    End Function

    Shared Sub Tap(ByVal form As frmMain, ByVal x As Integer, ByVal y As Integer)
        ' Calling the protected Control.OnMouseUp raises the form's MouseUp event with a single
        ' left click at (x, y), just as a tap would.
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, _
            New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    ''' <summary>
    ''' Taps the middle of the letter's cell in the 9 by 3 grid at (35, 218).
    ''' </summary>
    Shared Sub TapLetter(ByVal form As frmMain, ByVal letter As Char)
        ' Subtracting 65 maps "A" to 0, so only capital letters work. For example, "K" gives i =
        ' 10, which is column 1 and row 1, so the tap lands at (35 + 15 + 7, 218 + 17 + 8) = (57,
        ' 243).
        Dim i As Integer = Asc(letter) - 65
        Tap(form, 35 + 15 * (i Mod 9) + 7, 218 + 17 * (i \ 9) + 8)
    End Sub

    Shared Sub TapAllLetters(ByVal form As frmMain, ByVal letters As IEnumerable(Of Char))
        ' Spaces are skipped and repeated letters are tapped once, so "ALL BALL" taps A, L and B.
        For Each letter As Char In letters.Where(Function(c) c <> " "c).Distinct.ToList
            TapLetter(form, letter)
        Next
    End Sub

    Shared Function Misses(ByVal form As frmMain) As IEnumerable(Of Char)
        ' Except returns the alphabet's letters that are absent from Word, in alphabetical order
        ' and without repeats. Take(5) gives five certain misses, which the tests tap to lose the
        ' current level.
        Return "ABCDEFGHIJKLMNOPQRSTUVWXYZ".Except(CStr(GetField(form, "Word"))).Take(5)
    End Function

    Shared Function ScreenPixel(ByVal form As frmMain) As Color
        ' One sample point of the off-screen bitmap is compared with ResourcePixel to tell which
        ' background or gallows picture is showing.
        Return CType(GetField(form, "bmpOff"), Bitmap).GetPixel(120, 100)
    End Function

    Shared Function ResourcePixel(ByVal name As String) As Color
        ' Resource names carry the "PocketHangman." prefix. A wrong name yields no stream, and the
        ' Bitmap constructor then throws.
        Return New Bitmap(GetType(frmMain).Assembly.GetManifestResourceStream("PocketHangman." & name)).GetPixel(60, 50)
    End Function

    ''' <summary>
    ''' Whether text of this colour is drawn between the two rows of the screen.
    ''' </summary>
    Shared Function ShowsText(ByVal form As frmMain, ByVal colour As Color, ByVal top As Integer, ByVal bottom As Integer) As Boolean
        Dim screen As Bitmap = CType(GetField(form, "bmpOff"), Bitmap)
        For y As Integer = top To bottom
            For x As Integer = 0 To screen.Width - 1
                ' Colours are compared by ARGB because Color equality also compares names, so
                ' Color.White would not equal the same colour read back from a bitmap.
                If screen.GetPixel(x, y).ToArgb = colour.ToArgb Then Return True
            Next
        Next
        Return False
    End Function

    <Fact>
    Sub StartShowsTheTitleScreenAndKeepsTheSettings()
        Dim form As frmMain = Start()
        Assert.Equal("Hangman : Death Row", form.Text)
        Assert.Equal({"Game", "Option", "About"}, form.mnuMain.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text))
        Assert.Equal("STOPPLAY", Status(form))
        Assert.Equal(ResourcePixel("Background1.jpg"), ScreenPixel(form))
        Dim wordlist As New IO.StreamReader(GetType(frmMain).Assembly.GetManifestResourceStream("PocketHangman.Wordlist.txt"))
        ' Splitting on LF leaves an empty entry after a final newline. Only non-empty lines count
        ' as words.
        Assert.Equal(wordlist.ReadToEnd.Split(ChrW(10)).Count(Function(l) l <> ""), GetField(form, "WordListCount"))
        Assert.Equal({"100", "1", "AAA;100", "BBB;90", "CCC;80", "AAA;100", "BBB;90", "CCC;80"}, IO.File.ReadAllLines("Setting.dat"))

        IO.File.WriteAllLines("Setting.dat", {"100", "1", "ZED;120", "BBB;90", "CCC;80", "AAA;100", "BBB;90", "YOU;85"})
        Dim again As frmMain = Start()
        ' The tables are used from index 1, so index 0 stays Nothing or 0.
        Assert.Equal({Nothing, "ZED", "BBB", "CCC"}, GetField(again, "HighEGName"))
        Assert.Equal({0, 120, 90, 80}, GetField(again, "HighEGScore"))
        Assert.Equal({Nothing, "AAA", "BBB", "YOU"}, GetField(again, "HighTTName"))
    End Sub

    <Fact>
    Sub EasyGameRevealsHitsCountsMissesAndGoesOnAfterAWin()
        Dim form As frmMain = Start()
        ' On the title screen, a tap at (150, 210) starts an easy game.
        Tap(form, 150, 210)
        Assert.Equal("PLAYING", Status(form))
        Dim word As String = CStr(GetField(form, "Word"))
        Dim wordlist As New IO.StreamReader(GetType(frmMain).Assembly.GetManifestResourceStream("PocketHangman.Wordlist.txt"))
        ' The word list holds "clue;word" lines.
        Assert.Contains(GetField(form, "Clue") & ";" & word, wordlist.ReadToEnd)

        Dim hit As Char = word.Chars(0)
        TapLetter(form, hit)
        ' A hit scores 11 for each place the letter occurs; "LEVEL" hit with L gives 22.
        Assert.Equal(11 * word.Count(Function(c) c = hit), GetField(form, "Score"))
        Dim shown As Boolean() = CType(GetField(form, "WordCharShow"), Boolean())
        ' Spaces are shown from the start, and otherwise only positions holding the hit letter are
        ' shown.
        Assert.All(Enumerable.Range(0, word.Length), Sub(i) Assert.Equal(word.Chars(i) = hit Or word.Chars(i) = " "c, shown(i)))

        TapLetter(form, Misses(form).First)
        Assert.Equal(4, GetField(form, "Tries"))
        ' One miss takes Tries to 4 and shows the matching gallows picture.
        Assert.Equal(ResourcePixel("Tries4.jpg"), ScreenPixel(form))

        TapAllLetters(form, word)
        Assert.Equal("NEXTLEVEL", Status(form))
        Dim score As Object = GetField(form, "Score")
        ' A tap on the next-level screen starts level 2 and keeps the score.
        Tap(form, 120, 100)
        Assert.Equal("PLAYING", Status(form))
        Assert.Equal(2, GetField(form, "Level"))
        Assert.Equal(score, GetField(form, "Score"))

        TapAllLetters(form, Misses(form))
        Assert.Equal("LOSE", Status(form))
        Assert.True(ShowsText(form, Color.White, 165, 195))
    End Sub

    <Fact>
    Sub TimeTrialCountsDownAndLosesAtZero()
        Dim form As frmMain = Start()
        form.mnuTimeTrial.PerformClick()
        Assert.True(form.lblTimer.Visible)
        Assert.Equal("45", form.lblTimer.Text)
        Assert.True(form.tmrMain.Enabled)

        SetField(form, "Time", 1)
        ' OnTick is invoked directly instead of waiting a second. Time goes from 1 to 0, the label
        ' shows "00", the timer stops and the game is lost.
        GetType(Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.tmrMain, New Object() {EventArgs.Empty})
        Assert.Equal("00", form.lblTimer.Text)
        Assert.False(form.tmrMain.Enabled)
        Assert.Equal("LOSE", Status(form))
        Assert.True(ShowsText(form, Color.White, 165, 195))

        form.mnuTimeTrial.PerformClick()
        form.mnuHighScore.PerformClick()
        ' Leaving a running time trial for the high-score view must stop the timer.
        Assert.False(form.tmrMain.Enabled)

        form.mnuTimeTrial.PerformClick()
        SetField(form, "Time", 1)
        form.tmrMain.Interval = 100
        TapLetter(form, Misses(form).First)
        Assert.Equal("LOSE", Status(form))
    End Sub

    <Fact>
    Sub TimeTrialGivesFiveSecondsLessEachLevelButNeverUnderFifteen()
        Dim form As frmMain = Start()
        form.mnuTimeTrial.PerformClick()
        ' Each pair is a level and its expected start time. 45 − 5 × (6 − 1) = 20 for level 6,
        ' while level 10 would give 0 and is held at 15.
        For Each level In {(6, "20"), (10, "15")}
            SetField(form, "Level", level.Item1 - 1)
            TapAllLetters(form, CStr(GetField(form, "Word")))
            ' Winning a level stops the countdown until the next level starts.
            Assert.False(form.tmrMain.Enabled)
            Tap(form, 120, 100)
            Assert.Equal(level.Item2, form.lblTimer.Text)
        Next
    End Sub

    <Fact>
    Sub LosingWithATopScoreTakesTheNameIntoThatModesTable()
        ' Sound is off in this file. The easy table's third place holds 0, so any positive score
        ' qualifies.
        IO.File.WriteAllLines("Setting.dat", {"100", "0", "AAA;500", "BBB;400", "CCC;0", "DDD;100", "EEE;90", "FFF;80"})
        Dim form As frmMain = Start()
        form.mnuEasyGame.PerformClick()
        TapLetter(form, CStr(GetField(form, "Word")).Chars(0))
        TapAllLetters(form, Misses(form))
        Tap(form, 120, 100)
        Assert.True(form.pnlInputScore.Visible)
        Dim score As String = GetField(form, "Score").ToString
        Assert.Equal(score, form.lblScore.Text)

        form.txtName.Focus()
        ' Focusing the name box turns on the on-screen keyboard, and OK turns it off again.
        Assert.True(form.sip.Enabled)
        form.txtName.Text = "ZO;E"
        form.btnOK.PerformClick()
        Assert.False(form.sip.Enabled)
        Assert.Equal("HIGHSCORE", Status(form))
        ' The name is stored as typed, semicolon included, and replaces the third place.
        Assert.Equal({"100", "0", "AAA;500", "BBB;400", "ZO;E;" & score, "DDD;100", "EEE;90", "FFF;80"}, IO.File.ReadAllLines("Setting.dat"))
        ' Rereading yields "ZO;E", so the name is taken as everything before the last semicolon.
        Assert.Equal("ZO;E", CType(GetField(Start(), "HighEGName"), String())(3))
    End Sub

    <Fact>
    Sub HighScoresRankStrictlyHigherScoresIntoTheirOwnMode()
        Dim form As frmMain = Start()
        form.mnuTimeTrial.PerformClick()
        ' 150 goes to the top, and an empty name is saved as "---". 110 pushes AAA out. A tie with
        ' 120 does not pass the existing 120, so TIE lands below it and replaces LOW.
        For Each entry In {("TOP", 150, "TOP;150 AAA;100 BBB;90"), ("", 120, "TOP;150 ---;120 AAA;100"), _
                           ("LOW", 110, "TOP;150 ---;120 LOW;110"), ("TIE", 120, "TOP;150 ---;120 TIE;120")}
            SetField(form, "Score", entry.Item2)
            ' Showing the panel directly runs the OK path without playing a game.
            form.pnlInputScore.Visible = True
            form.txtName.Text = entry.Item1
            form.btnOK.PerformClick()
            Assert.Equal(entry.Item3, String.Join(" ", IO.File.ReadAllLines("Setting.dat").Skip(5)))
        Next
        ' The easy table is untouched, because a time-trial score goes only into its own table.
        Assert.Equal("AAA;100 BBB;90 CCC;80", String.Join(" ", IO.File.ReadAllLines("Setting.dat").Skip(2).Take(3)))
    End Sub

    <Fact>
    Sub HighscoreShowsBothTablesUntilATap()
        Dim form As frmMain = Start()
        form.mnuHighScore.PerformClick()
        Assert.Equal("HIGHSCORE", Status(form))
        ' Both tables are drawn in black, one in each band of rows.
        Assert.True(ShowsText(form, Color.Black, 130, 175))
        Assert.True(ShowsText(form, Color.Black, 215, 260))
        Tap(form, 120, 100)
        Assert.Equal("STOPPLAY", Status(form))
        ' A tap at (150, 240) on the title screen leads to the screen with Background3.jpg.
        Tap(form, 150, 240)
        Assert.Equal(ResourcePixel("Background3.jpg"), ScreenPixel(form))
    End Sub

    <Fact>
    Sub CreditsAndAboutShowTheCreditsUntilATap()
        Dim form As frmMain = Start()
        ' Both menu items open the same credits screen.
        For Each item As MenuItem In {form.mnuCredits, form.mnuAbout}
            item.PerformClick()
            Assert.Equal(ResourcePixel("Background4.jpg"), ScreenPixel(form))
            Tap(form, 120, 100)
            Assert.Equal("STOPPLAY", Status(form))
        Next
    End Sub

    <Fact>
    Sub SoundOptionIsSavedAndRestoredAtTheNextStart()
        Dim form As frmMain = Start()
        Assert.True(form.mnuSound.Checked)
        form.mnuSound.PerformClick()
        Assert.False(form.mnuSound.Checked)
        Assert.False(CBool(GetField(form, "IsUsingSound")))
        Assert.Equal("0", IO.File.ReadAllLines("Setting.dat")(1))
        ' A new form reads the saved sound flag and leaves the item unticked.
        Assert.False(Start().mnuSound.Checked)
    End Sub

    <Fact>
    Sub DictionaryWordsJoinTheDrawOnlyWhileTicked()
        Dim form As frmMain = Start()
        Dim preset As Object = GetField(form, "WordListCount")
        form.mnuCustom.PerformClick()
        ' With no Custom.txt, ticking the option adds no words.
        Assert.Equal(preset, GetField(form, "WordListCount"))

        ' Lower case "magenta" is expected to be drawn as "MAGENTA", and the leading space in "
        ' THE QUICK BROWN FOX" is kept.
        IO.File.WriteAllLines("Custom.txt", {"Colour;magenta", "Tree;OAK", "ELEPHANT", "Long;ABCDEFGHIJKLMNOPQRST", _
                                             "Saying; THE QUICK BROWN FOX", "Saying;THE QUICK BROWN FOX JUMPS OVER IT"})
        form = Start()
        ' Four hundred draws make it very likely that each counted custom word comes up at least
        ' once.
        Dim draws As Func(Of List(Of String)) = Function() Enumerable.Range(1, 400).Select( _
            Function(i)
                form.mnuEasyGame.PerformClick()
                Return CStr(GetField(form, "Word"))
            End Function).ToList
        form.mnuCustom.PerformClick()
        Dim words As List(Of String) = draws()
        Assert.Contains("MAGENTA", words)
        Assert.Contains("ABCDEFGHIJKLMNOPQRST", words)
        Assert.Contains(" THE QUICK BROWN FOX", words)
        form.mnuCustom.PerformClick()
        Assert.DoesNotContain("MAGENTA", draws())
        IO.File.WriteAllLines("Custom.txt", {"Bird;OWL"})
        form.mnuCustom.PerformClick()
        ' The expected count is preset plus 4 although Custom.txt now holds one line, so the test
        ' expects the entries read when this form started to stay in use.
        Assert.Equal(preset + 4, GetField(form, "WordListCount"))
    End Sub

    <Fact>
    Sub ExitClosesTheProgram()
        Dim form As frmMain = Start()
        form.mnuExit.PerformClick()
        ' Closing takes effect once pending messages are processed.
        Application.DoEvents()
        Assert.False(form.Visible)
    End Sub
End Class
