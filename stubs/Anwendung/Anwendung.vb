' Stand-in für eine Anwendung aus Software.txt (und für das Setup einer Anwendung): der
' Web-Server-Stand-in (stubs/webserver.py) liefert dieses Programm als <Name>.exe im Update-Zip
' und als Setup-Datei aus. Es meldet nur, dass es gestartet wurde und mit welchen Argumenten:
' auf der Standardausgabe und in der Datei <Programmpfad>.log neben sich.
Module Anwendung
    Sub Main(ByVal sArgumente() As String)
        Dim sPfad As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        Dim sZeile As String = IO.Path.GetFileName(sPfad) & " gestartet " & Now.ToString("s") & ", Argumente: " & String.Join(" ", sArgumente)
        Console.WriteLine(sZeile)
        IO.File.AppendAllText(sPfad & ".log", sZeile & vbNewLine)
    End Sub
End Module
