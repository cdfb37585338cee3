<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The parts that need no server: the hello box and the proxy's address rules.
Public Class LibraryTests

    ''' <summary>
    ''' Sets the application setting in place of a config file, then builds a proxy, whose
    ''' constructor reads it.
    ''' </summary>
    Private Shared Function NewService(ByVal settingUrl As String) As localhost.Service
        Dim settings As ApplicationSettingsBase = GetType(BririTra).Assembly.GetType("BririTra.My.MySettings").GetProperty("Default").GetValue(Nothing)
        settings("MMPng_localhost_Service") = settingUrl
        Return New localhost.Service
    End Function

    <Fact>
    Public Sub DisplayMessageOpensTheHelloBox()
        Dim obj As Object = CreateObject("BririTra.BririTra")
        Dim caller As New Threading.Thread(Sub() obj.DisplayMessage())
        caller.Start()
        Dim deadline As Date = Date.Now.AddSeconds(20)
        While Application.OpenForms.Count = 0 AndAlso Date.Now < deadline
            Threading.Thread.Sleep(100)
        End While
        Assert.NotEmpty(Application.OpenForms)
        Dim box As Form = Application.OpenForms(0)
        ' Mono's message box draws its text itself and keeps it in this field, not in a control.
        Dim text As Object = box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
        box.Invoke(Sub() box.Close())
        Assert.True(caller.Join(10000))
        Assert.Equal("Hello from MyComClass!", text)
    End Sub

    <Fact>
    Public Sub DefaultCredentialsOnlyForLocalhostFromPort1024()
        Dim service As localhost.Service = NewService("http://localhost:1024/Pinger/Service.asmx")
        Assert.Equal("http://localhost:1024/Pinger/Service.asmx", service.Url)
        Assert.True(service.UseDefaultCredentials)
        Assert.False(NewService("http://localhost:1023/Pinger/Service.asmx").UseDefaultCredentials)
        Assert.False(NewService("http://app.example:8080/Pinger/Service.asmx").UseDefaultCredentials)
    End Sub

    <Fact>
    Public Sub UrlChangeClearsDefaultCredentialsOnlyWhenLeavingLocalhost()
        Dim service As localhost.Service = NewService("http://localhost:8080/Pinger/Service.asmx")
        service.Url = "http://localhost:9090/Pinger/Service.asmx"
        Assert.True(service.UseDefaultCredentials)
        service.Url = "http://app.example/Pinger/Service.asmx"
        Assert.False(service.UseDefaultCredentials)

        ' The proxy's check runs first; then Mono's own Url setter refuses the empty address.
        Dim emptied As localhost.Service = NewService("http://localhost:8080/Pinger/Service.asmx")
        Dim refused As Exception = Record.Exception(Sub() emptied.Url = "")
        Assert.False(emptied.UseDefaultCredentials)
        Assert.IsType(Of UriFormatException)(refused)

        Dim callerSet As localhost.Service = NewService("http://localhost:8080/Pinger/Service.asmx")
        callerSet.UseDefaultCredentials = True
        callerSet.Url = "http://app.example/Pinger/Service.asmx"
        Assert.True(callerSet.UseDefaultCredentials)
    End Sub

End Class
