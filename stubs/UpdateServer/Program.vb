' Stand-in for the update server (updates.example), which can't be had here. Serves the files of a folder
' over HTTP at the port it is given, answering each GET with the file at the request's path, 404 where the
' folder has none. The updater reaches it through http_proxy, so requests also come in proxy form.
' Usage: UpdateServer.exe FOLDER PORT
Module Program
    Sub Main(args As String())
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://+:" & args(1) & "/")
        listener.Start()
        Console.WriteLine("Serving " & args(0) & " on port " & args(1))
        Do
            Dim context = listener.GetContext()
            Dim file = IO.Path.Combine(args(0), context.Request.Url.AbsolutePath.TrimStart("/"c))
            If IO.File.Exists(file) Then
                Dim data = IO.File.ReadAllBytes(file)
                context.Response.ContentLength64 = data.Length
                context.Response.OutputStream.Write(data, 0, data.Length)
            Else
                context.Response.StatusCode = 404
            End If
            context.Response.Close()
        Loop
    End Sub
End Module
