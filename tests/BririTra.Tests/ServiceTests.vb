' The jobs that call the Pinger service, against the stand-in in stubs/Pinger, which the fixture
' starts on the address that the example's App.config names, with a patch list of its own.
Public Class PingerFixture
    Implements IDisposable

    ''' <summary>
    ''' Port 5080 is also the port the constructor polls and the stub's own default, so proxies
    ''' built from this address reach the process started below.
    ''' </summary>
    Public Const Url As String = "http://localhost:5080/Pinger/Service.asmx"
    Public ReadOnly Root As String
    Public ReadOnly Configuration As String
    Private ReadOnly pinger As Process

    Public Sub New()
        ' The code base, not the location: the runner may run a shadow copy of this assembly.
        Dim output As New DirectoryInfo(Path.GetDirectoryName(New Uri(GetType(PingerFixture).Assembly.CodeBase).LocalPath))
        ' The output folder is bin/<configuration>/<framework>, so its parent's name, for example
        ' Debug, picks the matching build of the stub and of the example.
        Configuration = output.Parent.Name
        ' Five levels up from bin/Debug/<framework> is bin, BririTra.Tests, tests, then the
        ' repository root.
        Root = output.Parent.Parent.Parent.Parent.Parent.FullName
        Dim patches As String = Path.Combine(Path.GetTempPath(), "pinger-test-patches.txt")
        ' GoldMine is listed twice, GM-1 before GM-2. The stub keeps the last match, so GoldMine's
        ' latest is GM-2, while QuoteWorks gives QW-1 and SugarPOP gives SP-1.
        File.WriteAllText(patches, "GoldMine" & vbTab & "GM-1" & vbLf & "QuoteWorks" & vbTab & "QW-1" & vbLf & "GoldMine" & vbTab & "GM-2" & vbLf & "SugarPOP" & vbTab & "SP-1" & vbLf)
        Dim dll As String = Path.Combine(Root, "stubs", "Pinger", "bin", Configuration, "net10.0", "Pinger.dll")
        pinger = Process.Start(New ProcessStartInfo("dotnet", String.Format("""{0}"" --Patches=""{1}""", dll, patches)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Reading the redirected output in the background keeps the stub's console lines, one per
        ' inserted record, from filling the pipe and stalling it.
        pinger.BeginOutputReadLine()
        Dim deadline As Date = Date.Now.AddSeconds(30)
        ' The loop polls every 200 ms until a TCP connect succeeds. Once the 30-second deadline
        ' passes or the stub has exited, the filter no longer matches and the SocketException
        ' escapes the constructor.
        Do
            Try
                Using client As New TcpClient("localhost", 5080)
                End Using
                Exit Do
            Catch ex As SocketException When Date.Now < deadline AndAlso Not pinger.HasExited
                Threading.Thread.Sleep(200)
            End Try
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Waiting for the exit means the stub is gone before Dispose returns.
        pinger.Kill()
        pinger.WaitForExit()
    End Sub

End Class

''' <summary>
''' The class fixture shares one stub among these tests, so its in-memory records pile up across
''' them.
''' </summary>
Public Class ServiceTests
    Implements IClassFixture(Of PingerFixture)

    Private ReadOnly fixture As PingerFixture

    Public Sub New(ByVal fixture As PingerFixture)
        Me.fixture = fixture
    End Sub

    ''' <summary>
    ''' The arguments are joined with spaces, so an argument that holds a space must bring its own
    ''' quotes, as the full name does in the first test. Trailing line feeds are trimmed so the
    ''' printed value compares directly.
    ''' </summary>
    Private Function RunExample(ByVal ParamArray args() As String) As String
        Dim exe As String = Path.Combine(fixture.Root, "example", "bin", fixture.Configuration, "net48", "Example.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using example As Process = Process.Start(info)
            Dim printed As String = example.StandardOutput.ReadToEnd()
            example.WaitForExit()
            Assert.Equal(0, example.ExitCode)
            Return printed.TrimEnd(ControlChars.Lf)
        End Using
    End Function

    Private Function NewService(ByVal url As String) As localhost.Service
        ' Setting Url after construction replaces the address the proxy took from the application
        ' setting.
        Return New localhost.Service With {.Url = url}
    End Function

    ''' <summary>
    ''' An address on loopback where nothing listens.
    ''' </summary>
    Private Shared Function ClosedUrl() As String
        ' Port 0 lets the system pick a free port. Stopping the listener leaves that port closed,
        ' so a connect there is refused.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return "http://localhost:" & port & "/Pinger/Service.asmx"
    End Function

    <Fact>
    Public Sub ComClientGetsLatestPatchAndNumberedRecords()
        Assert.Equal("GM-2", RunExample("GetLatestPatch", "GoldMine"))
        ' No line of the patch list names this product, so the stub returns its empty default.
        Assert.Equal("", RunExample("GetLatestPatch", "Unlisted"))
        ' Other tests may already have stored records, so only the step between two consecutive
        ' numbers is checked.
        Dim first As Integer = CInt(RunExample("insertRecord", "A1", "bob", """Bob Brown""", "G1", "Open", "GoldMine"))
        Assert.Equal(first + 1, CInt(RunExample("insertRecord", "A2", "ann", "Ann", "G2", "Open", "QuoteWorks")))
    End Sub

    <Fact>
    Public Sub ProductCallsGetTheirProductsLatestPatch()
        Dim service As localhost.Service = NewService(PingerFixture.Url)
        Assert.Equal("GM-2", service.GetLatestPatchGoldMine())
        Assert.Equal("QW-1", service.GetLatestPatchQuoteWorks())
        Assert.Equal("SP-1", service.GetLatestPatchSugarPOP())
    End Sub

    <Fact>
    Public Sub AsyncCallsRaiseCompletedWithResultAndUserState()
        Dim service As localhost.Service = NewService(PingerFixture.Url)
        Dim results As New Concurrent.ConcurrentDictionary(Of Object, Object)
        AddHandler service.GetLatestPatchCompleted, Sub(s, e) results(e.UserState) = e.Result
        AddHandler service.GetLatestPatchGoldMineCompleted, Sub(s, e) results(e.UserState) = e.Result
        AddHandler service.GetLatestPatchQuoteWorksCompleted, Sub(s, e) results(e.UserState) = e.Result
        AddHandler service.GetLatestPatchSugarPOPCompleted, Sub(s, e) results(e.UserState) = e.Result
        AddHandler service.insertRecordCompleted, Sub(s, e) results(e.UserState) = e.Result
        ' The product here is QuoteWorks, so the expected result is QW-1, not a GoldMine patch.
        service.GetLatestPatchAsync("QuoteWorks", "patch")
        service.GetLatestPatchGoldMineAsync("goldmine")
        service.GetLatestPatchQuoteWorksAsync("quoteworks")
        service.GetLatestPatchSugarPOPAsync("sugarpop")
        service.insertRecordAsync("A3", "cy", "Cy", "G3", "Open", "SugarPOP", "record")
        ' Each handler stores its result under the call's user state, so all five are collected
        ' when the count reaches 5. The wait gives up after 20 s.
        Dim deadline As Date = Date.Now.AddSeconds(20)
        While results.Count < 5 AndAlso Date.Now < deadline
            Threading.Thread.Sleep(50)
        End While
        Assert.Equal("QW-1", results("patch"))
        Assert.Equal("GM-2", results("goldmine"))
        Assert.Equal("QW-1", results("quoteworks"))
        Assert.Equal("SP-1", results("sugarpop"))
        ' Only the type is checked, because the number depends on how many records earlier tests
        ' left.
        Assert.IsType(Of Integer)(results("record"))
    End Sub

    <Fact>
    Public Sub NothingAnsweringReachesTheCallerAsAnError()
        Dim service As localhost.Service = NewService(ClosedUrl())
        ' The synchronous call throws the WebException straight to the caller.
        Assert.Throws(Of WebException)(Sub() service.GetLatestPatch("GoldMine"))

        Dim completed As localhost.GetLatestPatchCompletedEventArgs = Nothing
        Using done As New Threading.ManualResetEvent(False)
            AddHandler service.GetLatestPatchCompleted, Sub(s, e)
                                                            completed = e
                                                            done.Set()
                                                        End Sub
            service.GetLatestPatchAsync("GoldMine", "state")
            Assert.True(done.WaitOne(20000))
        End Using
        Assert.IsType(Of WebException)(completed.Error)
        Assert.Equal("state", completed.UserState)
        ' The test expects reading Result on a failed call to throw rather than return a value.
        Assert.Throws(Of Reflection.TargetInvocationException)(Function() completed.Result)
    End Sub

    <Fact>
    Public Sub CancelAsyncCancelsThePendingCallOfThatUserState()
        ' A listener that takes the connection and never answers keeps the call pending.
        Dim silent As New TcpListener(IPAddress.Loopback, 0)
        silent.Start()
        Try
            Dim service As localhost.Service = NewService("http://localhost:" & CType(silent.LocalEndpoint, IPEndPoint).Port & "/Pinger/Service.asmx")
            Dim completed As localhost.insertRecordCompletedEventArgs = Nothing
            Using done As New Threading.ManualResetEvent(False)
                AddHandler service.insertRecordCompleted, Sub(s, e)
                                                              completed = e
                                                              done.Set()
                                                          End Sub
                Dim state As New Object
                service.insertRecordAsync("A4", "di", "Di", "G4", "Open", "GoldMine", state)
                ' A different user-state object matches no pending call, so nothing completes
                ' within the 500 ms checked next.
                service.CancelAsync(New Object)
                Assert.False(done.WaitOne(500))
                ' The matching state cancels the pending call, which then completes with Cancelled
                ' set and the same state.
                service.CancelAsync(state)
                Assert.True(done.WaitOne(20000))
                Assert.Same(state, completed.UserState)
            End Using
            Assert.True(completed.Cancelled)
        Finally
            ' Stopping in Finally frees the listener even when an assertion fails.
            silent.Stop()
        End Try
    End Sub

End Class
