' Starts the loopback web-service stand-in (WebServiceStandIn) on 127.0.0.1:[port, default 50011] until killed.
Module Program
    Sub Main(ByVal args() As String)
        Dim Server As New WebServiceStandIn(If(args.Length > 0, CInt(args(0)), 50011))
        Console.WriteLine("Water-data web-service stand-in listening on " & Server.BaseUrl)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
