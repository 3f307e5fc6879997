' Stand-in for the product's installer, the package that the download web API hands out, which can't be had here.
' It only says that it ran and where from.
Module Installer
    Sub Main()
        Console.WriteLine("Installer stand-in ran: " & Reflection.Assembly.GetEntryAssembly().Location)
    End Sub
End Module
