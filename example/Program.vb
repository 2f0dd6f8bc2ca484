' Example.exe FILE [X Y WIDTH HEIGHT THEME]: saves the values given to FILE, then reads FILE back.
Module Program
    Sub Main(args As String())
        ' One argument only reads FILE, six save then read it back, and any other count prints
        ' usage and stops.
        If args.Length <> 1 AndAlso args.Length <> 6 Then
            Console.WriteLine("Example.exe FILE [X Y WIDTH HEIGHT THEME]")
            Return
        End If
        Dim impostazioni As New Serializza
        If args.Length = 6 Then
            ' CInt throws on non-numeric text, so a bad argument ends the run before anything is
            ' saved.
            impostazioni.It = New Point(CInt(args(1)), CInt(args(2)))
            impostazioni.Immagine = New Size(CInt(args(3)), CInt(args(4)))
            impostazioni.tm = CInt(args(5))
            impostazioni.DataOra = Date.Now
            Console.WriteLine("Serializzazione: " & impostazioni.Serializzazione(impostazioni, args(0)))
        End If
        Dim letto = impostazioni.DeSerializzazione(args(0))
        If letto Is Nothing Then
            Console.WriteLine("Could not read " & args(0))
            Return
        End If
        ' Reflection lists each public property, so new ones print without changing this loop.
        For Each proprieta In GetType(Serializza).GetProperties()
            Console.WriteLine(proprieta.Name & " = " & proprieta.GetValue(letto).ToString())
        Next
    End Sub
End Module
