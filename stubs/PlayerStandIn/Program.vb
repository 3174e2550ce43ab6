' A stand-in for one media player (the device the program publishes to). Start it with the address to listen on and a
' storage folder:  mono PlayerStandIn.exe 127.0.0.2 /tmp/player1 [MP800]
' It answers SNMP v2c on UDP 161, the X-App manager on TCP 12889 and file data on TCP 12881 of that address, and keeps
' its media in <storage>/<FLASH|USB|SD|HDD>/<video|audio|picture|playlist|browser|config|ce7xxApp>. It fetches files only
' from addresses of this machine, and records firmware or manager update addresses without fetching them.
Module Program

    Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: PlayerStandIn <address to listen on> <storage folder> [MP800]")
            Return 2
        End If
        Dim address As IPAddress = IPAddress.Parse(args(0))
        Dim isMP800 As Boolean = args.Length > 2 AndAlso String.Equals(args(2), "MP800", StringComparison.OrdinalIgnoreCase)
        Dim mib As New MIBTree
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        mib.LoadFolder(Path.Combine(here, "MIB700"))
        mib.LoadFolder(Path.Combine(here, "MIB800"))

        ' Bound to 0.0.0.0 (as inside a network namespace, so that the player search's broadcast reaches it), the player
        ' takes the first address of its interfaces as its own.
        Dim own As IPAddress = address
        If address.Equals(IPAddress.Any) Then
            For Each nic As NetworkInformation.NetworkInterface In NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                For Each ua As NetworkInformation.UnicastIPAddressInformation In nic.GetIPProperties().UnicastAddresses
                    If own.Equals(IPAddress.Any) AndAlso ua.Address.AddressFamily = AddressFamily.InterNetwork AndAlso Not IPAddress.IsLoopback(ua.Address) Then own = ua.Address
                Next
            Next
        End If
        Dim player As New Player(own, Path.GetFullPath(args(1)), mib, isMP800)
        Dim agent As New SNMPAgent(player, address)
        Dim manager As New XAppManager(player, address)
        agent.Start()
        manager.Start()
        Console.WriteLine("Player stand-in {0} ({1}), MAC {2}, storage {3}", own, If(isMP800, "MP800", "MP7XX"), player.MACText, player.StorageRoot)
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

End Module
