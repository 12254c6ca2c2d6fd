Imports System.Security.Cryptography
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Dim emergencyConfiguaration As EmergencyConfiguaration
    Dim lg As Langue
    Dim information As Information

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

    Private Sub FlatCheckBox2_CheckedChanged(ByVal sender As Object)
        If (FlatCheckBox2.Checked = True) Then
            ' The stored value is the inverse of the box: checked writes 0, unchecked writes 1.
            emergencyConfiguaration.Fastcopy = 0
        Else
            emergencyConfiguaration.Fastcopy = 1
        End If
        Try
            ' The config file is rewritten on every change. Only an access denial is shown to the
            ' player; other exceptions propagate.
            emergencyConfiguaration.Save(information.GameDirectory + "\em4.cfg")
        Catch e As UnauthorizedAccessException
            MessageBox.Show(lg.MB6, lg.MB6_2, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs)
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
    Private Sub FlatToggle5_CheckedChanged(ByVal sender As Object)
        If FlatToggle5.Checked Then
            ChangeParking(True)
        Else
            ChangeParking(False)
        End If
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
