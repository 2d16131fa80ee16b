' Shared helpers for the application: writing entries to the application log and optionally
' showing them in the ErrorMessage dialog, collecting, zipping and sending support files, file,
' folder and FTP utilities, and small text helpers that quote or strip characters for SQL strings.
' Each writeOutToLog overload flushes and closes My.Application.Log's default file writer after
' writing, and many other helpers report their own failures through those overloads.
' sendErrorFilesToServer calls createFileBackup, zipFiles and DeleteFileDirectory in that order,
' relying on their convention that False means success and True means failure. Module-level values
' such as strRoamPath, IsLogging and strGuidForCompanyFile are read here.
Imports System.IO
Imports System.IO.Compression


Module modStandardFunctions
    ''' <summary>
    ''' Selects the dialog styling in the three-argument string overload of writeOutToLog: Warning
    ''' swaps in the warning icon, a blank header and a "Warning" title, while UnexpectedError only
    ''' swaps the icon. UnexpectedError is also the case in which a failure to show the dialog ends
    ''' the application.
    ''' </summary>
    Enum Warningtype
        UnexpectedError
        Warning
    End Enum


    ''' <summary>
    ''' Empty or whitespace-only values fall back to the literal "MACHINE"; anything else is
    ''' returned trimmed, so "  ab12  " gives "ab12". sendErrorFilesToServer uses this when the
    ''' machine GUID can't be read from the database.
    ''' </summary>
    Public Function getActiveGuid() As String

        If Trim(strGuidForCompanyFile) = "" Then
            Return "MACHINE"
        Else
            Return Trim(strGuidForCompanyFile)
        End If

    End Function


    ''' <summary>
    ''' The two exception-only overloads forward with an empty context string, so the full overload
    ''' writes its banner and uses its generic dialog text when showUser is True.
    ''' </summary>
    Public Sub writeOutToLog(ByVal e As Exception)

        writeOutToLog(e, False, "")

    End Sub
    Public Sub writeOutToLog(ByVal e As Exception, ByVal showUser As Boolean)

        writeOutToLog(e, showUser, "")

    End Sub
    ''' <summary>
    ''' Empty text is skipped entirely. Each entry is flushed and the default file writer closed
    ''' right away, which releases the log file between writes; any logging failure is rethrown to
    ''' the caller rather than swallowed.
    ''' </summary>
    Public Sub writeOutToLog(ByVal miscStr As String)
        Try
            If miscStr <> "" Then

                My.Application.Log.WriteEntry(miscStr)
                My.Application.Log.DefaultFileLogWriter.Flush()
                My.Application.Log.DefaultFileLogWriter.Close()

            End If

        Catch ex As Exception

            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Same logging as the single-argument overload, then optionally shows the text in the
    ''' ErrorMessage dialog. The dialog is modal, so the call doesn't return until the user closes
    ''' it, and it is disposed explicitly because forms shown with ShowDialog aren't disposed on
    ''' close.
    ''' </summary>
    Public Sub writeOutToLog(ByVal miscStr As String, ByVal showUser As Boolean)
        Try
            If miscStr <> "" Then
                My.Application.Log.WriteEntry(miscStr)
                My.Application.Log.DefaultFileLogWriter.Flush()
                My.Application.Log.DefaultFileLogWriter.Close()
            End If

            If showUser Then
                Dim objErrorMsg As New ErrorMessage()
                objErrorMsg.lblErrorinEnglish.Text = miscStr
                objErrorMsg.ShowDialog()
                objErrorMsg.Dispose()
            End If
        Catch ex As Exception

            Throw

        End Try

    End Sub

    Public Sub writeOutToLog(ByVal miscStr As String, ByVal showUser As Boolean, ByVal strWarningType As Warningtype)
        Try
            If miscStr <> "" Then
                My.Application.Log.WriteEntry(miscStr)
                My.Application.Log.DefaultFileLogWriter.Flush()
                My.Application.Log.DefaultFileLogWriter.Close()
            End If

            If showUser Then
                Dim objErrorMsg As New ErrorMessage()
                objErrorMsg.lblErrorinEnglish.Text = miscStr
                Select Case strWarningType
                    Case Warningtype.Warning
                        objErrorMsg.imgErrortype.Image = My.Resources.imgWarning
                        ' Clearing the header leaves only the message and the "Warning" title for
                        ' warnings; errors keep the form's own header and title.
                        objErrorMsg.lblHeader.Text = ""
                        objErrorMsg.Text = "Warning"
                    Case Warningtype.UnexpectedError
                        objErrorMsg.imgErrortype.Image = My.Resources.imgError
                End Select
                objErrorMsg.ShowDialog()
                objErrorMsg.Dispose()
            End If
        Catch ex As Exception
            ' Only UnexpectedError failures end the process with End; a failure while logging or
            ' showing a Warning is swallowed and the caller carries on.
            If strWarningType = Warningtype.UnexpectedError Then
                MsgBox("oh snap, we had an error trying to show an error. Shutting the application down")
                End
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Writes a banner-framed block: a timestamp line, optional context text, the exception message
    ''' and, only when GlobalVars.IsTesting is True, the stack trace and inner exception message.
    ''' The writer is flushed and closed before any dialog appears, so the entry is on disk even if
    ''' the dialog step fails.
    ''' </summary>
    Public Sub writeOutToLog(ByVal e As Exception, ByVal showUser As Boolean, ByVal miscStr As String)
        Try
            Dim strEx As String = ""
            My.Application.Log.WriteEntry("========Error occured at :" & Now & "=================")
            If miscStr <> "" Then
                My.Application.Log.WriteEntry(miscStr)
            End If
            If Not IsNothing(e) Then
                My.Application.Log.WriteEntry(e.Message.ToString)

                If GlobalVars.IsTesting = True Then

                    My.Application.Log.WriteEntry(e.StackTrace)
                End If

                ' strEx is used by the generic dialog below even when testing mode is off, so the
                ' user can see an inner message that the log left out.
                If e.InnerException Is Nothing Then
                    strEx = ""
                Else
                    strEx = "Inner exception = " + e.InnerException.Message.ToString
                    If GlobalVars.IsTesting = True Then
                        My.Application.Log.WriteEntry(strEx)
                    End If
                End If

            End If
            My.Application.Log.WriteEntry("======================================")
            My.Application.Log.DefaultFileLogWriter.Flush()
            My.Application.Log.DefaultFileLogWriter.Close()

            If showUser Then

                Dim objErrorMsg As New ErrorMessage()

                ' With context text, the dialog shows that text as the headline and the message
                ' plus stack trace as detail; without it, a generic headline is used and the inner
                ' exception message is added to the detail.
                If miscStr <> "" Then
                    objErrorMsg.lblErrorinEnglish.Text = miscStr
                    objErrorMsg.txtErrorMessage.Text = e.Message.ToString() + vbCrLf + vbCrLf + vbCrLf + e.StackTrace.ToString()
                    objErrorMsg.TopMost = True
                    objErrorMsg.ShowDialog()
                Else

                    objErrorMsg.lblErrorinEnglish.Text = "Sorry, we've hit a weird issue we did not expect."
                    objErrorMsg.txtErrorMessage.Text = e.Message.ToString() + vbCrLf + vbCrLf + strEx + vbCrLf + vbCrLf + " Call stack: " + e.StackTrace.ToString()
                    objErrorMsg.TopMost = True
                    objErrorMsg.ShowDialog()
                End If
                objErrorMsg.Dispose()


            End If
        Catch ex As Exception

            ' Any failure in logging or display ends here in a plain message box carrying the new
            ' exception's message, so this overload doesn't rethrow.
            MsgBox("oh snap, we had an error trying to show an error. Here is the error we were trying to show:" _
                & vbCrLf & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Asks the user, then copies the two local data files, a fixed-path SDK log and this
    ''' application's log into strRoamPath\bk, zips that folder into strRoamPath\zip, hands the zip
    ''' to SaveErrorFileToSQL and deletes both folders. Returns 1 when the user answers No and -99
    ''' when an exception escapes. Otherwise the result is SaveErrorFileToSQL's value normalised to
    ''' 0 or -98, then set to -98 if either deletion fails. The -1 from backup steps and -98 from
    ''' zipping are replaced by that later assignment.
    ''' </summary>
    Public Function sendErrorFilesToServer(lPartnerSettings As PartnerSettings, Optional ByVal strErrorMsg As String = "No Message given") As Integer
        Dim strDir As String = strRoamPath
        Dim strBkupDir As String = strRoamPath & "\bk"
        Dim strZipDir As String = strRoamPath & "\zip"
        Dim strFileToSend As String = ""
        Dim intRetVal As Integer = 0


        If IsLogging Then
            writeOutToLog("**************** Error Log Directories ***********")
            writeOutToLog("Working Dir: " & strDir)
            writeOutToLog("BackUp  Dir: " & strBkupDir)
            writeOutToLog("Zip     Dir: " & strZipDir)
            writeOutToLog("**************** END Error Log Directories ***********")
        End If

        ' Placeholder prefix kept only until the database or getActiveGuid supplies the
        ' identifier; it becomes the prefix of every file name sent.
        Dim strMachineGuid As String = "_"

        Try

            ' DefaultButton2 makes No the default, so pressing Enter declines and returns 1
            ' without touching any files.
            If MsgBox("Send Log Files to Support? ", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Production Support") = MsgBoxResult.No Then
                Return 1
            End If


            Dim dtSysParms As DataTable = getDatabaseRecords("Select parmvalue from tblsysparms where parmname = 'MACHINEGUID'", My.MySettings.Default.dsInformationWarehouse)
            ' Exactly one row is required; zero or several matching rows fall back to
            ' getActiveGuid, which can yield "MACHINE".
            If dtSysParms.Rows.Count = 1 Then
                strMachineGuid = dtSysParms.Rows(0)("parmvalue")
            Else
                'try to use the getActiveFileGuid instead
                writeOutToLog("SendErrorFilesError:Unable to retrieve MachineGuid so we are pulling it from getactivefileguid")
                strMachineGuid = getActiveGuid()
            End If

            Dim strTmpDataToBeSent As String = strMachineGuid & "_tmpdata.dat"
            Dim strPcDatToBeSent As String = strMachineGuid & "_pc.dat"

            'backup all the error files into the Backup Directory
            If createFileBackup(strBkupDir, strDir & "\" & My.Settings.TmpDBName, strBkupDir & "\" & strTmpDataToBeSent) Then
                ' createFileBackup returns True on failure, including when the source file doesn't
                ' exist, so a missing data file on its own sets -1 here.
                writeOutToLog("SendErrorFilesError: Unable to backup tmpdata Data files ***")
                intRetVal = -1
            End If

            If createFileBackup(strBkupDir, strDir & "\" & My.Settings.ArchiveDBName, strBkupDir & "\" & strPcDatToBeSent) Then
                writeOutToLog("SendErrorFilesError: Unable to backup pc.dat file ***")
                intRetVal = -1
            End If
            ' Backup Intuit Log File
            If My.Computer.FileSystem.FileExists("C:\ProgramData\Intuit\QuickBooks\qbsdklog.txt") Then
                ' The SDK log is only copied when present, so its absence doesn't count as a
                ' failure, unlike the two data files above.
                If createFileBackup(strBkupDir, "C:\ProgramData\Intuit\QuickBooks\qbsdklog.txt", strBkupDir & "\qbsdklog.txt") Then
                    writeOutToLog("SendErrorFilesError: Unable to backup qbsdklog files ***")
                    intRetVal = -1
                End If
            End If
            'Backup ElveNix log file

            If My.Computer.FileSystem.FileExists(My.Application.Log.DefaultFileLogWriter.CustomLocation & "\" & My.Application.Info.AssemblyName & ".log") Then

                ' The application log is copied under a fixed name, and a failed copy is logged
                ' without changing the return value.
                If createFileBackup(strBkupDir, My.Application.Log.DefaultFileLogWriter.CustomLocation & "\" & My.Application.Info.AssemblyName & ".log", strBkupDir & "\PCDesktop.log") Then
                    writeOutToLog("SendErrorFilesError: Unable to backup log files ***")
                End If

            End If


            'then zip up the files
            strFileToSend = strMachineGuid & "_" & Format(Now(), "MMddyy_HHmmss") & "_PC.zip"
            ' The archive name combines the machine identifier with the local time as
            ' MMddyy_HHmmss, so repeated sends from one machine get distinct names at one-second
            ' resolution. zipFiles returns True on failure.
            If zipFiles(strBkupDir, strZipDir, strFileToSend) Then
                writeOutToLog("SendErrorFilesError: Unable to zip files ***")
                intRetVal = -98
            End If
            'make a wsidecall to the support server

            intRetVal = SaveErrorFileToSQL(strZipDir & "\" & strFileToSend, strErrorMsg, lPartnerSettings)

            ' Any non-zero result from the save is normalised to -98, so callers see one code for
            ' an upload failure whatever SaveErrorFileToSQL returned.
            If intRetVal <> 0 Then
                writeOutToLog("SendErrorFilesError: Unable to save files to SQL ***")
                intRetVal = -98
            End If
            'then delete the backup directory
            If DeleteFileDirectory(strBkupDir) Then
                ' The deletions run whatever the save returned, so the bk and zip folders are
                ' removed after every send unless the deletion itself fails.
                writeOutToLog("SendErrorFilesError: Unable to delete Directory " & strBkupDir & " ***")
                intRetVal = -98
            End If
            'then delete the Zip directory
            If DeleteFileDirectory(strZipDir) Then
                writeOutToLog("SendErrorFilesError: Unable to delete Directory " & strZipDir & " ***")
                intRetVal = -98
            End If

            sendErrorFilesToServer = intRetVal
        Catch ex As Exception

            ' The file name in the message is empty if the exception came before the archive name
            ' was built.
            writeOutToLog(ex, True, "Error unable to Upload file : " & strFileToSend)
            sendErrorFilesToServer = -99
        End Try

    End Function


    ''' <summary>
    ''' Reads the sentFiles column for one ErrId through a parameterised query and writes those
    ''' bytes to strdir\strFilename, replacing any existing file. When several rows match, the loop
    ''' keeps the last one; when none match, fileData stays Nothing, the Write throws and the Catch
    ''' shows the error and returns -99. Returns 0 on success.
    ''' </summary>
    Public Function saveErrorFileToDisk(ByVal strErrId As String, ByVal strFilename As String, ByVal strdir As String, ByVal strErrRepository As String) As Integer
        Try


            ' The Using block closes the connection even on an exception, so the explicit Close
            ' below only matters on the success path.
            Using sqlConnection1 As New SqlClient.SqlConnection(strErrRepository)

            sqlConnection1.Open()
            Dim sqlStr As String = "select sentFiles from [tblErrors] where ErrId=@ErrId"

            Dim cmd As New SqlClient.SqlCommand(sqlStr, sqlConnection1)
            cmd.Parameters.AddWithValue("@ErrId", strErrId)
            Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader
            Dim fileData As Byte() = Nothing

            While reader.Read
                fileData = DirectCast(reader(0), Byte())
            End While
            'Lets write out the file

            Using sw As New FileStream(Path.Combine(strdir, strFilename), FileMode.Create, FileAccess.Write)
                sw.Write(fileData, 0, fileData.Length)
            End Using
            sqlConnection1.Close()
            saveErrorFileToDisk = 0
            End Using

        Catch ex As Exception

            writeOutToLog(ex, True, "Unable to Retrieve file from Server")
            saveErrorFileToDisk = -99
        End Try

    End Function


    ''' <summary>
    ''' Writes the string into the folder the application log writer is configured for, replacing
    ''' any existing file because append is False.
    ''' </summary>
    Public Sub WriteXMLtoLogDirectory(ByVal strXmltoWrite As String, ByVal strfilename As String)
        'check for directory and create a directory if not exist, overwrite the file if is there

        Dim pswtrVal As StreamWriter
        pswtrVal = My.Computer.FileSystem.OpenTextFileWriter(My.Application.Log.DefaultFileLogWriter.CustomLocation & "\" & strfilename, False)

        pswtrVal.Write(strXmltoWrite)

        pswtrVal.Close()


    End Sub

    ''' <summary>
    ''' Loads the query result from the dsTmpFile connection, then sets the table name and namespace
    ''' before WriteXml, because the table name becomes the row element name and the namespace is
    ''' written into the XML.
    ''' </summary>
    Public Sub WriteOutXMLFile(ByVal strSQl As String, ByVal strTableName As String, ByVal strFileOut As String)
        Dim dt_Custs As New DataTable
        dt_Custs = getDatabaseRecordsforXML(strSQl, My.MySettings.Default.dsTmpFile, strTableName)
        dt_Custs.TableName = strTableName
        dt_Custs.Namespace = "VistaDB"
        dt_Custs.WriteXml(strFileOut)
        dt_Custs.Dispose()
    End Sub

    ''' <summary>
    ''' Despite the parameter name this takes a DataTable and writes it as XML into the log writer's
    ''' folder; False is the writeHierarchy flag, so child tables aren't included.
    ''' </summary>
    Public Sub WriteDBXMLtoLogDirectory(ByVal strDBXmltoWrite As DataTable, ByVal strfilename As String)

        'check for directory and create a directory if not exist, overwrite the file if is there

        strDBXmltoWrite.WriteXml(My.Application.Log.DefaultFileLogWriter.CustomLocation & "\" & strfilename, False)

    End Sub

    ''' <summary>
    ''' strfileLoc and strfilename are joined without a separator, so strfileLoc needs its trailing
    ''' backslash; an existing file is overwritten.
    ''' </summary>
    Public Sub WriteXMLtoDirectory(ByVal strXmltoWrite As String, ByVal strfilename As String, ByVal strfileLoc As String)
        'check for directory and create a directory if not exist, overwrite the file if is there

        Dim pswtrVal As StreamWriter
        pswtrVal = My.Computer.FileSystem.OpenTextFileWriter(strfileLoc & strfilename, False)

        pswtrVal.Write(strXmltoWrite)

        pswtrVal.Close()


    End Sub

    ''' <summary>
    ''' Returns False for paths shorter than three characters, when the user cancels overwriting an
    ''' existing file, or when deleting it fails. A missing directory is created and True returned;
    ''' an existing file is deleted before returning True so the caller can write a fresh one. For
    ''' example, "C:\out\a.csv" with C:\out absent creates C:\out and returns True. Other
    ''' exceptions, such as from an invalid path, reach the caller.
    ''' </summary>
    Public Function OutputfilePathok(ByVal strFullPath As String) As Boolean
        Dim sPath As String                           'Holds the directory of of the outputpath

        Dim sFile As String                           'Holds the file name of the outputpath

        If Len(strFullPath) < 3 Then
            OutputfilePathok = False

        Else
            sPath = Path.GetDirectoryName(strFullPath)
            sFile = Path.GetFileName(strFullPath)


            If Directory.Exists(sPath) Then
                If My.Computer.FileSystem.FileExists(strFullPath) Then
                    ' I will use this function when I create the export function, for now just overwrite
                    If MsgBox("That file exists, okay to overwrite?", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                        Try
                            My.Computer.FileSystem.DeleteFile(strFullPath)
                            OutputfilePathok = True
                        Catch ex As Exception
                            OutputfilePathok = False
                            Exit Function
                        End Try

                    Else
                        OutputfilePathok = False
                        Exit Function
                    End If
                Else

                    OutputfilePathok = True
                End If
            Else

                Directory.CreateDirectory(sPath)

                OutputfilePathok = True
            End If


        End If


    End Function


    ''' <summary>
    ''' Splits strFilename into a base name and its last four characters as the extension, so
    ''' "report.txt" gives "report" and ".txt"; names shorter than four characters make Remove
    ''' throw. strpath is joined without a separator and must end with one. The Boolean result is
    ''' never assigned, so callers receive False.
    ''' </summary>
    Public Function CreateTxtFile(ByVal strpath As String, ByVal strContents As String, ByVal strFilename As String) As Boolean


        Dim intCount As Integer

        Dim strFileExtension As String = strFilename.Remove(0, (strFilename.Length - 4))

        strFilename = strFilename.Remove(strFilename.Length - 4, 4)


        If Directory.Exists(strpath) Then
        Else
            Directory.CreateDirectory(strpath)
        End If
        Dim strCreationTime As String

        Dim strFullPath As String

        strFullPath = strpath & strFilename & strFileExtension

        ' When the target exists, the new contents are written to a numbered name first:
        ' report1.txt, then report2.txt and so on. The loop stops at the first free name or after
        ' report10.txt has been tried, and that last name is used even if it exists, which
        ' WriteAllText then overwrites.
        If File.Exists(strFullPath) Then
            intCount = 1
            ' Lets rename and create
            Do While True 'Loop until a non existing file name is found
                strFullPath = strpath & strFilename & intCount & strFileExtension 'Create 1...n till one doesn't exist
                If Not File.Exists(strFullPath) Then Exit Do 'if not exists then exit loop
                strFullPath = strpath & strFilename & intCount & strFileExtension 'Else loop again to next number
                intCount = intCount + 1
                If intCount > 10 Then

                    Exit Do
                End If
            Loop

            intCount = 0
            File.WriteAllText(strFullPath, strContents)
            ' Builds "[h.m.s]" from the new file's creation time; the parts aren't zero-padded, so
            ' 9:05:07 gives "[9.5.7]".
            Dim strhr As String = File.GetCreationTime(strFullPath).TimeOfDay.Hours & "."
            Dim strmm As String = File.GetCreationTime(strFullPath).TimeOfDay.Minutes & "."
            Dim strss As String = File.GetCreationTime(strFullPath).TimeOfDay.Seconds

            strCreationTime = "[" & strhr & strmm & strss & "]"

            Dim strFullPathCopy As String
            ' The backup name is base name, creation date text and time tag plus extension; '/' in
            ' it is replaced by '.' so the date part adds no path separators.
            strFullPathCopy = strpath & strFilename & File.GetCreationTime(strFullPath).Date & strCreationTime & strFileExtension
            If File.Exists(strFullPathCopy) Then
                MsgBox("Please delete this file located" & strFullPathCopy)
            Else
                strFullPathCopy = strFullPathCopy.Replace("/", ".")

                ' File.Replace puts the numbered file's contents under the original name and keeps
                ' the previous original under the dated backup name; the original name's creation
                ' time is then set to today at midnight.
                File.Replace(strFullPath, strpath & strFilename & strFileExtension, strFullPathCopy)

                File.SetCreationTime(strpath & strFilename & strFileExtension, Today.Date)
            End If


        Else
            File.WriteAllText(strFullPath, strContents)
        End If



    End Function

    ''' <summary>
    ''' Streams a local file to the given FTP URI with a 20-second timeout and the file length
    ''' announced up front. Returns 0 on success and -99 on any failure, after releasing the local
    ''' file and, if opened, the request stream; failures aren't logged here. Opening the local file
    ''' happens before the Try, so a missing file throws to the caller instead of returning -99.
    ''' </summary>
    Public Function UploadFTPFile(_FileName As String, _UploadPath As String, _FTPUser As String, _FTPPass As String) As Integer
        Dim intError As Integer = 0
        Dim _FileInfo As New System.IO.FileInfo(_FileName)

        ' Create the web request, then establish it's properties.
        Dim _FtpWebRequest As System.Net.FtpWebRequest = CType(System.Net.FtpWebRequest.Create(New Uri(_UploadPath)), System.Net.FtpWebRequest)

        _FtpWebRequest.Credentials = New System.Net.NetworkCredential(_FTPUser, _FTPPass)
        _FtpWebRequest.KeepAlive = False
        'set Timeout for upload to server
        _FtpWebRequest.Timeout = 20000
        ' Using Method.STOR indicates that we're transfering a file
        _FtpWebRequest.Method = System.Net.WebRequestMethods.Ftp.UploadFile

        ' Other transfer modes include: ASCII and EBCDIC
        _FtpWebRequest.UseBinary = True

        ' Let the FTP server know how big the file is
        _FtpWebRequest.ContentLength = _FileInfo.Length

        ' Define which buffer size we're using in our file transfer - usually 2048 is ideal.
        Dim buffLength As Integer = 2048
        Dim buff(buffLength - 1) As Byte

        ' Get a local File handle
        Dim _LocalFileHandle As System.IO.FileStream = _FileInfo.OpenRead()
        Dim _RequestStream As System.IO.Stream = Nothing
        Try

            ' Get a Stream Handle
            _RequestStream = _FtpWebRequest.GetRequestStream()
            ' Setup initial values needed before our file transfer
            Dim contentLength As Integer = _LocalFileHandle.Read(buff, 0, buffLength)

            ' Begin the file transfer
            While (contentLength <> 0)
                ' Each pass sends only the bytes the last Read returned, so a 5000-byte file goes
                ' out as 2048, 2048 and 904 bytes, and a Read of 0 ends the loop.
                _RequestStream.Write(buff, 0, contentLength)
                contentLength = _LocalFileHandle.Read(buff, 0, buffLength)
            End While

            ' Now have the resources/file handles wind down to finish the process
            _RequestStream.Close()
            _RequestStream.Dispose()

            ' Log our success
            _LocalFileHandle.Close()
            _LocalFileHandle.Dispose()
            writeOutToLog("Upload Successful : " & _FileName)

            UploadFTPFile = intError

        Catch ex As Exception
            'error hit on FTP connection
            _LocalFileHandle.Dispose()
            Try
                If _RequestStream IsNot Nothing Then _RequestStream.Dispose()
            Catch
            End Try
            UploadFTPFile = -99
        End Try

    End Function


    ''' <summary>
    ''' Appends rather than overwrites, because the third argument is True. The function has no
    ''' declared type and never sets a result, so it returns Nothing; errors are shown to the user
    ''' instead of thrown.
    ''' </summary>
    Public Function writeOutToTextFile(ByVal strFileData As String, ByVal strFile As String)
        Try

            My.Computer.FileSystem.WriteAllText(strFile, strFileData, True)

        Catch ex As Exception
            writeOutToLog(ex, True, "Unable to write out file: " + strFile)
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote for embedding in a SQL string literal, so "O'Brien" becomes
    ''' "O''Brien".
    ''' </summary>
    Public Function ic(ByVal tStr As String) As String
        Try
            'Single Quote
            tStr = Replace(tStr, "'", "''")

        Catch ex As Exception

            writeOutToLog(ex)

        End Try
        Return tStr
    End Function


    ''' <summary>
    ''' Strips single quotes, commas and double quotes entirely instead of escaping them, so the
    ''' text a,'b"c becomes abc.
    ''' </summary>
    Public Function RemoveIC(ByVal tstr As String) As String
        Try
            'Single Quote
            tstr = Replace(tstr, "'", "")
            'Comma
            tstr = Replace(tstr, ",", "")
            'double quote
            tstr = Replace(tstr, """", "")

        Catch ex As Exception

            writeOutToLog(ex)

        End Try
        Return tstr
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of single-quoted values: starting from "" and appending x then
    ''' y gives 'x','y'. Q adds quotes without escaping, so a quote inside strtoAppend is copied as
    ''' is.
    ''' </summary>
    Public Sub AppendString(ByRef strtoProcess As String, ByVal strtoAppend As String)
        If strtoProcess = "" Then
            strtoProcess = Q(strtoAppend)
        Else
            strtoProcess = strtoProcess & "," & Q(strtoAppend)
        End If
    End Sub

    Public Function Q(ByVal strtexttoQuote As String) As String
        Return "'" & strtexttoQuote & "'"
    End Function

    Public Function QQ(ByVal strtexttoQuote As String) As String
        Return Chr(34) & strtexttoQuote & Chr(34)
    End Function

    ''' <summary>
    ''' DBNull becomes an empty quoted literal; any other value is converted to text, has its single
    ''' quotes doubled by ic and is wrapped, so it's becomes 'it''s'.
    ''' </summary>
    Public Function dbQ(ByVal FieldtoQuote As Object) As String
        If IsDBNull(FieldtoQuote) Then
            Return "''"
        Else
            Return "'" & ic(FieldtoQuote) & "'"
        End If

    End Function

    ''' <summary>
    ''' Removes every comma, so 1,234 becomes 1234; on failure the input is logged and returned
    ''' unchanged.
    ''' </summary>
    Public Function RemoveComma(ByVal tstr As String) As String
        Try
            'Comma
            tstr = Replace(tstr, ",", "")
        Catch ex As Exception

            writeOutToLog(ex)

        End Try
        Return tstr
    End Function

    ''' <summary>
    ''' Whitespace counts as blank because of the Trim; non-blank values are converted to text and
    ''' passed through ic, so 12.5 comes back as "12.5".
    ''' </summary>
    Public Function NtoD(ByVal FieldtoDec As Object) As String
        'if the value is a blank string change to zero

        If Trim(FieldtoDec) = "" Then
            Return "0.0"
        Else
            Return ic(FieldtoDec)
        End If

    End Function
    ''' <summary>
    ''' Every path inside the Try returns one of seven display names; the empty string only comes
    ''' from the Catch.
    ''' </summary>
    Public Function getAccountType(ByVal strAccountType As String) As String
        Dim strAccountName As String = ""
        Try
            ' Matching ignores case and surrounding spaces. "COSTOF" is an alias, the QuickBooks
            ' type names (OtherIncome, CostOfGoodsSold, ...) are too, and unknown types map to "Other".
            Select Case UCase(Trim(strAccountType))
                Case "INCOME"
                    strAccountName = "Income"
                Case "OTHER INCOME", "OTHERINCOME"
                    strAccountName = "Other Income"
                Case "EXPENSE"
                    strAccountName = "Expense"
                Case "OTHER EXPENSE", "OTHEREXPENSE"
                    strAccountName = "Other Expense"
                Case "COSTOF", "COST OF GOODS SOLD", "COSTOFGOODSSOLD"
                    strAccountName = "Cost of Goods Sold"
                Case "TOH"
                    strAccountName = "TOH"
                Case Else
                    strAccountName = "Other"
            End Select
            Return strAccountName
        Catch ex As Exception
            writeOutToLog(ex, False)
            Return ""
        End Try


    End Function


    ''' <summary>
    ''' Unlike the String overload, this one always prepends a comma, so it expects a list that
    ''' already holds a value. getvalue is called late-bound, so objIncoming must expose it; Nothing
    ''' appends '', numbers and dates are quoted without escaping, other text goes through ic, and
    ''' any exception appends 'err'.
    ''' </summary>
    Public Sub AppendString(ByRef strtoProcess As String, ByVal objIncoming As Object)
        Try


            If objIncoming Is Nothing Then
                strtoProcess = strtoProcess & "," & Q("")
            ElseIf IsNumeric(objIncoming.getvalue) Then
                strtoProcess = strtoProcess & "," & Q(CStr(objIncoming.getvalue))
            ElseIf IsDate(objIncoming.Getvalue) Then
                ' Dates are round-tripped through CDate and CStr, so the text follows the current
                ' culture's date format.
                strtoProcess = strtoProcess & "," & Q(CStr(CDate(objIncoming.getvalue)))

            Else
                strtoProcess = strtoProcess & "," & Q(ic(CStr(objIncoming.Getvalue)))


            End If

        Catch
            strtoProcess = strtoProcess & "," & Q("err")
        End Try
    End Sub

    ''' <summary>
    ''' Looks for a process named QBW32, then QBW64, then QBW, stopping at the first name with a
    ''' match. When none is found, or the lookup throws, it shows the help form for the
    ''' "pcInitializeQB" topic modally and returns False; otherwise it returns True.
    ''' </summary>
    Public Function isQBRunning() As Boolean
        isQBRunning = True

        Try
            Dim Procs As Process() = Process.GetProcessesByName("QBW32")
            If Procs.Length = 0 Then
                Procs = Process.GetProcessesByName("QBW64")
            End If
            If Procs.Length = 0 Then
                Procs = Process.GetProcessesByName("QBW")
            End If

            If Procs.Length = 0 Then
                isQBRunning = False
                Dim objHelp As frmHelp

                objHelp = New frmHelp
                objHelp.SetHelpfield("pcInitializeQB")
                objHelp.ShowDialog()
                objHelp.Dispose()
            End If
        Catch ex As Exception

            isQBRunning = False
            writeOutToLog(ex, False, "Quickbooks is not running! Please Start Quickbooks and try again.")
            Dim objHelp As New frmHelp()
            objHelp.SetHelpfield("pcInitializeQB")
            objHelp.ShowDialog()
            objHelp.Dispose()
        End Try
        Return isQBRunning

    End Function

    ''' <summary>
    ''' MONTH gives the day before the same date one month later and YEAR the day before one year
    ''' later, so a start on the 1st of a month returns the last day of that month. DateAdd clamps
    ''' to the month's end first, so a start on the 31st before a 30-day month gives the 29th. Any
    ''' other rptDateParm leaves edate at the default Date value.
    ''' </summary>
    Public Function getEndDate(ByVal rptDateParm As String, ByVal sdate As Date) As String
        Dim edate As Date
        If rptDateParm = "MONTH" Then
            edate = DateAdd("d", -1, DateAdd("M", 1, sdate))

        End If

        If rptDateParm = "YEAR" Then
            edate = DateAdd("d", -1, DateAdd("yyyy", 1, sdate))

        End If
        Return Format(edate, "MM/dd/yyyy")

    End Function

    ''' <summary>
    ''' Matching is case-insensitive through UCase; "GREEN" maps to DarkGreen rather than Green, and
    ''' any unlisted text yields Black.
    ''' </summary>
    Public Function getColor(ByVal strColor) As Color
        Select Case UCase(strColor)
            Case Is = "RED"
                Return Color.Red
            Case Is = "DARKBLUE"
                Return Color.DarkBlue
            Case Is = "GREEN"
                Return Color.DarkGreen
            Case Else
                Return Color.Black
        End Select
    End Function

    Public Function GetComputerName() As String

        Return System.Environment.MachineName

    End Function

    ''' <summary>
    ''' Removes the folder and everything in it; a folder that doesn't exist counts as success.
    ''' Returns False on success and True after showing the error, the same convention as
    ''' createFileBackup and zipFiles.
    ''' </summary>
    Public Function DeleteFileDirectory(ByVal strDir As String) As Boolean
        Try
            If My.Computer.FileSystem.DirectoryExists(strDir) Then
                My.Computer.FileSystem.DeleteDirectory(strDir, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            Return False
        Catch ex As Exception
            writeOutToLog(ex, True)
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Ensures the backup folder exists, then copies fName to bkName, deleting any earlier bkName
    ''' first because CopyFile without overwrite throws when the target exists. Returns False on
    ''' success and True on failure, including when fName doesn't exist, a case that shows nothing
    ''' to the user.
    ''' </summary>
    Public Function createFileBackup(ByVal strBkupDir As String, ByVal fName As String, ByVal bkName As String) As Boolean
        Try
            'We will backup tmpdata.dat and pc.dat Files
            If IsLogging Then
                writeOutToLog("Creating Backup Files")
                writeOutToLog("strBkupDir " & strBkupDir)
                writeOutToLog("fName      " & fName)
                writeOutToLog("bkName     " & bkName)
            End If

            If My.Computer.FileSystem.DirectoryExists(strBkupDir) = False Then
                My.Computer.FileSystem.CreateDirectory(strBkupDir)
            End If
            'If File exists copy to the backups file
            If My.Computer.FileSystem.FileExists(fName) Then

                If My.Computer.FileSystem.FileExists(bkName) Then
                    My.Computer.FileSystem.DeleteFile(bkName)
                End If

                My.Computer.FileSystem.CopyFile(fName, bkName)
            Else
                Return True
            End If

            Return False
        Catch ex As Exception
            writeOutToLog(ex, True)
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Empties the zip folder by deleting and recreating it, since CreateFromDirectory throws when
    ''' the archive file already exists, then zips the whole backup folder. Keeping the archive in a
    ''' separate folder keeps it out of the folder being zipped. Returns False on success and True
    ''' on failure.
    ''' </summary>
    Public Function zipFiles(ByVal strBkupDir As String, ByVal strZipDir As String, ByVal strFileName As String) As Boolean
        Try

            If My.Computer.FileSystem.DirectoryExists(strZipDir) Then
                My.Computer.FileSystem.DeleteDirectory(strZipDir, FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            My.Computer.FileSystem.CreateDirectory(strZipDir)
            If IsLogging Then
                writeOutToLog("***** ZIP DIR *****")
                writeOutToLog("strBkupDir    " & strBkupDir)
                writeOutToLog("strZipDir\fn  " & strZipDir & "\" & strFileName)

            End If
            'Zip the files in the Backup File into the zip folder

            ZipFile.CreateFromDirectory(strBkupDir, strZipDir & "\" & strFileName)
            Return False

        Catch ex As Exception
            writeOutToLog(ex, True)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Returns the folder of the running assembly; with no declared return type the String comes
    ''' back as an Object.
    ''' </summary>
    Public Function getCurrentPath()
        Return My.Application.Info.DirectoryPath


    End Function

    ''' <summary>
    ''' Matches by the Name property, not by instance, so any open form whose Name equals frm.Name
    ''' counts.
    ''' </summary>
    Public Function IsFormOpen(ByVal frm As Form) As Boolean
        Dim fCollect As New FormCollection
        fCollect = Application.OpenForms
        Dim count As Integer = 0
        Dim fc As Form

        For Each fc In fCollect
            If fc.Name = frm.Name Then count = count + 1
        Next
        Return IIf(count > 0, True, False)

    End Function

    ''' <summary>
    ''' Returns True only when the file exists; a failed check shows the error and returns False.
    ''' </summary>
    Public Function verifyFileExists(ByVal strFile As String) As Boolean


        Try
            If My.Computer.FileSystem.FileExists(strFile) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            writeOutToLog(ex, True, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the opposite of verifyFileExists: False when the file exists and True when it
    ''' doesn't, and also True, without a dialog, if the check throws.
    ''' </summary>
    Public Function checkifFileExists(ByVal strFile As String) As Boolean

        Try
            If File.Exists(strFile) Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception
            writeOutToLog(ex, False)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Returns False when the file is gone afterwards, whether it was deleted or never existed, and
    ''' True after showing the error if deletion fails.
    ''' </summary>
    Public Function deleteIfFileExists(ByVal strFile As String) As Boolean
        Try
            If File.Exists(strFile) Then

                My.Computer.FileSystem.DeleteFile(strFile)

            End If
            Return False
        Catch ex As Exception
            writeOutToLog(ex, True, "Not able to Delete the file : " & strFile)
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Shows the ErrorMessage dialog modally with the warning icon, putting the label text in
    ''' Label1 and the detail in txtErrorMessage; the title and header are left as the form sets
    ''' them.
    ''' </summary>
    Public Sub showWarning(ByVal strWarningLabel As String, ByVal strWarningMsg As String)
        Try
            Dim objErrorMsg As New ErrorMessage()
            objErrorMsg.imgErrortype.Image = My.Resources.imgWarning
            objErrorMsg.Label1.Text = strWarningLabel
            objErrorMsg.txtErrorMessage.Text = strWarningMsg
            objErrorMsg.ShowDialog()
            objErrorMsg.Dispose()
        Catch ex As Exception
            writeOutToLog(ex, True)

        End Try

    End Sub


    ''' <summary>
    ''' Copies only when the target is absent, or when it exists and okToDelete is True, in which
    ''' case the old file is deleted first because CopyFile doesn't overwrite. An existing target
    ''' with okToDelete False is left as it is, with no error. The function never sets a result, so
    ''' it returns Nothing.
    ''' </summary>
    Public Function copyFile(ByVal Fromfilename As String, ByVal ToFilename As String, Optional ByVal okToDelete As Boolean = False)
        Try
            If My.Computer.FileSystem.FileExists(ToFilename) Then
                If okToDelete Then
                    ' need the new data file to override the existing one
                    My.Computer.FileSystem.DeleteFile(ToFilename)
                    My.Computer.FileSystem.CopyFile(Fromfilename, ToFilename)
                End If
            Else
                My.Computer.FileSystem.CopyFile(Fromfilename, ToFilename)
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 when the folder already exists or was created, logging only an actual creation,
    ''' and -99 on failure; showuser decides whether the failure also appears in the dialog.
    ''' </summary>
    Public Function CreateDirectoryIfNotExists(ByVal strDirName As String, Optional ByVal showuser As Boolean = True) As Integer
        Try

            If Not Directory.Exists(strDirName) Then
                Directory.CreateDirectory(strDirName)
                writeOutToLog("Creating Directory: " & strDirName)
            End If
            Return 0
        Catch ex As Exception
            writeOutToLog(ex, showuser)
            Return -99
        End Try
    End Function


    ''' <summary>
    ''' Uses the deployment version when the application is network deployed and the assembly
    ''' version otherwise, keeping only Major and Minor, so Major 3 and Minor 7 give "3.7".
    ''' String.Format receives an already joined string with no placeholders and returns it
    ''' unchanged. Failures return "0.0".
    ''' </summary>
    Public Function getAppVersionMajorMinor() As String
        Dim strVer As String = ""
        Try

            If My.Application.IsNetworkDeployed = True Then
                strVer = String.Format(My.Application.Deployment.CurrentVersion.Major.ToString() + "." + My.Application.Deployment.CurrentVersion.Minor.ToString)
            Else
                strVer = String.Format(My.Application.Info.Version.Major.ToString() + "." + My.Application.Info.Version.Minor.ToString())

            End If
            getAppVersionMajorMinor = strVer

        Catch ex As Exception
            writeOutToLog(ex, False, "App Version Returned: " & strVer)

            getAppVersionMajorMinor = "0.0"
        End Try
    End Function


End Module
