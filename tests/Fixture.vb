''' <summary>
''' What the tests share: the program folder bin/ with its cache, and a local news server on the
''' port that the sample feed in stubs/newsserver names. Tests run one at a time.
''' </summary>
Public Class Fixture
    Implements IDisposable

    Public Shared ReadOnly BinDir As String = Path.GetDirectoryName(GetType(Fixture).Assembly.Location)
    Public Shared ReadOnly CacheDir As String = Path.Combine(BinDir, "cache")
    Public Shared ReadOnly ServerDir As String = Path.GetFullPath(Path.Combine(BinDir, "..", "stubs", "newsserver"))
    Public Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding(932)

    ''' <summary>Each request as "path UserAgent".</summary>
    Public Requests As New List(Of String)
    ''' <summary>When not 0, every request is answered with this status.</summary>
    Public FailWith As Integer = 0
    Private listener As New HttpListener
    Public Shared ReadOnly ReaderConfig As String = Path.Combine(BinDir, "Wis2.exe.config")
    Private savedConfig As String = IO.File.ReadAllText(ReaderConfig)

    Public Sub New()
        If Directory.Exists(CacheDir) Then Directory.Delete(CacheDir, True)
        Directory.CreateDirectory(CacheDir)
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Sharp\FeedBase").SetValue("PushUrl", "http://127.0.0.1:8931/rss.asp")
        listener.Prefixes.Add("http://127.0.0.1:8931/")
        listener.Start()
        Dim t As New Threading.Thread(AddressOf Serve)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Serve()
        Try
            Do
                Dim ctx As HttpListenerContext = listener.GetContext()
                SyncLock Requests
                    Requests.Add(ctx.Request.Url.PathAndQuery & " " & ctx.Request.UserAgent)
                End SyncLock
                Dim file As String = Path.Combine(ServerDir, ctx.Request.Url.AbsolutePath.TrimStart("/"c))
                If FailWith <> 0 Then
                    ctx.Response.StatusCode = FailWith
                ElseIf IO.File.Exists(file) Then
                    Dim body() As Byte = IO.File.ReadAllBytes(file)
                    ctx.Response.OutputStream.Write(body, 0, body.Length)
                Else
                    ctx.Response.StatusCode = 404
                End If
                ctx.Response.Close()
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Public Function RequestsFor(ByVal prefix As String) As List(Of String)
        SyncLock Requests
            Return Requests.FindAll(Function(r) r.StartsWith(prefix))
        End SyncLock
    End Function

    ''' <summary>The sample feed as the reader finds it in cache\recv.rss.</summary>
    Public Shared Sub PutFeed()
        IO.File.Copy(Path.Combine(ServerDir, "rss.asp"), Path.Combine(CacheDir, "recv.rss"), True)
    End Sub

    Public Shared Function ReadSJIS(ByVal file As String) As String
        Return IO.File.ReadAllText(file, SJIS)
    End Function

    ''' <summary>An executable script that leaves the file marker behind when it runs.</summary>
    Public Shared Function MarkerScript(ByVal marker As String) As String
        Dim script As String = marker & ".sh"
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "touch '" & marker & "'" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        Return script
    End Function

    Public Shared Function WaitFor(ByVal file As String) As Boolean
        For i As Integer = 1 To 50
            If IO.File.Exists(file) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    ''' <summary>The lines that the coredll stand-in writes from now on.</summary>
    Public Shared Function CoredllLog() As String
        Dim log As String = Path.Combine(CacheDir, "coredll.log")
        Environment.SetEnvironmentVariable("COREDLL_LOG", log)
        Return log
    End Function

    ''' <summary>Answers the next message box with answer, as a user would press its button.</summary>
    Public Shared Sub AnswerMessageBox(ByVal answer As DialogResult)
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType.Name = "MessageBoxForm" Then
                                       t.Stop()
                                       f.DialogResult = answer
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Runs one of a form's own event handlers, as its event would.</summary>
    Public Shared Sub Raise(ByVal target As Object, ByVal handler As String, Optional ByVal e As EventArgs = Nothing)
        target.GetType.GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {target, If(e, EventArgs.Empty)})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
        IO.File.WriteAllText(ReaderConfig, savedConfig)
        Environment.SetEnvironmentVariable("COREDLL_LOG", Nothing)
    End Sub
End Class
