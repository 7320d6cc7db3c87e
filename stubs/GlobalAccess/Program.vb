' Stand-in for Global Access, the program that the updater installs and starts:
' it only records that it was started, in started.txt beside itself.
Module Program

    Sub Main()
        IO.File.WriteAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "started.txt"), Date.Now.ToString())
    End Sub

End Module
