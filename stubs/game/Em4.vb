' Stand-in for the game: it only writes the arguments it was started with, one a line, to args.txt
' beside itself.
Module Em4
    Sub Main(args As String())
        IO.File.WriteAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "args.txt"), args)
    End Sub
End Module
