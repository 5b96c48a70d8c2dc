''' <summary>
''' Runs shfw's commands through Main_Module.Main on a hosts file of its own under a temporary SystemRoot.
''' </summary>
Public Class Commands_Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets a fresh random directory under the temp path, so tests never share a
    ''' hosts file or touch the real one.
    ''' </summary>
    Private ReadOnly root As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    ''' <summary>
    ''' This matches the path host_location builds from SystemRoot, so the commands under test read
    ''' and write this file.
    ''' </summary>
    Private ReadOnly hosts As String = IO.Path.Combine(root, "System32", "drivers", "etc", "hosts")

    Public Sub New()
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(hosts))
        IO.File.WriteAllText(hosts, "# test" + vbNewLine + "10.0.0.1" + vbTab + "one.test")
        ' This is set after the file exists. host_location reads SystemRoot on every call, so
        ' every later command in this process resolves here.
        Environment.SetEnvironmentVariable("SystemRoot", root)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete also removes backups and directories that a test created under
        ' root.
        IO.Directory.Delete(root, True)
    End Sub

    ''' <summary>
    ''' Captures the console text that Main writes for these arguments. Finally restores the
    ''' previous writer even when Main throws, so later output is not lost in this StringWriter.
    ''' </summary>
    Private Function shfw(ParamArray args As String()) As String
        Dim output As New IO.StringWriter()
        Dim console_out = Console.Out
        Console.SetOut(output)
        Try
            Main_Module.Main(args)
        Finally
            Console.SetOut(console_out)
        End Try
        Return output.ToString()
    End Function

    <Fact>
    Sub Help_lists_the_commands()
        Dim text = shfw("help")
        Assert.Contains("Commands:", text)
        Assert.Contains("shfw.exe backuphost [destination]", text)
    End Sub

    <Fact>
    Sub Displayhost_prints_the_hosts_file()
        Assert.Contains("10.0.0.1" + vbTab + "one.test", shfw("displayhost"))
    End Sub

    <Fact>
    Sub Add_appends_entries_on_lines_of_their_own()
        Assert.Contains("10.0.0.2" + vbTab + "two.test", shfw("add", "10.0.0.2", "two.test"))
        shfw("add", "", "three.test")
        Assert.Equal({"# test", "10.0.0.1" + vbTab + "one.test", "10.0.0.2" + vbTab + "two.test", "127.0.0.1" + vbTab + "three.test"},
                     IO.File.ReadAllLines(hosts))
    End Sub

    <Fact>
    Sub Deletehost_deletes_the_hosts_file()
        Assert.Contains("deleted", shfw("deletehost"))
        Assert.False(IO.File.Exists(hosts))
    End Sub

    <Fact>
    Sub Restorehost_writes_the_original_hosts_file()
        ' Deleting first shows that restorehost creates the file rather than only overwriting it.
        IO.File.Delete(hosts)
        Assert.Contains("restored", shfw("restorehost"))
        Dim lines = IO.File.ReadAllLines(hosts)
        Assert.StartsWith("#", lines(0))
        ' WriteAllText adds no trailing newline, so ReadAllLines yields exactly three lines.
        Assert.Equal({"127.0.0.1 localhost", "::1 localhost"}, lines.Skip(1))
    End Sub

    <Fact>
    Sub Backuphost_copies_the_hosts_file()
        Dim backup = IO.Path.Combine(root, "backup")
        ' Existing content proves the copy overwrites the destination.
        IO.File.WriteAllText(backup, "old")
        Assert.Contains(backup, shfw("backuphost", backup))
        Assert.Equal(IO.File.ReadAllText(hosts), IO.File.ReadAllText(backup))
        ' Copying into a directory that does not exist fails, and Main is expected to print
        ' "Error:" rather than throw.
        Assert.Contains("Error:", shfw("backuphost", IO.Path.Combine(root, "missing", "backup")))
        Assert.Contains("Missing parameter: Backup destination", shfw("backuphost"))
    End Sub

    <Fact>
    Sub Restore_copies_a_backup_over_the_hosts_file()
        Dim backup = IO.Path.Combine(root, "backup")
        IO.File.WriteAllText(backup, "10.9.9.9" + vbTab + "backup.test")
        Assert.Contains(backup, shfw("restore", backup))
        Assert.Equal("10.9.9.9" + vbTab + "backup.test", IO.File.ReadAllText(hosts))
    End Sub

    <Fact>
    Sub Mistakes_print_help_or_an_error_and_change_nothing()
        Dim before = IO.File.ReadAllText(hosts)
        Assert.Contains("Commands:", shfw())
        Assert.Contains("Invalid or unrecognized argument(s):""nosuch""", shfw("nosuch"))
        Assert.Contains("One or more missing parameters", shfw("add", "10.0.0.3"))
        Assert.Contains("Missing parameter: Backup host location", shfw("restore"))
        Assert.Contains(IO.Path.Combine(root, "missing"), shfw("restore", IO.Path.Combine(root, "missing")))
        Assert.Equal(before, IO.File.ReadAllText(hosts))
        IO.File.Delete(hosts)
        ' With no hosts file, displayhost is expected to print the help text.
        Assert.Contains("Commands:", shfw("displayhost"))
    End Sub
End Class
