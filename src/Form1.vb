Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the parsed em4.cfg. Only LoadGame assigns it, and only when the chosen game folder
    ''' holds that file.
    ''' </summary>
    Dim emergencyConfiguaration As EmergencyConfiguaration
    Dim lg As Langue
    Dim information As Information
    ''' <summary>
    ''' This is the launcher's own settings file, beside the executable. Each settings handler calls
    ''' information.Save on it right after changing a value, so the file always reflects the last
    ''' change.
    ''' </summary>
    Friend InformationFile As String = Application.StartupPath & "\Information.xml"

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FlatCheckBox2 As FlatCheckBox
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents FlatToggle4 As FlatToggle
    Friend WithEvents TextBox8 As TextBox
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents FlatToggle5 As FlatToggle

    Private Sub FlatCheckBox2_CheckedChanged(ByVal sender As Object) Handles FlatCheckBox2.CheckedChanged
        If (FlatCheckBox2.Checked = True) Then
            ' The stored value is the inverse of the box: checked writes 0, unchecked writes 1.
            emergencyConfiguaration.Fastcopy = 0
        Else
            emergencyConfiguaration.Fastcopy = 1
        End If
        ' The config file is rewritten on every change. Only an access denial is shown to the
        ' player; other exceptions propagate.
        SaveConfig()
    End Sub
    ''' <summary>
    ''' The list items are the Serveur objects bound in UpdateListServeur, so each box shows one
    ''' field of the chosen server line.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        ' SelectedItem is typed Object, so these members are resolved at run time.
        TextBox5.Text = ListBox1.SelectedItem.CurrentMod
        TextBox8.Text = ListBox1.SelectedItem.ServerName
        TextBox6.Text = ListBox1.SelectedItem.ServerAddr.ToString
        TextBox7.Text = ListBox1.SelectedItem.ServerPort
        TextBox10.Text = ListBox1.SelectedItem.Nation
        TextBox9.Text = ListBox1.SelectedItem.Player
        ' Only a value of exactly 1 turns the toggle on; any other value leaves it off.
        If ListBox1.SelectedItem.Password = 1 Then
            FlatToggle4.Checked = True
        Else
            FlatToggle4.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Whether the parking script is on is kept only in its file name. ChangeParking renames the
    ''' file, and LoadGame sets this toggle from whether Parking.script exists.
    ''' </summary>
    Private Sub FlatToggle5_CheckedChanged(ByVal sender As Object) Handles FlatToggle5.CheckedChanged
        If FlatToggle5.Checked Then
            ChangeParking(True)
        Else
            ChangeParking(False)
        End If
    End Sub

    ''' <summary>
    ''' Built from GameDirectory, so the path follows the folder last chosen through
    ''' FlatButton1_Click.
    ''' </summary>
    Private Function ParkingScript() As String
        Return information.GameDirectory & "\Mods\MOD LANTETRA\Scripts\Game\Command\Parking.script"
    End Function

    ''' <summary>
    ''' Example: with active True, "...\Parking.script.off" is moved to "...\Parking.script". With
    ''' active False, the move goes the other way. When the source file is absent, nothing is moved.
    ''' </summary>
    Private Sub ChangeParking(active As Boolean)
        Dim script As String = ParkingScript()
        Dim source As String = If(active, script & ".off", script)
        If File.Exists(source) Then File.Move(source, If(active, script, script & ".off"))
    End Sub

    ''' <summary>
    ''' Each line of the downloaded text describes one server as seven semicolon-separated fields:
    ''' mod, name, address, port, nation, player and password. A WebException only puts the error
    ''' text in the info bar and leaves the current list untouched.
    ''' </summary>
    Private Async Function UpdateListServeur() As Task
        Dim serveurs As New List(Of Serveur)
        Dim liste As String
        Try
            Using client As New WebClient
                liste = Await client.DownloadStringTaskAsync("http://downloads.example/launcher/serveurs.txt")
            End Using
        Catch ex As WebException
            InfoBar.Text = lg.IBErreur
            Return
        End Try
        ' Both CRLF and bare LF endings are accepted, and blank lines are dropped.
        For Each ligne In liste.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim f As String() = ligne.Split(";"c)
            ' A line with fewer than seven fields throws IndexOutOfRangeException, and an
            ' unparsable address throws FormatException from IPAddress.Parse.
            serveurs.Add(New Serveur With {.CurrentMod = f(0), .ServerName = f(1), .ServerAddr = IPAddress.Parse(f(2)), .ServerPort = f(3), .Nation = f(4), .Player = f(5), .Password = f(6)})
        Next
        ' The list is replaced as a whole, so servers from an earlier load do not remain.
        ListBox1.DataSource = serveurs
    End Function

    ''' <summary>
    ''' The order is needed here. lg must exist before any text or error message is shown, and
    ''' information must be loaded before LoadGame reads GameDirectory from it.
    ''' </summary>
    Private Async Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lg = New Langue
        ' Without a saved file, the launcher starts from a new Information with its default
        ' values.
        information = If(File.Exists(InformationFile), Information.load(InformationFile), New Information)
        LoadGame()
        FlatToggle1.Checked = information.UpdateAuto
        FlatCheckBox1.Checked = information.Intro
        Jouer.Text = lg.Jouer
        ' The updater runs only when automatic updates are enabled. Awaiting it inside this Async
        ' Sub lets the form appear without waiting for the update.
        If information.UpdateAuto Then
            Await Updater()
        End If
    End Sub

    ''' <summary>
    ''' Shows the game folder and, when it holds an em4.cfg, loads it and shows the game's options.
    ''' </summary>
    Private Sub LoadGame()
        ' The folder is shown even when it has no em4.cfg. In that case the option controls keep
        ' whatever values they already had.
        TextBox1.Text = information.GameDirectory
        If Not File.Exists(information.GameDirectory & "\em4.cfg") Then Return
        emergencyConfiguaration = EmergencyConfiguaration.Load(information.GameDirectory & "\em4.cfg")
        TextBox2.Text = emergencyConfiguaration.Width
        TextBox3.Text = emergencyConfiguaration.Heigth
        FlatTrackBar1.Value = emergencyConfiguaration.Difficulty
        TextBoxMultiplayerName.Text = emergencyConfiguaration.PlayerName
        ' This matches the inverted mapping in FlatCheckBox2_CheckedChanged: a stored 0 shows the
        ' box as checked.
        FlatCheckBox2.Checked = emergencyConfiguaration.Fastcopy = 0
        FlatToggle5.Checked = File.Exists(ParkingScript())
        ' The zoom choice is read from the launcher's settings, not from em4.cfg.
        If information.ZoomLevel = Test.Information.Zoom.Elevee Then
            RadioButton2.Checked = True
        Else
            RadioButton1.Checked = True
        End If
    End Sub

    Private Sub FlatButton1_Click(sender As Object, e As EventArgs) Handles FlatButton1.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            ' The new folder is saved first, so LoadGame then reads em4.cfg from that folder.
            information.GameDirectory = FolderBrowserDialog1.SelectedPath
            information.Save(InformationFile)
            LoadGame()
        End If
    End Sub

    Private Sub FlatToggle1_CheckedChanged(sender As Object) Handles FlatToggle1.CheckedChanged
        information.UpdateAuto = FlatToggle1.Checked
        information.Save(InformationFile)
    End Sub

    Private Sub FlatCheckBox1_CheckedChanged(sender As Object) Handles FlatCheckBox1.CheckedChanged
        information.Intro = FlatCheckBox1.Checked
        information.Save(InformationFile)
    End Sub

    Private Sub FlatButton2_Click(sender As Object, e As EventArgs) Handles FlatButton2.Click
        ' These four values are copied into the config only when this button is clicked. Editing
        ' the boxes alone writes nothing.
        emergencyConfiguaration.Width = TextBox2.Text
        emergencyConfiguaration.Heigth = TextBox3.Text
        emergencyConfiguaration.Difficulty = FlatTrackBar1.Value
        emergencyConfiguaration.PlayerName = TextBoxMultiplayerName.Text
        SaveConfig()
    End Sub

    Private Sub Reflet_Click(sender As Object, e As EventArgs) Handles FlatButton3.Click, FlatButton4.Click
        ' FlatButton3 stores 1 and FlatButton4 stores 0.
        emergencyConfiguaration.Reflet = If(sender Is FlatButton3, 1, 0)
        SaveConfig()
    End Sub

    Private Sub Shoot_Click(sender As Object, e As EventArgs) Handles FlatButton5.Click, FlatButton6.Click
        ' Unlike Reflet, Shoot is given the strings "1" and "0".
        emergencyConfiguaration.Shoot = If(sender Is FlatButton5, "1", "0")
        SaveConfig()
    End Sub

    Private Sub Zoom_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged
        ' Both radio buttons raise this event on each switch, one of them while being unchecked.
        ' Returning for that one keeps the settings from being saved twice.
        If Not sender.Checked Then Return
        ' The zoom is kept in both files: the level in Information.xml and the camera limit in
        ' em4.cfg.
        information.ZoomLevel = If(sender Is RadioButton1, Test.Information.Zoom.Normal, Test.Information.Zoom.Elevee)
        information.Save(InformationFile)
        ' Normal zoom gives a limit of 1500 and Elevee gives 3000.
        emergencyConfiguaration.MaxCameraZ = If(sender Is RadioButton1, 1500, 3000)
        SaveConfig()
    End Sub

    Private Sub SaveConfig()
        Try
            ' Always writes to em4.cfg in the current GameDirectory, the same path LoadGame read
            ' from.
            emergencyConfiguaration.Save(information.GameDirectory & "\em4.cfg")
        Catch e As UnauthorizedAccessException
            MessageBox.Show(lg.MB6, lg.MB6_2, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Liens_Click(sender As Object, e As EventArgs) Handles LienSite.Click, Forum.Click, Tuto.Click, PictureBox1.Click
        ' Forum and Tuto each open their own page, while LienSite and PictureBox1 both open the
        ' site root.
        Dim page As String = If(sender Is Forum, "http://downloads.example/forum/", If(sender Is Tuto, "http://downloads.example/tutoriel/", "http://downloads.example/"))
        Try
            Process.Start(page)
        Catch ex As ComponentModel.Win32Exception
            ' Mono on Linux cannot shell-execute an address: the desktop's opener takes it.
            Process.Start("xdg-open", page)
        End Try
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base form is disposed even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
