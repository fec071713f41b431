' A stand-in for the web browser, run by xdg-open through the BROWSER environment variable. It
' opens nothing: it prints each URL it is given and appends it to the file that BROWSER_LOG names.
Module Browser
    Sub Main(ByVal Args() As String)
        Dim log As String = Environment.GetEnvironmentVariable("BROWSER_LOG")
        For Each url As String In Args
            Console.WriteLine("Browser: " & url)
            If String.IsNullOrEmpty(log) Then Continue For
            Dim line() As Byte = Text.Encoding.UTF8.GetBytes(url & vbLf)
            Using file As New IO.FileStream(log, IO.FileMode.OpenOrCreate, IO.FileAccess.Write, IO.FileShare.ReadWrite)
                ' Browsers started together take turns: each appends while it holds the file's lock.
                Do
                    Try
                        file.Lock(0, Long.MaxValue)
                        Exit Do
                    Catch ex As IO.IOException
                        Threading.Thread.Sleep(10)
                    End Try
                Loop
                file.Seek(0, IO.SeekOrigin.End)
                file.Write(line, 0, line.Length)
            End Using
        Next
    End Sub
End Module
