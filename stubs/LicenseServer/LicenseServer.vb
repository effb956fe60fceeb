' Stand-in for the licensing service, which can't be had here. It listens where App.config's
' P2ALicMgr.ILicSvc endpoint points (on this machine) and refuses every request with a SOAP fault,
' so the program's licence check always ends as a refusing server makes it end.
Imports System.Net
Imports System.Text

Module LicenseServer

    Sub Main(args As String())
        Dim prefix As String = If(args.Length > 0, args(0), "http://127.0.0.1:8733/P2ALicSvc/")
        Dim listener As New HttpListener()
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.WriteLine("Licence server stand-in refusing every request at " & prefix)
        Do
            Dim ctx = listener.GetContext()
            Dim fault = "<s:Envelope xmlns:s=""http://schemas.xmlsoap.org/soap/envelope/""><s:Body><s:Fault>" &
                        "<faultcode>s:Client</faultcode><faultstring xml:lang=""en-US"">The licence server refuses this request.</faultstring>" &
                        "</s:Fault></s:Body></s:Envelope>"
            Dim body = Encoding.UTF8.GetBytes(fault)
            ctx.Response.StatusCode = 500
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.ContentLength64 = body.Length
            ctx.Response.OutputStream.Write(body, 0, body.Length)
            ctx.Response.Close()
        Loop
    End Sub
End Module
