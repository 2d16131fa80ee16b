' Stand-in for the QuickBooks Desktop program (QBW), not its SDK: `mono QBW.exe <company.xml>`
' keeps that company file "open" until Enter is pressed, Ctrl+C, or the process is stopped
' (without a console it waits until stopped).
'
' The program checks that QuickBooks runs by looking for a process named QBW. Mono names another
' process after its executable file (mono-sgen), not after the assembly, so this launcher runs
' the program again under a copy of the Mono runtime named QBW, kept in
' <LocalApplicationData>/QBW/ (~/.local/share/QBW/ under Mono), and waits for it; that process
' closes when the launcher ends. While it runs, <LocalApplicationData>/QBW/open-company.txt holds
' its process id and the company file's full path: QBFC13Lib's QBSessionManager opens that
' company (unless QBFC_COMPANY_FILE names another) and ignores the file once the process is gone.
Module QBW
    Sub Main(args() As String)
        If args.Length = 0 OrElse args.Length > 2 OrElse Not File.Exists(args(0)) Then
            Console.Error.WriteLine("usage: mono QBW.exe <company.xml>")
            Environment.Exit(1)
        End If
        Dim dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "QBW")
        Directory.CreateDirectory(dir)
        Dim runtime As String = Process.GetCurrentProcess.MainModule.FileName
        If Path.GetFileName(runtime) <> "QBW" Then
            Dim named As String = Path.Combine(dir, "QBW")
            If Not File.Exists(named) OrElse New FileInfo(named).Length <> New FileInfo(runtime).Length Then File.Copy(runtime, named, True)
            Dim start As New ProcessStartInfo(named, """" & Reflection.Assembly.GetEntryAssembly.Location & """ """ & Path.GetFullPath(args(0)) & """ " & Process.GetCurrentProcess.Id) With {.UseShellExecute = False}
            Process.Start(start).WaitForExit()
            Return
        End If

        Dim state As String = Path.Combine(dir, "open-company.txt")
        File.WriteAllLines(state, {CStr(Process.GetCurrentProcess.Id), Path.GetFullPath(args(0))})
        AddHandler Console.CancelKeyPress, Sub(sender, e) File.Delete(state)
        If args.Length = 2 Then
            ' Mono cannot wait for a process it did not start, so the launcher is looked up each second.
            Dim watch As New Threading.Thread(Sub()
                                                  Try
                                                      Do
                                                          Process.GetProcessById(CInt(args(1))).Dispose()
                                                          Threading.Thread.Sleep(1000)
                                                      Loop
                                                  Catch ex As ArgumentException
                                                      File.Delete(state)
                                                      Environment.Exit(0)
                                                  End Try
                                              End Sub) With {.IsBackground = True}
            watch.Start()
        End If
        Console.WriteLine("QuickBooks stand-in: " & Path.GetFullPath(args(0)) & " is open. Press Enter to close it.")
        If Console.ReadLine() Is Nothing Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
        File.Delete(state)
    End Sub
End Module
