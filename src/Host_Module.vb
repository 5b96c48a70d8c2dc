Module Host_Module
    ''' <summary>
    ''' The Windows hosts file: %SystemRoot%\System32\drivers\etc\hosts.
    ''' </summary>
    Function host_location() As String
        Return IO.Path.Combine(Environment.GetEnvironmentVariable("SystemRoot"), "System32", "drivers", "etc", "hosts")
    End Function

    Sub displayhost(ByVal pause As Boolean)
        Console.Write(IO.File.ReadAllText(host_location()) + vbNewLine)
        If pause = True Then
            Console.ReadKey()
        End If
    End Sub

    ''' <summary>
    ''' Appends "ip [Tab] dns" on a line of its own; an empty ip takes default_ip.
    ''' </summary>
    Sub add_to_host(ByVal ip As String, ByVal dns As String, ByVal default_ip As String)
        If ip = "" Then
            ip = default_ip
        End If
        IO.File.AppendAllText(host_location(), vbNewLine + ip + vbTab + dns)
        Console.Write("Added to host file: " + ip + vbTab + dns + vbNewLine)
    End Sub

    Sub deletehost()
        IO.File.Delete(host_location())
        Console.Write("Host file deleted." + vbNewLine)
    End Sub

    ''' <summary>
    ''' Writes the original hosts file, whether or not one is there.
    ''' </summary>
    Sub restorehost()
        IO.File.WriteAllText(host_location(), "# Hosts file: one entry a line, the IP address, then the host name." + vbNewLine +
                                              "127.0.0.1 localhost" + vbNewLine +
                                              "::1 localhost")
        Console.Write("Original host file restored." + vbNewLine)
    End Sub

    Sub backuphost(ByVal destination As String)
        IO.File.Copy(host_location(), destination, True)
        Console.Write("Host file backed up to: " + destination + vbNewLine)
    End Sub

    Sub restorehost_file(ByVal location As String)
        IO.File.Copy(location, host_location(), True)
        Console.Write("Host file restored from: " + location + vbNewLine)
    End Sub
End Module
