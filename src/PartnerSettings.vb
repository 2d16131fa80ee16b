' Loads one partner's branding, menu switches and repository settings from its row in
' tblpartnerPCdata on the license server, and exposes them through read-only properties. The
' constructor and RefreshPartnerproperties both set the partner id and then call UpdateSettings,
' which fills the fields, caches the logo on disk and builds and checks the GLX, CYTEZA and error
' repository connection strings. Problems are shown to the user in a frmHelp dialog. The result is
' reported through isSuccessFulSetup, and an exception during loading can end the application.
Imports System.IO

Public Class PartnerSettings

    ''' <summary>
    ''' Partner id; zero makes UpdateSettings return at once without reading anything.
    ''' </summary>
    Private lPartnerid As Integer
    ''' <summary>
    ''' Set only by the constructor and used both for the connectivity check and for the partner-row
    ''' query.
    ''' </summary>
    Private lstrLicenseServerdsn As String
    Private lNametoShow As String
    Private lLogofilename As String
    Private lGLXFormheader As String
    Private lGLXFormlabel As String
    Private lglxmnuLabelCYTEZAMapping As String
    Private lglxPushahabyDefault As Boolean
    Private lglxdatabase As String
    Private lglxRDFmodeltoLoadwithQBCOA As String
    Private lahaFormHeader As String
    Private lahaFormLabel As String
    Private lahaRepositorydsn As String
    Private lahaAutoLoadModel As Boolean
    Private lahashowmnuNewModel As Boolean
    Private lahashowmnuOpenFromFile As Boolean
    Private lahashowmnuDefineNewSource As Boolean
    Private lahashowmnuManagehierarchy As Boolean
    Private lMinimumVersion As String
    Private lSummaryLevel As String
    Private lPartnerPhone As String
    Private lPartnerEmail As String
    Private lCYTEZAOnly As Boolean
    Private lMinDBVersion As String
    Private lMinAppVersion As String
    Private lglxRepositorydsn As String
    Private lerrRepositorydsn As String
    Private lglxRepositoryConnectionString As String
    Private lahaRepositoryconnectionString As String
    Private lerrRepositoryConnectionString As String
    Private lIsSuccessFulSetup As Boolean

    Public ReadOnly Property Partnerid As Integer
        Get
            Return (lPartnerid)
        End Get
    End Property

    ''' <summary>
    ''' UpdateSettings runs with bEndApplication left at True, so an exception during loading shows
    ''' help and ends the application from inside UpdateSettings instead of reaching this Catch.
    ''' </summary>
    Public Sub New(passedLicenseServerdsn As String, passedpartnerid As Integer)
        Try

            lstrLicenseServerdsn = passedLicenseServerdsn
            lPartnerid = passedpartnerid
            UpdateSettings()

        Catch ex As Exception
            writeOutToLog(ex, True, "Critical error, PartnerPCData is not setup correctly: PartnerSettings")

        End Try
    End Sub

    ''' <summary>
    ''' Reads the highest partnerid in the table and adds one (a maximum of 41 gives 42). An empty
    ''' table yields one row with a NULL maximum, and adding to it throws, so the Catch returns 0.
    ''' Any other failure also returns 0. The query goes through License.strLicenseServerdsn, not
    ''' this instance's field.
    ''' </summary>
    Public Function getNextPartnerid() As Integer
        Dim nextpartnerid As Integer = 0
        Try
            Dim strSQL As String = "SELECT max(partnerid) as nextPartnerid from tblPartnerpcdata"
            Dim dt As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strSQL)
            If dt.Rows.Count > 0 Then
                nextpartnerid = dt.Rows(0).Item("nextPartnerid") + 1
            Else
                Return (0)
            End If
            Return (nextpartnerid)
        Catch ex As Exception
            writeOutToLog(ex, True)
            Return (0)
        End Try
    End Function

    ''' <summary>
    ''' The flag is set True first, so each early Exit Sub before a failed check leaves it True. The
    ''' optional argument decides whether the Catch block terminates the process.
    ''' </summary>
    Private Sub UpdateSettings(Optional ByVal bEndApplication As Boolean = True)
        Try
            lIsSuccessFulSetup = True
            If Partnerid = 0 Then
                Exit Sub
            End If
            ' Logos are cached in the log writer's custom folder; the trailing separator lets
            ' the file name be appended directly (the system's own, since the path reaches the
            ' native image library).
            Dim strImageFileLocation As String = My.Application.Log.DefaultFileLogWriter.CustomLocation & Path.DirectorySeparatorChar
            ' When the license server cannot be reached, only a help dialog is shown and the sub
            ' returns. Every field keeps the value it had before this call.
            If verifySQLConnection(strLicenseServerdsn) <> enSQLConnection.Successful Then
                Dim frmHelp As New frmHelp
                writeOutToLog("**PartnerSettings: No internet Connection " & Now())
                frmHelp.SetHelpfield("pcLicenseServer")
                frmHelp.lblFieldName.Text = "License Server Issue"
                frmHelp.ShowDialog()
                frmHelp.Dispose()
                Exit Sub
            End If
            ' Exactly one row must match the id. Zero or several rows throw into the Catch below.
            Dim dtPartnerdata As DataTable = getDatabaseRecordsSQL(strLicenseServerdsn, "Select * from tblpartnerPCdata where partnerid=" & Partnerid())
            If dtPartnerdata.Rows.Count <> 1 Then
                Throw New Exception("Critical error, PartnerPCData is not setup correctly: PartnerSettings")
            End If
            lNametoShow = dtPartnerdata.Rows(0).Item("NametoShow").ToString
            ' The logo path is the cache folder plus the trimmed file name; a logoimagename of "
            ' logo.png " becomes the folder path followed by "logo.png".
            lLogofilename = strImageFileLocation & Trim(dtPartnerdata.Rows(0).Item("logoimagename").ToString)
            ' Runs before the other fields are read, so a logo that cannot be saved is logged
            ' inside that call and loading continues.
            SavePartnersLogoLocally(dtPartnerdata, lLogofilename)
            lGLXFormheader = dtPartnerdata.Rows(0).Item("GLXFormHeader").ToString
            lGLXFormlabel = dtPartnerdata.Rows(0).Item("GLXFormLabel").ToString
            lglxRepositorydsn = dtPartnerdata.Rows(0).Item("glxdatabase").ToString
            ' These Boolean fields are assigned from the column text, so VB converts text such as
            ' "True" or "False". Text that will not convert, including an empty string from a
            ' NULL, throws into the Catch.
            lglxPushahabyDefault = dtPartnerdata.Rows(0).Item("glxPushahabyDefault").ToString
            lglxmnuLabelCYTEZAMapping = dtPartnerdata.Rows(0).Item("glxmnuLabelCYTEZAMapping").ToString
            lglxRDFmodeltoLoadwithQBCOA = dtPartnerdata.Rows(0).Item("glxRDFmodeltoLoadwithQBCOA").ToString
            lahaFormHeader = dtPartnerdata.Rows(0).Item("cytezaFormHeader").ToString
            lahaFormLabel = dtPartnerdata.Rows(0).Item("cytezaFormLabel").ToString
            lahaRepositorydsn = dtPartnerdata.Rows(0).Item("cytezaRepositorydsn").ToString
            lahaAutoLoadModel = dtPartnerdata.Rows(0).Item("cytezaAutoLoadModel").ToString
            lahashowmnuNewModel = dtPartnerdata.Rows(0).Item("ahashowmnuNewModel").ToString
            lahashowmnuDefineNewSource = dtPartnerdata.Rows(0).Item("ahashowmnuDefineNewSource").ToString
            lahashowmnuManagehierarchy = dtPartnerdata.Rows(0).Item("ahashowmnuManagehierarchy").ToString
            lahashowmnuOpenFromFile = dtPartnerdata.Rows(0).Item("ahashowmnuOpenFromFile").ToString
            lerrRepositorydsn = dtPartnerdata.Rows(0).Item("errRepositorydsn").ToString
            lMinAppVersion = dtPartnerdata.Rows(0).Item("MinAppVersion").ToString
            lSummaryLevel = dtPartnerdata.Rows(0).Item("SummaryLevel").ToString
            lPartnerPhone = dtPartnerdata.Rows(0).Item("PartnerPhone").ToString
            lPartnerEmail = dtPartnerdata.Rows(0).Item("PartnerEmail").ToString
            ' A NULL ahaonly counts as False, so the partner goes through the full GLX and CYTEZA
            ' checks.
            lCYTEZAOnly = If(IsDBNull(dtPartnerdata.Rows(0).Item("ahaonly")), False, dtPartnerdata.Rows(0).Item("ahaonly"))

            ' For CYTEZA-only partners only the error connection string is built. The GLX and CYTEZA
            ' strings keep their earlier values, nothing is verified, and the flag stays True.
            If lCYTEZAOnly = True Then 'Skip GLX validation if this is CYTEZAOnly partner
                lerrRepositoryConnectionString = getConnectionString(lerrRepositorydsn, UCase(GlobalVars.strEnv), Partnerid, "ERR", lglxRepositorydsn, "GLX")
                Exit Sub
            End If
            ' The environment name is upper-cased for all three connection strings, so the case of
            ' GlobalVars.strEnv does not matter.
            lglxRepositoryConnectionString = getConnectionString(lglxRepositorydsn, UCase(GlobalVars.strEnv), Partnerid, "GLX", "", "")
            lahaRepositoryconnectionString = getConnectionString(lahaRepositorydsn, UCase(GlobalVars.strEnv), Partnerid, "CYTEZA", lglxRepositorydsn, "GLX")
            lerrRepositoryConnectionString = getConnectionString(lerrRepositorydsn, UCase(GlobalVars.strEnv), Partnerid, "ERR", lglxRepositorydsn, "GLX")
            ' Checks run in the order GLX, CYTEZA, then the error server, and the first failure
            ' stops the rest. A repository failure shows help, sets the flag False and returns
            ' without ending the application.
            If verifySQLConnection(lglxRepositoryConnectionString) <> enSQLConnection.Successful Then
                Dim dtest As New frmHelp
                dtest.lblFieldName.Text = "Partners GLX Repository Issue"
                dtest.pcBlank.Text = "Possible reasons: " & vbCrLf & vbCrLf & "Server definition not set up correctly" & vbCrLf & "Server currently unavailable." & vbCrLf & vbCrLf & "Please try back later or contact your partner if problem persists"
                dtest.pcBlank.Visible = True

                dtest.ShowDialog()
                dtest.Dispose()
                lIsSuccessFulSetup = False
                Exit Sub
            End If

            If verifySQLConnection(lahaRepositoryconnectionString) <> enSQLConnection.Successful Then
                Dim dtest As New frmHelp
                dtest.lblFieldName.Text = "Partners CYTEZA Repository Issue"
                dtest.pcBlank.Text = "Possible reasons: " & vbCrLf & vbCrLf & "Server definition not set up correctly" & vbCrLf & "Server currently unavailable." & vbCrLf & vbCrLf & "Please try back later or contact your partner if problem persists"
                dtest.pcBlank.Visible = True
                dtest.ShowDialog()
                dtest.Dispose()
                lIsSuccessFulSetup = False
                Exit Sub
            End If
            ' Unlike the repository checks above, an error-server failure throws. It therefore
            ' reaches the Catch, which shows a second dialog and ends the application when
            ' bEndApplication is True.
            If PartnerErrServerValid(lerrRepositoryConnectionString) = False Then
                lIsSuccessFulSetup = False
                Throw New Exception("Partners error server is not set up properly. Was pointing to dsn: " & errRepositorydsn)
            End If

        Catch ex As Exception
            ' Every exception in the loading path lands here, including the deliberate throws for
            ' a bad row count and a bad error server. The flag is set False before the optional
            ' End, which stops the process immediately without normal form shutdown.
            writeOutToLog(ex, False, "Critical error, PartnerPCData is not setup correctly: PartnerSettings")

            Dim frmHelp As New frmHelp
            frmHelp.lblFieldName.Text = "Unable to initilize all partner values"
            frmHelp.pclogo.Visible = True
            frmHelp.ShowDialog()
            frmHelp.Dispose()
            lIsSuccessFulSetup = False
            If bEndApplication = True Then End
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the connection succeeds and sys.tables lists a user table named
    ''' tblErrors. Any exception is logged and counts as invalid. The parameter has the same name as
    ''' the field and hides it inside this function.
    ''' </summary>
    Private Function PartnerErrServerValid(lerrRepositoryConnectionString As String) As Boolean
        Try
            If verifySQLConnection(lerrRepositoryConnectionString) <> enSQLConnection.Successful Then
                Return (False)
            End If
            Dim strErrSQL As String = "SELECT * FROM sys.tables WHERE name = 'tblErrors' AND type = 'U'"
            Dim dt As DataTable = getDatabaseRecordsSQL(lerrRepositoryConnectionString, strErrSQL)
            If dt.Rows.Count = 0 Then
                Return (False)
            Else
                Return (True)
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
            Return (False)
        End Try

    End Function

    'Assume settings have already been veted from the adminconsole when changing a partnerid
    Public Sub RefreshPartnerproperties(passedpartnerid As Integer, Optional ByVal bEndApplication As Boolean = True)
        lPartnerid = passedpartnerid
        UpdateSettings(bEndApplication)

    End Sub

    ''' <summary>
    ''' Writes the imageBlobFile bytes to the given path only when no file exists there, so a
    ''' changed image stored under an unchanged name does not replace the cached file. A NULL blob
    ''' writes nothing, and errors are logged and swallowed.
    ''' </summary>
    Public Sub SavePartnersLogoLocally(dtPartnerdata As DataTable, lLogofilename As String)
        Try
            If File.Exists(lLogofilename) = False Then
                If Not IsDBNull(dtPartnerdata.Rows(0).Item("imageBlobFile")) Then
                    Dim img = CType(dtPartnerdata.Rows(0).Item("imageBlobFile"), Byte())
                    Dim ms As New MemoryStream(img)
                    ' The Bitmap is decoded from the raw bytes, so the saved format comes from the
                    ' file name and not from the format of the stored image.
                    Using bm As New Bitmap(ms)
                    Dim Filename As String = lLogofilename
                    ' The format is picked from the first match, in the order PNG, JPEG, JPG, BMP,
                    ' GIF, ICON, anywhere in the upper-cased name. "Brand.Jpg" saves as JPEG, and
                    ' "logo.png.old" also saves as PNG.
                    If InStr(UCase(Filename), ".PNG") <> 0 Then
                        bm.Save(Filename, System.Drawing.Imaging.ImageFormat.Png)
                    ElseIf InStr(UCase(Filename), ".JPEG") <> 0 Then
                        bm.Save(Filename, System.Drawing.Imaging.ImageFormat.Jpeg)
                    ElseIf InStr(UCase(Filename), ".JPG") <> 0 Then
                        bm.Save(Filename, System.Drawing.Imaging.ImageFormat.Jpeg)
                    ElseIf InStr(UCase(Filename), ".BMP") <> 0 Then
                        bm.Save(Filename, System.Drawing.Imaging.ImageFormat.Bmp)
                    ElseIf InStr(UCase(Filename), ".GIF") <> 0 Then
                        bm.Save(Filename, System.Drawing.Imaging.ImageFormat.Gif)
                    ElseIf InStr(UCase(Filename), ".ICON") <> 0 Then
                        bm.Save(Filename, System.Drawing.Imaging.ImageFormat.Icon)
                    Else
                        ' No file is written in this case, so LogoFilename still names a file that
                        ' does not exist.
                        writeOutToLog("Unable to determine Image Type to save to Disk")
                    End If
                    End Using
                End If
            End If
        Catch ex As Exception
            writeOutToLog(ex)
        End Try

    End Sub

    Public ReadOnly Property strLicenseServerdsn As String
        Get
            Return (lstrLicenseServerdsn)
        End Get

    End Property

    Public ReadOnly Property NametoShow As String
        Get
            Return (lNametoShow)
        End Get

    End Property

    Public ReadOnly Property LogoFilename As String
        Get
            Return (lLogofilename)
        End Get

    End Property

    Public ReadOnly Property GLXFormheader As String
        Get
            Return (lGLXFormheader)
        End Get

    End Property

    Public ReadOnly Property GLXFormlabel As String
        Get
            Return (lGLXFormlabel)

        End Get

    End Property


    Public ReadOnly Property glxmnuLabelCYTEZAMapping As String
        Get
            Return (lglxmnuLabelCYTEZAMapping)

        End Get
    End Property


    Public ReadOnly Property glxPushahabyDefault As Boolean
        Get
            Return (lglxPushahabyDefault)

        End Get
    End Property

    Public ReadOnly Property glxdatabase As String
        Get
            Return (lglxdatabase)

        End Get
    End Property
    Public ReadOnly Property glxRDFmodeltoLoadwithQBCOA As String
        Get
            Return (lglxRDFmodeltoLoadwithQBCOA)

        End Get
    End Property
    Public ReadOnly Property cytezaFormHeader As String
        Get
            Return (lahaFormHeader)

        End Get
    End Property
    Public ReadOnly Property cytezaFormLabel As String
        Get
            Return (lahaFormLabel)

        End Get
    End Property
    ''' <summary>
    ''' Filled from the cytezaRepositorydsn column of the partner row.
    ''' </summary>
    Public ReadOnly Property cytezaRepositorydsn As String
        Get
            Return (lahaRepositorydsn)

        End Get
    End Property
    Public ReadOnly Property cytezaAutoLoadModel As Boolean
        Get
            Return (lahaAutoLoadModel)

        End Get
    End Property

    Public ReadOnly Property ahashowmnuNewModel As Boolean
        Get
            Return (lahashowmnuNewModel)

        End Get
    End Property


    Public ReadOnly Property ahashowmnuOpenFromFile As Boolean
        Get
            Return (lahashowmnuOpenFromFile)

        End Get
    End Property
    Public ReadOnly Property ahashowmnuDefineNewSource As Boolean
        Get
            Return (lahashowmnuDefineNewSource)

        End Get
    End Property
    Public ReadOnly Property ahashowmnuManagehierarchy As Boolean
        Get
            Return (lahashowmnuManagehierarchy)

        End Get
    End Property
    Public ReadOnly Property MinimumVersion As String
        Get
            Return (lMinimumVersion)

        End Get
    End Property
    Public ReadOnly Property SummaryLevel As String
        Get
            Return (lSummaryLevel)

        End Get
    End Property
    Public ReadOnly Property Partnerphone As String
        Get
            Return (lPartnerPhone)

        End Get
    End Property

    Public ReadOnly Property PartnerEmail As String
        Get
            Return (lPartnerEmail)

        End Get
    End Property

    ''' <summary>
    ''' Filled from the ahaonly column, with NULL read as False.
    ''' </summary>
    Public ReadOnly Property CYTEZAOnly As Boolean
        Get
            Return (lCYTEZAOnly)

        End Get
    End Property


    Public ReadOnly Property MinDBVersion As String
        Get
            Return (lMinDBVersion)

        End Get
    End Property

    Public ReadOnly Property MinAppVersion As String
        Get
            Return (lMinAppVersion)

        End Get
    End Property

    ''' <summary>
    ''' Filled from the glxdatabase column of the partner row and also passed when the CYTEZA and
    ''' error connection strings are built.
    ''' </summary>
    Public ReadOnly Property glxRepositorydsn As String
        Get
            Return (lglxRepositorydsn)
        End Get
    End Property

    Public ReadOnly Property errRepositorydsn As String
        Get
            Return (lerrRepositorydsn)
        End Get
    End Property

    Public ReadOnly Property glxRepositoryConnectionString As String
        Get
            Return (lglxRepositoryConnectionString)
        End Get
    End Property

    Public ReadOnly Property cytezaRepositoryConnectionString As String
        Get
            Return (lahaRepositoryconnectionString)
        End Get
    End Property

    Public ReadOnly Property errRepositoryConnectionString As String
        Get
            Return (lerrRepositoryConnectionString)
        End Get
    End Property

    ''' <summary>
    ''' False after a failed repository check, error-server check or any exception during
    ''' loading. It stays True for partnerid 0, an unreachable license server and CYTEZA-only
    ''' partners.
    ''' </summary>
    Public ReadOnly Property isSuccessFulSetup As Boolean
        Get
            Return (lIsSuccessFulSetup)
        End Get
    End Property
End Class
