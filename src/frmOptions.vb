Imports System.IO

Public Class FrmOptions
    ''' <summary>
    ''' Built once, when the form is constructed, so a later change to BIGLogLocation is not seen by
    ''' an open form.
    ''' </summary>
    Dim fdtLogName As String = My.Settings.BIGLogLocation + "\" + My.Application.Info.AssemblyName + ".log"
    Dim fqbLogName As String = "C:\ProgramData\Intuit\QuickBooks\qbsdklog.txt"
    Dim fqbINIFile As String = "C:\ProgramData\Intuit\QuickBooks\QBSDK.INI"
    Dim origDTLogging As Boolean
    Dim origQBLogging As Boolean
    ''' <summary>
    ''' Partner settings passed in by the caller and handed on unchanged to sendErrorFilesToServer.
    ''' </summary>
    Dim lpartnersettings As PartnerSettings

    Public Sub New(ByVal passedpartnersettings As PartnerSettings)

        ' This call is required by the designer.
        InitializeComponent()
        lpartnersettings = passedpartnersettings
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub btnReview_Click(sender As Object, e As EventArgs) Handles btnReview.Click
        If System.IO.File.Exists(fdtLogName) Then
            Try
                System.Diagnostics.Process.Start(fdtLogName)
            Catch ex As System.ComponentModel.Win32Exception
                ' Mono on Linux opens no document itself, so the desktop's opener is asked (with a Unix path).
                System.Diagnostics.Process.Start("xdg-open", """" & fdtLogName.Replace("\", "/") & """")
            End Try
        Else
            ' Red text marks an error; UpdateStatus maps the colour name through getColor.
            UpdateStatus("Log File Does Not Exist", "Red")
        End If
    End Sub

    Private Sub FrmOptions_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim lTitle As String
        lTitle = My.Application.Info.ProductName.ToString()
        CenterToScreen()
        BackColor = System.Drawing.Color.White
        LabelVersion.Text = $"Version {My.Application.Info.Version.Major.ToString() & "." & My.Application.Info.Version.Minor.ToString() & "." & My.Application.Info.Version.Build.ToString() & "." & My.Application.Info.Version.Revision.ToString()}"

        ' Setting Checked raises ckDTLogging_CheckedChanged only when the value actually changes,
        ' and that handler copies the box into GlobalVars.IsLogging.
        If GlobalVars.IsTesting = True Then
            ckDTLogging.Checked = True
        Else
            ckDTLogging.Checked = False
        End If
        If GlobalVars.QBLogging = True Then
            ckQBLogging.Checked = True
        Else
            ckQBLogging.Checked = False
        End If
        ' The Closing handler compares against these snapshots, so ticking a box and then
        ' unticking it before closing applies nothing.
        origDTLogging = ckDTLogging.Checked
        origQBLogging = ckQBLogging.Checked

        ' The log writer's custom location is passed as the third argument here, whereas
        ' btnTmpDir_Click passes an empty string when it reloads the same parameter.
        lblTempLoc.Text = modDBFunctions.GetSysParm("TempDirectory", getActiveGuid, My.Application.Log.DefaultFileLogWriter.CustomLocation, False)

        UpdateStatus("")


    End Sub
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        Dim response As Integer
        If System.IO.File.Exists(fdtLogName) Then
            ' DefaultButton2 makes No the default, so pressing Enter keeps the file.
            response = MsgBox("OK to Delete Log File?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo,
"DesktopToolkit")

            If response = vbYes Then  ' User chose Yes.
                System.IO.File.Delete(fdtLogName)
                UpdateStatus("Log File Deleted")
            End If
        Else
            UpdateStatus("Log File Does Not Exist", "Red")
        End If
    End Sub
    ''' <summary>
    ''' An empty colour gives black text; any other name goes through getColor. Each call also
    ''' stamps LastTime with the current short time.
    ''' </summary>
    Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = modStandardFunctions.getColor(strcolor)
        End If
        Statusbar.Text = strNewStatus
        LastTime.Text = Now().ToShortTimeString

    End Sub
    Private Sub FrmOptions_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Acts only on a box whose state differs from the snapshot taken in Load.
        If origDTLogging <> ckDTLogging.Checked Then
            If ckDTLogging.Checked = True Then
                GlobalVars.IsTesting = True
                writeOutToLog("*** DT Robust Logging: On! ***")
            Else
                GlobalVars.IsTesting = False
                writeOutToLog("*** DT Robust Logging: Off! ***")
            End If
        End If
        If origQBLogging <> ckQBLogging.Checked Then
            If ckQBLogging.Checked = True Then
                writeOutToLog("*** DT Robust Logging: On! ***")
                ' Switching this box both writes the INI file and, in the ON branch, sets
                ' GlobalVars.QBLogging.
                updateQBINIFile("ON")
            Else
                writeOutToLog("*** DT Robust Logging: Off! ***")
                updateQBINIFile("OFF")
            End If
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Closing first lets FrmOptions_Closing record the DT box in IsTesting. The main form's
        ' indicator is visible and checked only while IsTesting is True.
        Me.Close()
        If (GlobalVars.IsTesting = True) Then
            MyMainForm.IsLogginOn.Visible = True
            MyMainForm.IsLogginOn.Checked = True
        Else
            MyMainForm.IsLogginOn.Checked = False
            MyMainForm.IsLogginOn.Visible = False

        End If

    End Sub

    Private Sub btnQBLog_Click(sender As Object, e As EventArgs) Handles btnQBLog.Click
        If System.IO.File.Exists(fqbLogName) Then
            System.Diagnostics.Process.Start(fqbLogName)
        Else
            UpdateStatus("Log File Does Not Exist", "Red")
        End If


    End Sub
    ''' <summary>
    ''' "ON" raises the SDK logging settings in the INI file, and any other value lowers them.
    ''' </summary>
    Private Sub updateQBINIFile(lStatus As String)

        If lStatus = "ON" Then
            GlobalVars.QBLogging = True
            If File.Exists(fqbINIFile) Then

                ' A file that already has a [Log] section is edited in place, while a file without
                ' one gets a new block appended.
                If File.ReadAllText(fqbINIFile).Contains("[Log]") Then
                    'Update the File LOG to true and parser
                    If System.IO.File.Exists(fqbINIFile) = True Then

                        ' Step 4: Read the contents into an array of strings.
                        Dim Lines() As String
                        Lines = System.IO.File.ReadAllLines(fqbINIFile)

                        For i = 0 To Lines.Length - 1
                            ' Matching is by substring anywhere in the line, and each line is
                            ' checked in order and replaced whole. For example "Level=error"
                            ' becomes "Level=verbose". Only keys already present are changed; a
                            ' missing key is not added on this path.
                            If Lines(i).Contains("Level=") Then
                                Lines(i) = "Level=verbose"
                            ElseIf Lines(i).Contains("UnlimitedSize=") Then
                                Lines(i) = "UnlimitedSize=Y"
                            ElseIf Lines(i).Contains("DumpRequestData=") Then
                                Lines(i) = "DumpRequestData=Y"
                            ElseIf Lines(i).Contains("SdkAccelerator=") Then
                                Lines(i) = "SdkAccelerator=N"
                            End If
                        Next
                        'Step 6: Finally, save the content 
                        File.WriteAllLines(fqbINIFile, Lines)
                    End If

                Else
                    ' Opening in append mode keeps the existing contents and adds the [Log] and
                    ' [Parser] sections at the end.
                    Dim objWriter As New System.IO.StreamWriter(fqbINIFile, True)
                    objWriter.WriteLine("[Log]")
                    objWriter.WriteLine("Level=verbose")
                    objWriter.WriteLine("UnlimitedSize=Y")
                    objWriter.WriteLine("[Parser]")
                    objWriter.WriteLine("DumpRequestData=Y")
                    objWriter.WriteLine("SdkAccelerator= N")

                    objWriter.Close()

                End If

            Else
                ' With append mode and no existing file, StreamWriter creates the file, so this
                ' writes a fresh INI holding only these two sections.
                Dim objWriter As New System.IO.StreamWriter(fqbINIFile, True)
                objWriter.WriteLine("[Log]")
                objWriter.WriteLine("Level=verbose")
                objWriter.WriteLine("UnlimitedSize=Y")
                objWriter.WriteLine("[Parser]")
                objWriter.WriteLine("DumpRequestData=Y")
                objWriter.WriteLine("SdkAccelerator= N")
                objWriter.Close()

            End If


            MsgBox("QB will need to be restarted", vbOKCancel, "DesktopToolkit")
        Else
            ' The OFF path changes only files that exist, resets three keys and leaves
            ' SdkAccelerator as it is.
            If System.IO.File.Exists(fqbINIFile) = True Then

                ' Step 4: Read the contents into an array of strings.
                Dim Lines() As String
                Lines = System.IO.File.ReadAllLines(fqbINIFile)

                For i = 0 To Lines.Length - 1
                    If Lines(i).Contains("Level=") Then
                        Lines(i) = "Level=info"
                    ElseIf Lines(i).Contains("UnlimitedSize=") Then
                        Lines(i) = "UnlimitedSize=N"
                    ElseIf Lines(i).Contains("DumpRequestData=") Then
                        Lines(i) = "DumpRequestData=N"
                    End If

                Next
                'Step 6: Finally, save the content 
                File.WriteAllLines(fqbINIFile, Lines)
            End If
        End If


    End Sub

    Private Sub BtnSend_Click(sender As Object, e As EventArgs) Handles BtnSend.Click
        'This is the button under the misc that will send the logs out

        Dim iReturnCode As Integer = 0

        ' Copies the main form's licence into modSQLFunctions before the send runs.
        modSQLFunctions.License = MyMainForm.License
        Cursor = Cursors.WaitCursor

        Try

            If GlobalVars.IsLogging = True Then
                writeOutToLog("**************** Start of Log Send **************")
                writeOutToLog("ERR Repository is : " & lpartnersettings.errRepositorydsn)
            End If
            ' A return of 0 means sent, 1 ends quietly without the end-of-send marker, and any
            ' other value shows the support message.
            iReturnCode = sendErrorFilesToServer(lpartnersettings, "Logs sent from Options form - No specific error")

            Cursor = Cursors.Arrow

            If iReturnCode = 0 Then
                MsgBox("Support Files Sent", MsgBoxStyle.Information, "Production Support")

            ElseIf iReturnCode = 1 Then ' Log file does not exists
                Exit Sub

            Else
                MsgBox("Issues Sending error Files. Contact Support")
            End If
            If GlobalVars.IsLogging = True Then
                writeOutToLog("**************** End of Log Send **************")
            End If
        Catch ex As Exception
            ' Any exception goes to the log with writeOutToLog's exception overload instead of a
            ' message box.
            writeOutToLog(ex, True)
            Exit Sub
        End Try

    End Sub

    Private Sub btnTransfer_Click(sender As Object, e As EventArgs) Handles btnTransfer.Click
        Dim frmTransferLicense As New frmLicenseTransfer
        frmTransferLicense.ShowDialog()
        ' See if we chose to transfer the license (successfully) - if so we need to close everything
        If frmTransferLicense.btransferred = True Then
            ' Options closes first so that its Closing records the logging boxes. Mono's Application.Exit,
            ' called inside this dialog's handler, leaves the main loop running, so the process ends here.
            Me.Close()
            Application.Exit()
            System.Environment.Exit(0)
        End If
        ' Disposal is reached only when no transfer happened, because a successful transfer ends
        ' the process above.
        frmTransferLicense.Dispose()
    End Sub

    Private Sub btnTmpDir_Click(sender As Object, e As EventArgs) Handles btnTmpDir.Click
        ' The dialog is shown modally, so the temp directory parameter is re-read only after it
        ' closes.
        Dim frmTD As New frmTempDirectory(False)

        frmTD.ShowDialog()
        frmTD.Dispose()

        ' Reloads the stored value so the label shows whatever the dialog saved.
        lblTempLoc.Text = modDBFunctions.GetSysParm("TempDirectory", getActiveGuid, "", False)

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Keeps GlobalVars.IsLogging in step with the box at once, while IsTesting changes only when
    ''' the form closes.
    ''' </summary>
    Private Sub ckDTLogging_CheckedChanged(sender As Object, e As EventArgs) Handles ckDTLogging.CheckedChanged
        If ckDTLogging.Checked Then
            GlobalVars.IsLogging = True
        Else
            GlobalVars.IsLogging = False
        End If
    End Sub

    Private Sub pcCopyPath_Click(sender As Object, e As EventArgs) Handles pcCopyPath.Click
        ' Trimming skips a blank or whitespace-only label, since Clipboard.SetText rejects an
        ' empty string.
        If Trim(lblTempLoc.Text) <> "" Then
            My.Computer.Clipboard.SetText(Trim(lblTempLoc.Text))
        End If

    End Sub
End Class
