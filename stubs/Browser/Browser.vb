' A stand-in for the web browser, run by xdg-open through the BROWSER environment variable. It
' opens nothing: it prints each URL it is given and appends it to the file that BROWSER_LOG names.
Module Browser
    Sub Main(ByVal Args() As String)
        For Each url As String In Args
            Console.WriteLine("Browser: " & url)
            Dim log As String = Environment.GetEnvironmentVariable("BROWSER_LOG")
            If Not String.IsNullOrEmpty(log) Then IO.File.AppendAllText(log, url & vbLf)
        Next
    End Sub
End Module
