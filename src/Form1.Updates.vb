Imports System.Net
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Buttons"
    ''' <summary>
    ''' Jouer has two roles, chosen by its text. When the text equals lg.Jouer, a click starts the
    ''' game. Any other text, such as lg.JouerMAJ set by Updater, turns the click into an install.
    ''' That install runs only while the versions differ and UpdateAuto is on; otherwise the click
    ''' does nothing.
    ''' </summary>
    Private Async Sub Jouer_Click(sender As Object, e As EventArgs) Handles Jouer.Click
        If Jouer.Text = lg.Jouer Then
            ' The game is started only when the mod folder exists; without it the MB7 error is
            ' shown and nothing is launched.
            If My.Computer.FileSystem.DirectoryExists(information.GameDirectory & "\Mods\MOD LANTETRA") Then
                Try
                    If My.Computer.FileSystem.FileExists(information.GameDirectory & "\Em4.exe") Then
                        ' Chr(34) quotes the mod name so its space does not split it. The game
                        ' then receives three arguments: -game, -mod and MOD LANTETRA. Em4.exe is
                        ' preferred over Em4Deluxe.exe; with neither present, nothing starts and
                        ' no message is shown.
                        Process.Start(information.GameDirectory & "\Em4.exe", "-game -mod " & Chr(34) & "MOD LANTETRA" & Chr(34) & " ")
                    ElseIf My.Computer.FileSystem.FileExists(information.GameDirectory & "\Em4Deluxe.exe") Then
                        Process.Start(information.GameDirectory & "\Em4Deluxe.exe", "-game -mod " & Chr(34) & "MOD LANTETRA" & Chr(34) & " ")
                    End If
                    ' With FlatToggle3 checked, the launcher ends its whole process right after
                    ' starting the game.
                    If FlatToggle3.Checked = True Then
                        Environment.Exit(0)
                    End If
                Catch ex As Exception
                    ' Reached when Process.Start fails, for example when the executable cannot be
                    ' run.
                    MessageBox.Show(lg.MB8, lg.MB8_2, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Else
                MessageBox.Show(lg.MB7, lg.MB7_2, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            If information.VersionClient <> information.VersionServer And information.UpdateAuto = True Then
                Await UpdateClient()
            End If
        End If
    End Sub

    ''' <summary>
    ''' InfoBar acts as a button only while it shows the update offer that Updater puts there.
    ''' </summary>
    Private Async Sub InfoBar_Click(sender As Object, e As EventArgs) Handles InfoBar.Click
        If InfoBar.Text = lg.IBMAJ Then
            Await UpdateClient()
        End If
    End Sub

    ''' <summary>
    ''' Installs the French language files once. A language already set to fr counts as installed,
    ''' and MB9 is shown. Otherwise the steps are: download, extract, copy into Data\Lang\fr, then
    ''' record fr in the configuration. Any failure on the way shows MB10 and leaves the language
    ''' unchanged, so the install can be retried.
    ''' </summary>
    Private Async Sub FlatButton7_Click(sender As Object, e As EventArgs) Handles FlatButton7.Click
        Try
            If emergencyConfiguaration.Language = "fr" Then
                MessageBox.Show(lg.MB9, lg.MB9_2, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                ' The folder is emptied first because ZipFile.ExtractToDirectory throws when a
                ' file it would write already exists. CreateDirectory also creates the parent
                ' folder, which is where the zip below is written.
                ClearFolder(Path.GetTempPath & "\Launcher LANTETRA\patch")
                Dim patchPath As String = Path.GetTempPath & "\Launcher LANTETRA\patch-fr.zip"

                Using client As New WebClient
                    AddHandler client.DownloadProgressChanged, AddressOf client_ProgressChanged
                    InfoBar.Text = lg.IBPatch
                    FlatProgressBar1.Visible = True
                    FlatProgressBar1.Value = 0
                    Await client.DownloadFileTaskAsync(New Uri("http://downloads.example/telechargement/patchfr-911-em4.zip"), patchPath)
                End Using

                FlatProgressBar1.Visible = False
                InfoBar.Text = lg.IBPatch2
                ' The copy below expects the archive to hold a top folder patchfr-911-em4
                ' containing fr.
                Await ExtractAsync(patchPath, Path.GetTempPath & "\Launcher LANTETRA\patch")

                InfoBar.Text = lg.IBPatch3
                My.Computer.FileSystem.CopyDirectory(Path.GetTempPath & "\Launcher LANTETRA\patch\patchfr-911-em4\fr", information.GameDirectory & "\Data\Lang\fr", True)
                InfoBar.Text = lg.IBPatch4

                ' Set only after the copy succeeded; SaveConfig persists it, so the next click is
                ' refused with MB9.
                emergencyConfiguaration.Language = "fr"
                SaveConfig()

            End If
        Catch ex As Exception
            MessageBox.Show(lg.MB10, lg.MB10_2, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Refuses to install over an existing Lite folder. FlatButton13 is re-enabled in every case,
    ''' because UpdateLite catches its own exceptions and its task does not fault.
    ''' </summary>
    Private Async Sub FlatButton12_Click(sender As Object, e As EventArgs) Handles FlatButton12.Click

        If My.Computer.FileSystem.DirectoryExists(information.GameDirectory & "\Mods\MOD LANTETRA Lite") = True Then
            MessageBox.Show(lg.MB11, lg.MB11_2, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            FlatButton13.Enabled = False
            Await UpdateLite()
            FlatButton13.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as UpdateClient, but with the lite temp folder, the Lite mod folder
    ''' and FlatProgressBar2. It records no version. TabDebug is selected before anything starts.
    ''' </summary>
    Private Async Function UpdateLite() As Task
        Try
            FlatTabControl1.SelectedTab = TabDebug
            ClearFolder(Path.GetTempPath & "\Launcher LANTETRA\lite")
            Dim litePath As String = Path.GetTempPath & "\Launcher LANTETRA\lite\MOD LANTETRA Lite.zip"

            Using client As New WebClient
                AddHandler client.DownloadProgressChanged, AddressOf client2_ProgressChanged
                InfoBar.Text = lg.IBLite
                FlatProgressBar2.Visible = True
                FlatProgressBar2.Value = 0
                Await client.DownloadFileTaskAsync(New Uri(information.DowloadLinkLite), litePath)
            End Using

            ' The old folder is deleted only after the download succeeded, so a failed download
            ' leaves the installed Lite mod in place.
            If My.Computer.FileSystem.DirectoryExists(information.GameDirectory & "\Mods\MOD LANTETRA Lite") Then
                InfoBar.Text = lg.IBDelete
                Await RemoveMod(True)
            End If

            FlatProgressBar2.Visible = False
            InfoBar.Text = lg.IBLite3
            ' The archive is expected to hold the mod folder at its top. Copying the extracted
            ' root into Mods therefore yields Mods\MOD LANTETRA Lite.
            Await ExtractAsync(litePath, Path.GetTempPath & "\Launcher LANTETRA\lite\mod")

            InfoBar.Text = lg.IBPatch3
            My.Computer.FileSystem.CopyDirectory(Path.GetTempPath & "\Launcher LANTETRA\lite\mod", information.GameDirectory & "\Mods", True)
            InfoBar.Text = lg.IBLite4
            InfoBar.RectColor = Color.Green
        Catch ex As Exception
            MessageBox.Show(lg.MB12, lg.MB12_2, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    Private Async Sub ButUpdate_Click(sender As Object, e As EventArgs) Handles ButUpdate.Click
        Await Updater()
    End Sub

    Private Async Sub FlatButton17_Click(sender As Object, e As EventArgs) Handles FlatButton17.Click
        Await UpdateListServeur()
    End Sub

    Private Async Sub FlatButton8_Click(sender As Object, e As EventArgs) Handles FlatButton8.Click
        Await UpdateClient()
    End Sub

    Private Async Sub FlatButton9_Click(sender As Object, e As EventArgs) Handles FlatButton9.Click
        Await RemoveMod(False)
    End Sub
#End Region

    ''' <summary>
    ''' Reads the server's Information file; Jouer and InfoBar offer the update when its version is
    ''' not the installed one.
    ''' </summary>
    Private Async Function Updater() As Task
        ' GetTempFileName creates an empty file, which the download then overwrites.
        Dim serverFile As String = Path.GetTempFileName()
        Try
            Using client As New WebClient
                Await client.DownloadFileTaskAsync(New Uri("http://downloads.example/launcher/Information.xml"), serverFile)
            End Using
        Catch ex As WebException
            InfoBar.Text = lg.IBErreur
            Return
        End Try
        ' Only the server version and the two download links are taken from the server copy.
        ' GameDirectory, VersionClient and the options stay as stored locally before the file is
        ' saved.
        Dim server As Information = Information.load(serverFile)
        File.Delete(serverFile)
        information.VersionServer = server.VersionServer
        information.DowloadLink = server.DowloadLink
        information.DowloadLinkLite = server.DowloadLinkLite
        information.Save(InformationFile)
        ' This is a plain string comparison, so any difference counts, not only a newer number.
        ' For example, a client at 1.0 and a server at 2.0 turns Jouer into the update button.
        If information.VersionClient <> information.VersionServer Then
            Jouer.Text = lg.JouerMAJ
            InfoBar.Text = lg.IBMAJ
        Else
            Jouer.Text = lg.Jouer
        End If
    End Function

    ''' <summary>
    ''' The order is: download, remove the old mod, extract, copy, then record the version.
    ''' VersionClient changes only after the copy succeeded. On failure the MB12 error appears,
    ''' Jouer keeps offering the update, and the next click retries.
    ''' </summary>
    Private Async Function UpdateClient() As Task
        Try
            ClearFolder(Path.GetTempPath & "\Launcher LANTETRA\update")
            Dim modPath As String = Path.GetTempPath & "\Launcher LANTETRA\update\MOD LANTETRA.zip"

            Using client As New WebClient
                AddHandler client.DownloadProgressChanged, AddressOf client_ProgressChanged
                InfoBar.Text = lg.IBUpdate
                FlatProgressBar1.Visible = True
                FlatProgressBar1.Value = 0
                Await client.DownloadFileTaskAsync(New Uri(information.DowloadLink), modPath)
            End Using

            ' The deletion comes after the download, so a failed download keeps the installed mod.
            If My.Computer.FileSystem.DirectoryExists(information.GameDirectory & "\Mods\MOD LANTETRA") Then
                InfoBar.Text = lg.IBDelete
                Await RemoveMod(False)
            End If

            FlatProgressBar1.Visible = False
            InfoBar.Text = lg.IBUpdate3
            Await ExtractAsync(modPath, Path.GetTempPath & "\Launcher LANTETRA\update\mod")

            InfoBar.Text = lg.IBPatch3
            My.Computer.FileSystem.CopyDirectory(Path.GetTempPath & "\Launcher LANTETRA\update\mod", information.GameDirectory & "\Mods", True)
            InfoBar.Text = lg.IBUpdate4
            InfoBar.RectColor = Color.Green
            information.VersionClient = information.VersionServer
            information.Save(InformationFile)
            Jouer.Text = lg.Jouer
            ' The toggle is refreshed to show whether the newly installed mod has the file at the
            ' path ParkingScript returns.
            FlatToggle5.Checked = File.Exists(ParkingScript())
        Catch ex As Exception
            MessageBox.Show(lg.MB12, lg.MB12_2, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the mod's folder, or the Lite version's when lite is True.
    ''' </summary>
    Private Function RemoveMod(lite As Boolean) As Task
        ' The path is built on the calling thread; only the recursive delete runs on the thread
        ' pool, which keeps the window responsive. A missing folder is a no-op.
        Dim folder As String = information.GameDirectory & If(lite, "\Mods\MOD LANTETRA Lite", "\Mods\MOD LANTETRA")
        Return Task.Run(Sub()
                            If Directory.Exists(folder) Then Directory.Delete(folder, True)
                        End Sub)
    End Function

    Private Function ExtractAsync(zip As String, folder As String) As Task
        ' Extraction runs on the thread pool. The destination must not already contain the
        ' archive's files, which is why each caller empties its temp folder beforehand.
        Return Task.Run(Sub() ZipFile.ExtractToDirectory(zip, folder))
    End Function

    ''' <summary>
    ''' Empties the folder, creating it when it is missing.
    ''' </summary>
    Private Sub ClearFolder(folder As String)
        ' The recursive delete removes everything inside. CreateDirectory then also creates any
        ' missing parent, such as the Launcher LANTETRA temp folder.
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Directory.CreateDirectory(folder)
    End Sub

    Private Sub client_ProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        ' The percentage (0 to 100) is written straight into the bar.
        FlatProgressBar1.Value = e.ProgressPercentage
    End Sub

    Private Sub client2_ProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        FlatProgressBar2.Value = e.ProgressPercentage
    End Sub

End Class
