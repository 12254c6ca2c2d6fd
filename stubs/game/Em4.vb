' Stand-in for the game: it only writes the arguments it was started with, one a line, to args.txt
' beside itself (a path given with backslashes is read as Windows reads it).
Module Em4
    Sub Main(args As String())
        Dim exe As String = Reflection.Assembly.GetEntryAssembly().Location.Replace("\"c, IO.Path.DirectorySeparatorChar)
        IO.File.WriteAllLines(IO.Path.Combine(IO.Path.GetDirectoryName(exe), "args.txt"), args)
    End Sub
End Module
