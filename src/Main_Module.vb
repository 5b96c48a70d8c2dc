''' <summary>
''' Runs the command-line tool. It first checks that the process has administrator rights, then
''' chooses an action from the first argument and passes any further arguments to the matching
''' routine. The first argument is lower-cased, so command names match regardless of case. Commands
''' that take parameters wrap their call in their own Try, so a missing argument gives a specific
''' usage message. Other failures, including running with no arguments at all, fall to the outer
''' Catch, which prints the command list.
''' </summary>
Module Main_Module
    Sub Main(ByVal args As String())
        Console.Title = "SysMate - Host File Walker (CLI Engine)"
        ' This check comes before anything else, so without elevation even "help" shows only the
        ' error at the bottom.
        If IsUserAdministrator() = True Then
            Try
                ' With no arguments, args(0) throws IndexOutOfRangeException, which the outer
                ' Catch turns into the help text. Lower-casing means "DisplayHost" and
                ' "DISPLAYHOST" both reach the first case.
                Select Case args(0).ToLower()
                    Case "displayhost"
                        ' This case, "deletehost" and "restorehost" have no handler of their own,
                        ' so any exception they raise reaches the outer Catch and prints the
                        ' command list instead of an error message.
                        displayhost(False)
                    Case "add"
                        ' A missing args(1) or args(2) throws here and is reported as missing
                        ' parameters; any other exception from add_to_host is shown as it is.
                        Try
                            add_to_host(args(1), args(2), "127.0.0.1")
                        Catch ex As IndexOutOfRangeException
                            Console.WriteLine("One or more missing parameters. Example: shfw.exe add [IP Address]  [DNS name]." + vbNewLine)
                        Catch ex As Exception
                            Console.Write("Error: " + ex.Message + vbNewLine)
                        End Try
                    Case "deletehost"
                        deletehost()
                    Case "restorehost"
                        restorehost()
                    Case "backuphost"
                        ' A missing destination is reported as a missing parameter; if the
                        ' backup fails, its exception is shown.
                        Try
                            ' Only args(1) is used as the destination, so a path containing spaces
                            ' must be quoted on the command line to arrive as one argument.
                            backuphost(args(1))
                        Catch ex As IndexOutOfRangeException
                            Console.Write("Missing parameter: Backup destination not specified." + vbNewLine + "Example: shfw.exe backuphost [destination]" + vbNewLine)
                        Catch ex As Exception
                            Console.Write("Error: " + ex.Message + vbNewLine)
                        End Try
                    Case "restore"
                        ' A missing location produces the first message below; any other
                        ' exception from restorehost_file is shown as it is.
                        Try
                            restorehost_file(args(1))
                        Catch ex As IndexOutOfRangeException
                            Console.Write("Missing parameter: Backup host location not specified." + vbNewLine + "Example: shfw.exe restore [location]" + vbNewLine)
                        Catch ex As Exception
                            Console.Write("Error: " + ex.Message + vbNewLine)
                        End Try
                    ' This text is identical to the text printed by the outer Catch, so a change
                    ' to one must be copied to the other to keep the two outputs matching.
                    Case "help", "h"
                        Console.Write("SysMate - Host File Walker (CLI Engine)" + vbNewLine +
                                          "Copyright (c) 2013 Northwind Tools" + vbNewLine + vbNewLine +
                                          "Commands:" + vbNewLine + vbNewLine +
                                          "displayhost" + vbNewLine +
                                          "Display host file content. Example: shfw.exe displayhost" + vbNewLine + vbNewLine +
                                          "add" + vbNewLine +
                                          "Add new values to host file. Example: shfw.exe add [IP Address] [DNS name]." + vbNewLine + vbNewLine +
                                          "deletehost" + vbNewLine +
                                          "Delete the current host file. Example: shfw.exe deletehost" + vbNewLine + vbNewLine +
                                          "restorehost" + vbNewLine +
                                          "Restore the original host file. Example: shfw.exe restorehost" + vbNewLine + vbNewLine +
                                          "restore" + vbNewLine +
                                          "Restore the host file from a backup location. Example: shfw.exe restore [location]" + vbNewLine + vbNewLine +
                                          "backuphost" + vbNewLine +
                                          "Backup the host file to a specified destination. Example: shfw.exe backuphost [destination]" + vbNewLine)
                    Case Else
                        ' The argument is echoed in its original case, not lower-cased. For
                        ' example, "shfw.exe Foo" prints "Foo" in quotes. Unlike the other
                        ' messages, this one ends without a newline.
                        Console.Write("Invalid or unrecognized argument(s):" + """" + args(0) + """" + ". Type shfw.exe help to get a list of commands")
                End Select

            Catch
                ' The caught exception is discarded, so a failure from a command without its own
                ' handler shows the same output as a request for help.
                Console.Write("SysMate - Host File Walker (CLI Engine)" + vbNewLine +
                              "Copyright (c) 2013 Northwind Tools" + vbNewLine + vbNewLine +
                              "Commands:" + vbNewLine + vbNewLine +
                              "displayhost" + vbNewLine +
                              "Display host file content. Example: shfw.exe displayhost" + vbNewLine + vbNewLine +
                              "add" + vbNewLine +
                              "Add new values to host file. Example: shfw.exe add [IP Address] [DNS name]." + vbNewLine + vbNewLine +
                              "deletehost" + vbNewLine +
                              "Delete the current host file. Example: shfw.exe deletehost" + vbNewLine + vbNewLine +
                              "restorehost" + vbNewLine +
                              "Restore the original host file. Example: shfw.exe restorehost" + vbNewLine + vbNewLine +
                              "restore" + vbNewLine +
                              "Restore the host file from a backup location. Example: shfw.exe restore [location]" + vbNewLine + vbNewLine +
                              "backuphost" + vbNewLine +
                              "Backup the host file to a specified destination. Example: shfw.exe backuphost [destination]" + vbNewLine)
            End Try
        Else
            ' No argument is examined on this path, so the process ends after printing this
            ' message.
            Console.Write("SysMate - Host File Walker (CLI Engine)" + vbNewLine +
                         "Copyright (c) 2013 Northwind Tools" + vbNewLine + vbNewLine +
                         "Error:" + vbNewLine +
                         "Elevated permissions are required to run SHFW." + vbNewLine +
                         "Please use an elevated Command Prompt to use SHFW.")
        End If
    End Sub
End Module
