' Stand-in for the Urban Terror game client (ioUrbanTerror.exe), a host program that is not rebuilt here.
' It writes the folder it runs in and the arguments it got, as one line, to standard output and to
' ioUrbanTerror.log in that folder, so that a run or a test can read what the launcher passed.
Module Program
    Sub Main(args As String())
        Dim line As String = Environment.CurrentDirectory + " " + String.Join(" ", args)
        Console.WriteLine(line)
        IO.File.AppendAllText(IO.Path.Combine(Environment.CurrentDirectory, "ioUrbanTerror.log"), line + Environment.NewLine)
    End Sub
End Module
