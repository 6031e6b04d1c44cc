Module Program
    ' Example.exe KEY [VALUE]: saves VALUE under KEY when given, then prints KEY's stored value.
    Sub Main(args As String())
        If args.Length = 0 Then
            Console.WriteLine("Usage: Example.exe KEY [VALUE]")
            Return
        End If
        Dim settings As New Adblockr.UserSettingsDatabase()
        If args.Length > 1 Then settings.SaveSetting(args(0), args(1))
        Console.WriteLine(If(settings.GetSetting(args(0)), $"Nothing is stored under {args(0)}."))
    End Sub
End Module
