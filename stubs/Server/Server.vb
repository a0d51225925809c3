' Stand-in for the instrument's host program, which can't be had: serves one stand-in
' RemoteControl at the URL that ODARemoting.RemoteServerUrl builds, on loopback, until stopped.
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Http
Imports System.Runtime.Serialization.Formatters
Imports Agilent.LWD.Solnono.InstrumentObjects
Imports Agilent.LWD.Solnono.RemoteServices

Module Server

    Sub Main()
        ' Full type filtering lets a client hand over its event delegates and its Communicator.
        Dim serverFormatter As New SoapServerFormatterSinkProvider()
        serverFormatter.TypeFilterLevel = TypeFilterLevel.Full
        Dim properties As New Hashtable()
        properties("port") = ODARemoting.ServerPort
        ChannelServices.RegisterChannel(New HttpChannel(properties, New SoapClientFormatterSinkProvider(), serverFormatter), False)
        RemotingServices.Marshal(New RemoteControl(), ODARemoting.ServerObjectUri)
        Console.WriteLine("Stand-in instrument server ready on port " & ODARemoting.ServerPort)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
