''' <summary>
''' A multiplayer server, one line of serveurs.txt; ListBox1 shows it by its name.
''' </summary>
Public Class Serveur
    Public CurrentMod, ServerName As String
    Public ServerAddr As IPAddress
    Public ServerPort, Nation, Player, Password As String

    Public Overrides Function ToString() As String
        Return ServerName
    End Function
End Class
