Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Windows.Forms
Imports Test
Imports Xunit

Public Class LauncherTests
    ''' <summary>
    ''' Climbs four folders up from the test binaries' folder to reach the repository's stubs
    ''' folder.
    ''' </summary>
    Shared ReadOnly Stubs As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))
    ''' <summary>
    ''' Used to compare the texts the form shows against the same Langue strings.
    ''' </summary>
    Shared ReadOnly lg As New Langue

    ''' <summary>
    ''' Runs once for all tests. It starts the stub web server and routes every WebRequest through
    ''' it. As a result, any host in the launcher's URLs is answered from stubs/www by path.
    ''' </summary>
    Shared Sub New()
        ' Port 0 lets the system pick a free port; LocalEndpoint reveals it once the listener has
        ' started.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        ' Serve never returns. The thread is a background thread so it does not keep the test
        ' process alive.
        Dim serveur As New Thread(Sub() Server.Serve(listener, Path.Combine(Stubs, "www"))) With {.IsBackground = True}
        serveur.Start()
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", CType(listener.LocalEndpoint, IPEndPoint).Port)
    End Sub

    ''' <summary>A game folder with the stand-in game and its em4.cfg, and the launcher opened on it.</summary>
    Private Shared Function Open(Optional updateAuto As Boolean = False, Optional withMod As Boolean = False) As Form1
        ' Each test gets its own random game folder, so installs and config edits do not leak
        ' between tests.
        Dim game As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(game)
        File.Copy(Path.Combine(Stubs, "game", "em4.cfg"), Path.Combine(game, "em4.cfg"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Em4.exe"), Path.Combine(game, "Em4.exe"))
        If withMod Then
            ' The mod folder is created with an empty Parking.script, so FlatToggle5 starts
            ' checked.
            Dim command As String = Path.Combine(game, "Mods", "MOD LANTETRA", "Scripts", "Game", "Command")
            Directory.CreateDirectory(command)
            File.WriteAllText(Path.Combine(command, "Parking.script"), "")
        End If
        ' VersionClient 1.0 differs from the 2.0 served, so the update is offered once the server
        ' is read.
        Dim info As New Information With {.GameDirectory = game, .UpdateAuto = updateAuto, .VersionClient = "1.0"}
        info.Save(Path.Combine(game, "Information.xml"))
        ' Without this context, awaits inside the form's async handlers would resume on
        ' thread-pool threads. With it, they resume on this thread whenever WaitFor pumps
        ' messages.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' The tests later take the game folder back from TextBox1.
        Dim form As New Form1 With {.InformationFile = Path.Combine(game, "Information.xml")}
        form.Show()
        Return form
    End Function

    Private Shared Function Game(form As Form1, ParamArray parts As String()) As String
        Return Path.Combine(form.TextBox1.Text, Path.Combine(parts))
    End Function

    Private Shared Function ReadConfig(form As Form1) As EmergencyConfiguaration
        Return EmergencyConfiguaration.Load(Game(form, "em4.cfg"))
    End Function

    ''' <summary>
    ''' Polls for up to 30 seconds, pumping messages so that await continuations and timers run. The
    ''' final assert repeats the check, so a timeout fails the test.
    ''' </summary>
    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim limit As Date = Date.Now.AddSeconds(30)
        Do Until condition() OrElse Date.Now > limit
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Assert.True(condition())
    End Sub

    Private Shared Sub Click(control As Control)
        ' OnClick is protected, hence the reflection call. Invoke dispatches virtually, so
        ' overrides and the Click handlers run as for a real click.
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>Clicks the control and answers the message box with this caption that it must show.</summary>
    Private Shared Sub ClickToMessageBox(control As Control, caption As String)
        Dim seen As Boolean = False
        ' The timer ticks on the UI thread even while a modal box is open. Each tick closes every
        ' open form titled with the caption and records that one was seen. ToList copies the
        ' collection, so closing a form during the loop is allowed.
        Dim timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If box.Text = caption Then
                                           seen = True
                                           box.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
        Click(control)
        ' Fails the test if no such box appeared within the time limit.
        WaitFor(Function() seen)
        timer.Dispose()
    End Sub

    ''' <summary>Runs the action with the web server out of reach.</summary>
    Private Shared Sub Unreachable(action As Action)
        Dim proxy As IWebProxy = WebRequest.DefaultWebProxy
        ' Nothing listens on loopback port 1, so every download is refused and the launcher's
        ' error paths run. Finally restores the working proxy even when the action fails.
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", 1)
        Try
            action()
        Finally
            WebRequest.DefaultWebProxy = proxy
        End Try
    End Sub

    <Fact>
    Public Sub StartsWithItsTabsAndTheGameSettings()
        Dim form As Form1 = Open()
        Assert.Equal(5, form.FlatTabControl1.TabPages.Count)
        Assert.Equal("1024", form.TextBox2.Text)
        Assert.Equal("768", form.TextBox3.Text)
        Assert.Equal(1, form.FlatTrackBar1.Value)
        Assert.Equal("Joueur", form.TextBoxMultiplayerName.Text)
        Assert.True(form.RadioButton1.Checked)
        Assert.Equal(lg.Jouer, form.Jouer.Text)
    End Sub

    <Fact>
    Public Sub ConfigurationIsSavedAsUtf16AndReadBack()
        Dim config As EmergencyConfiguaration = EmergencyConfiguaration.Load(Path.Combine(Stubs, "game", "em4.cfg"))
        config.Language = "de"
        config.Width = 800
        Dim culture As Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
        ' The French culture writes 0,5. The assert on "0.5" checks that saving does not depend on
        ' the current culture.
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        config.MinCameraZ = 0.5
        Dim file As String = Path.GetTempFileName()
        config.Save(file)
        ' FF FE is the UTF-16 little-endian byte order mark.
        Assert.Equal({&HFF, &HFE}, IO.File.ReadAllBytes(file).Take(2).Select(Function(b) CInt(b)))
        Assert.Contains("""0.5""", IO.File.ReadAllText(file))
        config = EmergencyConfiguaration.Load(file)
        Assert.Equal("de", config.Language)
        Assert.Equal(800, config.Width)
        Assert.Equal(0.5, config.MinCameraZ)
        Thread.CurrentThread.CurrentCulture = culture
    End Sub

    <Fact>
    Public Sub LauncherOptionsAreSaved()
        Dim form As Form1 = Open()
        ' Setting the toggles alone must update Information.xml, without pressing any save button.
        form.FlatToggle1.Checked = True
        form.FlatCheckBox1.Checked = False
        Dim saved As Information = Information.load(form.InformationFile)
        Assert.True(saved.UpdateAuto)
        Assert.False(saved.Intro)
    End Sub

    <Fact>
    Public Sub UpdateIsOfferedThenInstalledByJouer()
        Dim form As Form1 = Open(updateAuto:=True)
        ' No click precedes this wait; with UpdateAuto set, the launcher reads the server by
        ' itself.
        WaitFor(Function() form.Jouer.Text = lg.JouerMAJ AndAlso form.InfoBar.Text = lg.IBMAJ)
        ' The first install attempt fails, must show MB12, and must leave Jouer offering the
        ' update so the next click retries.
        Unreachable(Sub() ClickToMessageBox(form.Jouer, lg.MB12_2))
        Click(form.Jouer)
        WaitFor(Function() form.Jouer.Text = lg.Jouer)
        Assert.True(File.Exists(Game(form, "Mods", "MOD LANTETRA", "version.txt")))
        Assert.Equal("2.0", Information.load(form.InformationFile).VersionClient)
        Assert.True(form.FlatToggle5.Checked)
        ' Jouer's text is blanked so the wait below proves Updater rewrote it. With equal
        ' versions, the text becomes lg.Jouer and no offer appears.
        form.Jouer.Text = ""
        Click(form.ButUpdate)
        WaitFor(Function() form.Jouer.Text = lg.Jouer)
        Assert.NotEqual(lg.IBMAJ, form.InfoBar.Text)
    End Sub

    <Fact>
    Public Sub RemovesTheMod()
        Dim form As Form1 = Open(withMod:=True)
        Click(form.FlatButton9)
        WaitFor(Function() Not Directory.Exists(Game(form, "Mods", "MOD LANTETRA")))
    End Sub

    <Fact>
    Public Sub InstallsTheLiteVersion()
        Dim form As Form1 = Open(updateAuto:=True)
        ' Waiting for the offer guarantees Updater has stored DowloadLinkLite, which UpdateLite
        ' downloads.
        WaitFor(Function() form.InfoBar.Text = lg.IBMAJ)
        Unreachable(Sub() ClickToMessageBox(form.FlatButton12, lg.MB12_2))
        Click(form.FlatButton12)
        WaitFor(Function() form.InfoBar.Text = lg.IBLite4)
        Assert.True(File.Exists(Game(form, "Mods", "MOD LANTETRA Lite", "version.txt")))
    End Sub

    <Fact>
    Public Sub InstallsTheFrenchPatchOnce()
        Dim form As Form1 = Open()
        Unreachable(Sub() ClickToMessageBox(form.FlatButton7, lg.MB10_2))
        Click(form.FlatButton7)
        WaitFor(Function() form.InfoBar.Text = lg.IBPatch4)
        Assert.True(File.Exists(Game(form, "Data", "Lang", "fr", "fr.xml")))
        Assert.Equal("fr", ReadConfig(form).Language)
        ' A second install is refused with MB9 because the language is now fr.
        ClickToMessageBox(form.FlatButton7, lg.MB9_2)
    End Sub

    <Fact>
    Public Sub JouerStartsTheGameWithTheModOnly()
        Dim form As Form1 = Open()
        ClickToMessageBox(form.Jouer, lg.MB7_2)
        Directory.CreateDirectory(Game(form, "Mods", "MOD LANTETRA"))
        Click(form.Jouer)
        ' The contents are awaited too, since the file can exist before its lines are written.
        WaitFor(Function() File.Exists(Game(form, "args.txt")) AndAlso File.ReadAllText(Game(form, "args.txt")).Contains("LANTETRA"))
        Assert.Equal({"-game", "-mod", "MOD LANTETRA"}, File.ReadAllLines(Game(form, "args.txt")))
    End Sub

    <Fact>
    Public Sub GameOptionsAreWrittenToEm4Cfg()
        Dim form As Form1 = Open()
        form.TextBox2.Text = "1280"
        form.TextBox3.Text = "1024"
        form.FlatTrackBar1.Value = 2
        form.TextBoxMultiplayerName.Text = "Testeur"
        ' The three buttons and RadioButton2 write em4.cfg themselves; the asserts below give the
        ' fields they must set.
        Click(form.FlatButton2)
        Click(form.FlatButton4)
        Click(form.FlatButton6)
        form.RadioButton2.Checked = True
        Dim config As EmergencyConfiguaration = ReadConfig(form)
        Assert.Equal({1280, 1024, 2, 0}, {config.Width, config.Heigth, config.Difficulty, config.Reflet})
        Assert.Equal(3000, config.MaxCameraZ)
        Assert.Equal({"Testeur", "0"}, {config.PlayerName, config.Shoot})
        Assert.Equal(Information.Zoom.Elevee, Information.load(form.InformationFile).ZoomLevel)
    End Sub

    <Fact>
    Public Sub LinksHandTheirPageToTheOpener()
        Dim form As Form1 = Open()
        Dim bin As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim opened As String = Path.Combine(bin, "opened")
        Directory.CreateDirectory(bin)
        ' A fake xdg-open is placed first on PATH and records the page it is asked to open. It
        ' writes to a .tmp file and then renames it, so WaitFor never reads a half-written file.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & opened & ".tmp"" && mv """ & opened & ".tmp"" """ & opened & """" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Click(form.Forum)
        WaitFor(Function() File.Exists(opened))
        Assert.Equal("http://downloads.example/forum/", File.ReadAllText(opened).Trim())
    End Sub

    <Fact>
    Public Sub ListsTheServersAndShowsTheSelectedOne()
        Dim form As Form1 = Open()
        Unreachable(Sub()
                        ' With the server out of reach, reading the list must end with the
                        ' IBErreur text.
                        Click(form.FlatButton17)
                        WaitFor(Function() form.InfoBar.Text = lg.IBErreur)
                    End Sub)
        Click(form.FlatButton17)
        ' The served list has three servers. Selecting the second one must fill the text boxes
        ' with its fields.
        WaitFor(Function() form.ListBox1.Items.Count = 3)
        form.ListBox1.SelectedIndex = 1
        Assert.Equal({"MOD LANTETRA", "Entrainement", "127.0.0.2", "58283", "Belgique", "1"}, {form.TextBox5.Text, form.TextBox8.Text, form.TextBox6.Text, form.TextBox7.Text, form.TextBox10.Text, form.TextBox9.Text})
        Assert.True(form.FlatToggle4.Checked)
        ' A reload must bind a new list object; the comparison is by reference.
        Dim before As Object = form.ListBox1.DataSource
        Click(form.FlatButton17)
        WaitFor(Function() form.ListBox1.DataSource IsNot before)
    End Sub

    <Fact>
    Public Sub FastCopyIsWrittenToEm4Cfg()
        Dim form As Form1 = Open()
        ' Checking FastCopy must store 0 in em4.cfg at once.
        form.FlatCheckBox2.Checked = True
        Assert.Equal(0, ReadConfig(form).Fastcopy)
    End Sub

    <Fact>
    Public Sub ParkingMovesItsScript()
        Dim form As Form1 = Open(withMod:=True)
        Dim script As String = Game(form, "Mods", "MOD LANTETRA", "Scripts", "Game", "Command", "Parking.script")
        Assert.True(form.FlatToggle5.Checked)
        ' Unchecking renames Parking.script to Parking.script.off, and checking renames it back.
        ' Both happen synchronously, as the asserts follow immediately.
        form.FlatToggle5.Checked = False
        Assert.True(File.Exists(script & ".off") AndAlso Not File.Exists(script))
        form.FlatToggle5.Checked = True
        Assert.True(File.Exists(script) AndAlso Not File.Exists(script & ".off"))
    End Sub
End Class
