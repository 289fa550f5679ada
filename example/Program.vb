''' <summary>
''' Beispiel: übernimmt den Teil der Anwendung, die das Plug-in lädt.
''' </summary>
Module Program
    Sub Main(ByVal args() As String)
        Dim user As String = If(args.Length > 0, args(0), Environment.UserName)
        If New clsUser().check_user(user) Then
            Console.WriteLine(user & " darf die Applikation verwenden.")
        Else
            Console.WriteLine(user & " darf die Applikation nicht verwenden.")
        End If
    End Sub
End Module
