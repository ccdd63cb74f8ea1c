''' <summary>
''' Stand-in for the upload server that can't be had here: answers the status check, takes
''' uploads (PUT .../upload_file/{type}/{realm}/{user}/{token}/xml/) into its own folder and serves
''' the version files, mods and the update exe from its data folder. The program reaches it
''' through http_proxy, with the original host in each URL.
''' Usage: AduServer.exe port dataFolder uploadFolder [token]
''' </summary>
Module Server
    Sub Main(ByVal args As String())
        Dim sData As String = args(1), sUploads As String = args(2)
        Dim sToken As String = If(args.Length > 3, args(3), String.Empty)
        Dim oListener As New HttpListener
        oListener.Prefixes.Add(String.Format("http://+:{0}/", args(0)))
        oListener.Start()
        Console.WriteLine("Listening on port " & args(0))
        While True
            Dim oContext As HttpListenerContext = oListener.GetContext()
            Try
                Answer(oContext, sData, sUploads, sToken)
            Catch ex As Exception
                Console.WriteLine("Error: " & ex.Message)
            End Try
            oContext.Response.Close()
        End While
    End Sub

    Sub Answer(ByVal oContext As HttpListenerContext, ByVal sData As String, ByVal sUploads As String, ByVal sToken As String)
        Dim sPath As String = oContext.Request.Url.AbsolutePath
        Dim sParts() As String = sPath.Trim("/"c).Split("/"c)
        Console.WriteLine(oContext.Request.HttpMethod & " " & oContext.Request.Url.ToString)
        If sPath.EndsWith("/upload_check/xml/") Then
            Reply(oContext, "<response><status>0</status></response>")
        ElseIf oContext.Request.HttpMethod = "PUT" AndAlso sParts.Length = 6 AndAlso sParts(0) = "upload_file" Then
            Dim sType As String = sParts(1), sRealm As String = sParts(2), sUser As String = sParts(3)
            Dim oBody As New MemoryStream
            oContext.Request.InputStream.CopyTo(oBody)
            If sToken.Length > 0 AndAlso sParts(4) <> sToken Then
                Reply(oContext, "<response><status>5</status><message>Bad Token</message></response>")
            ElseIf oBody.Length = 0 Then
                Reply(oContext, "<response><status>6</status><data><file><status>1</status><message>Empty file</message></file></data></response>")
            Else
                Dim sFolder As String = Path.Combine(sUploads, sType, sRealm, sUser)
                Directory.CreateDirectory(sFolder)
                File.WriteAllBytes(Path.Combine(sFolder, String.Format("{0}.bin", Directory.GetFiles(sFolder).Length + 1)), oBody.ToArray)
                Reply(oContext, String.Format("<response><status>0</status><data><player><link>http://www.uploadservice.example/player/{0}/{1}</link></player></data></response>", sRealm, sUser))
            End If
        Else
            Dim sFile As String = Path.Combine(sData, Uri.UnescapeDataString(sPath.TrimStart("/"c)))
            If File.Exists(sFile) Then
                Dim bContent() As Byte = File.ReadAllBytes(sFile)
                oContext.Response.ContentLength64 = bContent.Length
                oContext.Response.OutputStream.Write(bContent, 0, bContent.Length)
            Else
                oContext.Response.StatusCode = 404
            End If
        End If
    End Sub

    Sub Reply(ByVal oContext As HttpListenerContext, ByVal sXML As String)
        Dim bContent() As Byte = Text.Encoding.UTF8.GetBytes(sXML)
        oContext.Response.ContentType = "text/xml"
        oContext.Response.ContentLength64 = bContent.Length
        oContext.Response.OutputStream.Write(bContent, 0, bContent.Length)
    End Sub
End Module
