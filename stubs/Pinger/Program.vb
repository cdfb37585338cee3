' Stand-in for the Pinger web service (Service.asmx, namespace http://tempuri.org/), which can't be
' had here. It serves the five operations of the ServiceSoap binding at /Pinger/Service.asmx, on
' http://localhost:5080 unless --urls names another address. The patch list is patches.txt beside
' the program unless --Patches names another file.
Module Program

    Sub Main(ByVal args() As String)
        Dim builder = WebApplication.CreateBuilder(args)
        builder.WebHost.UseUrls(If(builder.Configuration("urls"), "http://localhost:5080"))
        builder.Services.AddSoapCore()
        builder.Services.AddSingleton(New Service(If(builder.Configuration("Patches"), Path.Combine(AppContext.BaseDirectory, "patches.txt"))))
        Dim app = builder.Build()
        CType(app, IApplicationBuilder).UseSoapEndpoint(Of Service)(
            Sub(o As SoapCoreOptions)
                o.Path = "/Pinger/Service.asmx"
                o.SoapSerializer = SoapSerializer.XmlSerializer
            End Sub)
        app.Run()
    End Sub

End Module
