Imports System.IO

''' <summary>
''' The program started as the README starts it, against the shipped licence server setting
''' (nothing listens there, so the licence server refuses).
''' </summary>
Public Class StartupTests

    ''' <summary>
    ''' Starts the built ObraLio.exe under mono with HOME set to the given folder, so the program's
    ''' roaming data and its desktop log folder are created inside that folder. MONO_IOMAP=all makes
    ''' mono resolve paths without regard to case and accept backslashes.
    ''' </summary>
    Private Function startProgram(ByVal strHome As String) As Process
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ObraLio.exe") & """")
        psi.UseShellExecute = False
        psi.EnvironmentVariables("HOME") = strHome
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.RedirectStandardError = True
        psi.RedirectStandardOutput = True
        Dim oProgram As Process = Process.Start(psi)
        ' Both streams are redirected and then read asynchronously, so the child process cannot
        ' stall on a full output pipe while the test only polls the log file.
        oProgram.BeginOutputReadLine()
        oProgram.BeginErrorReadLine()
        Return oProgram
    End Function

    ''' <summary>
    ''' Re-reads the log every 250 ms for up to 90 seconds. It returns the whole log text once
    ''' strText has appeared at least iOccurrence times, and throws TimeoutException if that never
    ''' happens.
    ''' </summary>
    Private Function waitForLog(ByVal strHome As String, ByVal strText As String, ByVal iOccurrence As Integer) As String
        Dim strLog As String = Path.Combine(strHome, "pcDesktop", "ObraLio.log")
        Dim dtEnd As Date = Now.AddSeconds(90)
        While Now < dtEnd
            If File.Exists(strLog) Then
                Dim strContent As String = File.ReadAllText(strLog)
                ' Counts matches from the drop in length after every match is removed. For
                ' example, a 35-character marker found twice in a 500-character log leaves 430
                ' characters, and (500 − 430) / 35 = 2.
                If (strContent.Length - strContent.Replace(strText, "").Length) / strText.Length >= iOccurrence Then Return strContent
            End If
            Threading.Thread.Sleep(250)
        End While
        Throw New TimeoutException("'" & strText & "' not logged in " & strLog)
    End Function

    <Fact>
    Public Sub FirstAndSecondStartBuildTheLocalDatabasesAndStopAtTheLicenceServer()
        Dim strHome As String = NewTempDir()
        Dim strRoam As String = Path.Combine(strHome, ".config", "DesktopToolkit")
        ' Both runs share one HOME. iRun is passed as the occurrence count, so the second run only
        ' counts as reached when the marker appears a second time in the shared log.
        For iRun As Integer = 1 To 2
            Using oProgram As Process = startProgram(strHome)
                Try
                    Dim strLog As String = waitForLog(strHome, "**FrmMain: No internet Connection", iRun)
                    Assert.True(File.Exists(Path.Combine(strRoam, "PC.dat")))
                    Assert.True(File.Exists(Path.Combine(strRoam, "pctmpData.dat")))
                    Assert.Contains("Unable to open  database!", strLog)
                    ' Only the second run can find the archive database already in place, because
                    ' the first run built it in the same folder.
                    If iRun = 2 Then Assert.Contains("Found: Archive Database already exists", strLog)
                    Assert.DoesNotContain("Invalid license file discovered", strLog)
                Finally
                    ' A run still going is killed and awaited before Dispose. This keeps the next
                    ' run from starting while this process still holds the local database files.
                    If Not oProgram.HasExited Then oProgram.Kill()
                    oProgram.WaitForExit()
                End Try
            End Using
        Next
    End Sub

    <Fact>
    Public Sub StartWithTheLicenceServerRefusingShowsItsMessageAndGoesNoFurther()
        UseNewLocalDatabases()
        ' a main window no other test has licensed
        LicensedSession.DefaultMainWindow().Dispose()
        Dim oMain As MyMainForm = LicensedSession.DefaultMainWindow()
        Using oWatcher As New DialogWatcher
            ' Reading Handle creates the window's handle before frmMain_Load is called directly
            ' rather than through Show.
            Dim hWindow As IntPtr = oMain.Handle
            CallMethod(oMain, "frmMain_Load", oMain, EventArgs.Empty)
            Assert.True(oWatcher.SawText("License Server Issue"))
            ' Load ends at the message: no customer and no partner settings are looked up
            Assert.Null(oMain.lPartnerSettings)
            Assert.Equal(0, oMain.iCustId)
            ' the Application.Exit it calls ends the next modal loop: let that be this one
            Using oDrain As New Form
                oDrain.ShowDialog()
            End Using
        End Using
    End Sub
End Class

