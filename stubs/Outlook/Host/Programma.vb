' Stand-in for Outlook.exe: Outlook.exe <part dll> [<control>] [item files...]. Starts the add-in,
' lists its controls, clicks the control with the items placed, reports the items and the Display()
' calls, then shuts the add-in down. One plain line each.
Imports Ol = Microsoft.Office.Interop.Outlook

Module Programma

    <STAThread>
    Function Main(ByVal args() As String) As Integer
        If args.Length = 0 Then
            Console.WriteLine("uso: Outlook.exe <dll del componente> [<controllo>] [file elementi .eml/.ics...]")
            Return 2
        End If
        Dim c As New Caricatore(args(0))
        c.Avvia()
        Console.WriteLine("parte " & c.Parte.GetName().Name & " " & c.Generazione)
        For Each x In c.Controlli
            Console.WriteLine(x)
        Next
        If args.Length > 1 Then
            Console.WriteLine("clic " & args(1))
            Try
                c.Esegui(args(1), args.Skip(2).ToArray())
            Catch ex As Exception
                Console.WriteLine("errore " & ex.Message)
            End Try
            For i = 0 To c.Elementi.Count - 1
                Console.WriteLine("elemento " & (i + 1) & " " & Caricatore.Descrivi(c.Elementi(i)))
            Next
            For Each d In Ol.Application.DisplayedItems
                Console.WriteLine("display " & Caricatore.Descrivi(d))
            Next
        End If
        c.Chiudi()
        Console.WriteLine("fine")
        Return 0
    End Function

End Module
