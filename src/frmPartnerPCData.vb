Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' Form for creating or editing one partner's row in tblPartnerPCdata on the license server:
''' display texts, repository DSNs, summary level, minimum app version, contact details and logo
''' image. The _bisNew flag chosen at construction decides whether Load fills defaults and whether
''' Save inserts a new partner or updates the existing one.
''' </summary>
Public Class frmPartnerPCData
    ''' <summary>
    ''' Supplies strLicenseServerdsn, the connection used for every license-server query here, and
    ''' resolves the partner id from the machine GUID.
    ''' </summary>
    Private License As LicenseManagement
    Dim CYTEZAMgmt As CYTEZAManagement
    ''' <summary>
    ''' Either passed in by the caller or built in the constructor for a new partner; addNewPartner
    ''' replaces it with settings reloaded for the new id.
    ''' </summary>
    Private lPartnersettings As PartnerSettings

    ''' <summary>
    ''' Chooses the default-filling branch in Load and the addNewPartner path in btnSave_Click
    ''' instead of updateExistingPartner.
    ''' </summary>
    Private _bisNew As Boolean = False
    ''' <summary>
    ''' Customer whose company name is shown and whose license rows are reassigned when a new
    ''' partner is created; defaults to 0.
    ''' </summary>
    Private _icustid As Integer = 0
    ''' <summary>
    ''' Key for the partner row; it filters the server lists, selects the logo row and is the id
    ''' written by both save paths.
    ''' </summary>
    Private iPartnerId As Integer = 0
    ''' <summary>
    ''' Stored as logoimagename and used as the disk file name in saveUpdatedImage; for an existing
    ''' partner it starts as the settings' LogoFilename and is replaced when a file is picked.
    ''' </summary>
    Private strImageName As String = ""
    ''' <summary>
    ''' Set only by btnImage_Click; both save paths call saveUpdatedImage only when it is True.
    ''' </summary>
    Private ImageChanged As Boolean = False
    ''' <summary>
    ''' Public, so the caller can set it before the form loads; Load copies it into btnSave.Enabled.
    ''' </summary>
    Public isLicensed As Boolean = True
    ''' <summary>
    ''' With no settings passed, treats this as a new partner and takes the next free id; otherwise
    ''' the id comes from the license record for this machine's GUID.
    ''' </summary>
    Sub New(PassedpartnerSettings As PartnerSettings, Optional bisNew As Boolean = False, Optional iCustid As Integer = 0)
        ' This call is required by the designer.
        InitializeComponent()
        _bisNew = bisNew
        _icustid = iCustid

        License = New LicenseManagement
        If PassedpartnerSettings Is Nothing Then
            ' iPartnerId is still 0 at this point, because it is assigned from the new settings
            ' object on the next line.
            lPartnersettings = New PartnerSettings(License.strLicenseServerdsn, iPartnerId)
            iPartnerId = lPartnersettings.getNextPartnerid
        Else
            iPartnerId = License.getPartnerId(License.MachineGUID)
            If iPartnerId = 0 Then
                ' Exits before lPartnersettings is assigned, so it stays Nothing and iPartnerId
                ' stays 0.
                UpdateStatus("Unable to Identify PartnerId. Contact Support")
                Exit Sub
            End If

            lPartnersettings = PassedpartnerSettings
        End If

    End Sub

    ''' <summary>
    ''' Prepares the combos, shows the customer's company name and partner id, then either seeds
    ''' defaults for a new partner or copies the saved settings, logo and model list into the
    ''' controls.
    ''' </summary>
    Private Sub frmPartnerPCData_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        Me.CenterToScreen()
        Me.BackColor = Color.White
        Me.Text = My.Application.Info.ProductName.ToString()

        Dim strpth As String = getCurrentPath()

        ' DropDownList restricts these combos to listed entries, which is why buildServerDropDowns
        ' runs before the saved values are assigned to their Text.
        cboCYTEZARepo.DropDownStyle = ComboBoxStyle.DropDownList
        cboErrorRepo.DropDownStyle = ComboBoxStyle.DropDownList
        cboGLXRepo.DropDownStyle = ComboBoxStyle.DropDownList
        cboGLSummarylevel.DropDownStyle = ComboBoxStyle.DropDownList
        cboAppVersion.DropDownStyle = ComboBoxStyle.DropDownList


        ' The same DevMachine setting is uppercased in buildServerDropDowns to filter servers by
        ' serverType.
        lblMode.Text = My.Settings.DevMachine

        Dim strsql As String = "Select CompanyName from tblcustomers where customerid = " & _icustid
        Dim dt As DataTable

        dt = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)
        ' Anything other than exactly one matching customer leaves the name blank.
        If dt.Rows.Count = 1 Then
            lblPartnerName.Text = dt.Rows(0)("CompanyName")
        Else
            lblPartnerName.Text = ""
        End If

        lblPID.Text = iPartnerId


        Try


            ' A new partner gets literal default texts, a single preselected model entry and
            ' server lists, but no image until one is picked.
            If _bisNew Then
                txtNameToShow.Text = "ElveNix"
                txtGLXFormHeader.Text = "ElveNix"
                txtGlxFormLabel.Text = "Get QuickBooks Information"
                txtCYTEZAFormHeader.Text = "cyteza Mapping tool"
                ' Shown only for a new partner; btnImage_Click hides it once an image is chosen.
                txtLogo.Visible = True
                cboDefaultModel.Items.Add("ElveNix")
                cboDefaultModel.SelectedIndex = 0
                buildServerDropDowns()
                UpdateStatus("New Partner Setup, enter required values")
            Else
                txtLogo.Visible = False
                ' Lists are filled first so the repository and version values assigned below can
                ' match an existing entry.
                buildServerDropDowns()

                txtNameToShow.Text = lPartnersettings.NametoShow
                txtGLXFormHeader.Text = lPartnersettings.GLXFormheader
                txtGlxFormLabel.Text = lPartnersettings.GLXFormlabel

                cboGLSummarylevel.Text = lPartnersettings.SummaryLevel
                txtCYTEZAFormHeader.Text = lPartnersettings.cytezaFormHeader

                cboAppVersion.Text = lPartnersettings.MinAppVersion
                txtPhone.Text = lPartnersettings.Partnerphone
                txtEmail.Text = lPartnersettings.PartnerEmail
                cboDefaultModel.Text = lPartnersettings.glxRDFmodeltoLoadwithQBCOA
                cboCYTEZARepo.Text = lPartnersettings.cytezaRepositorydsn
                cboGLXRepo.Text = lPartnersettings.glxRepositorydsn
                cboErrorRepo.Text = lPartnersettings.errRepositorydsn

                ' The logo is read straight from the partner row rather than from the settings
                ' object.
                strsql = "Select logoimagename, imageBlobFile from tblPartnerPCdata where PartnerId = " & iPartnerId
                dt = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)

                ' No row reports a status; a row whose blob is NULL leaves the picture and
                ' strImageName unchanged.
                If dt.Rows.Count = 0 Then
                    UpdateStatus("Unable to Retrieve Partner image data.")
                ElseIf Not IsDBNull(dt.Rows(0)("imageBlobFile")) Then
                    Dim strLogoImageName As String = Trim(dt.Rows(0)("logoimagename").ToString)
                    ' The name kept for a later save comes from the settings, not from the column
                    ' read just above.
                    strImageName = lPartnersettings.LogoFilename

                    Dim data1 As Byte() = dt.Rows(0)("imageBlobFile")

                    ' The stream is left open because GDI+ needs the source stream for as long as
                    ' an Image created from it is in use.
                    Dim stream As New MemoryStream(data1)
                    PictureBox1.Image = Image.FromStream(stream)
                    PictureBox1.BackColor = System.Drawing.Color.White
                End If

                ' The repository combos already list this mode's servers (buildServerDropDowns).
                UpdateCYTEZAModellist(lPartnersettings.cytezaRepositoryConnectionString)

                UpdateStatus("Make Desired Changes...")

            End If
            ' Any exception earlier in the Try skips this line, leaving the button in its designer
            ' state.
            btnSave.Enabled = isLicensed

        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' An empty color keeps the text black; any other value goes through getColor. Each call also
    ''' stamps LastTime with the current short time.
    ''' </summary>
    Public Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If
        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and the first failure sets a red status, focuses the field and
    ''' stops. Then the database version is verified and the insert or update path runs; that path
    ''' reports its own errors.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Try

            If txtNameToShow.Text = "" Then
                UpdateStatus("Name To Show cannot be blank", "Red")
                txtNameToShow.Focus()
                Exit Sub
            End If

            ' GLX and CYTEZA repositories are required only when the partner is not CYTEZA-only;
            ' the error repository is always required.
            If (Not lPartnersettings.CYTEZAOnly) Then
                If cboGLXRepo.Text = "" Then
                    UpdateStatus("GLX Repository Cannot be blank", "Red")
                    cboGLXRepo.Focus()
                    Exit Sub
                End If

                If cboCYTEZARepo.Text = "" Then
                    UpdateStatus("CYTEZA Repository Cannot be blank", "Red")
                    cboCYTEZARepo.Focus()
                    Exit Sub
                End If
            End If


            If cboErrorRepo.Text = "" Then
                UpdateStatus("Error Repository Cannot be blank", "Red")
                cboErrorRepo.Focus()
                Exit Sub
            End If

            ' An empty string means the GLX database version matches the chosen app version; any
            ' other text is the message to show.
            Dim strRetval As String = verifyDBVersion()

            If (strRetval <> "") Then
                UpdateStatus(strRetval, "Red")
                Exit Sub
            End If


            If _bisNew Then
                Dim iret As Integer = addNewPartner(_icustid, iPartnerId)
                If iret <> 0 Then
                    ' A non-zero code means addNewPartner has already written its status and log
                    ' entry.
                    Exit Sub
                End If
            Else
                Dim iret As Integer = updateExistingPartner(iPartnerId)
                If iret <> 0 Then
                    Exit Sub
                End If
            End If

            ' Reached only when the chosen path returned 0; this overwrites the "New Partner
            ' Created" status set by addNewPartner.
            UpdateStatus("Record Updated...")
        Catch exs As Exception
            UpdateStatus("Error saving Data, Contact Support", "Red")
            writeOutToLog(exs, True)

        End Try

    End Sub

    ''' <summary>
    ''' Lets the user pick any file, shows it in PictureBox1 and records its name so the next save
    ''' uploads it. A file that is not an image makes Image.FromFile throw, which is logged.
    ''' </summary>
    Private Sub btnImage_Click(sender As Object, e As EventArgs) Handles btnImage.Click

        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Text File|*.*"
        OpenFileDialog1.Title = "Select a file to import"
        Try
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Or evaluates both tests; the second catches the dialog's designer default name.
                If IsNothing(OpenFileDialog1.FileName) = True Or OpenFileDialog1.FileName = "OpenFileDialog1" Then
                    Exit Sub
                End If
                PictureBox1.Image = Image.FromFile(OpenFileDialog1.FileName)

                ' Only a full path marks the image as changed; for example, a selection of
                ' C:\img\logo.png gives strImageName "logo.png".
                If InStr(OpenFileDialog1.FileName, Path.DirectorySeparatorChar) Then
                    strImageName = Path.GetFileName(OpenFileDialog1.FileName)
                    ImageChanged = True
                    txtLogo.Visible = False
                    Me.Refresh()
                End If

            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Re-encodes the displayed image as JPEG into the partner row's blob together with the given
    ''' name. It then writes a disk copy in the log folder and reloads that copy into MyMainForm's
    ''' picture box.
    ''' </summary>
    Public Sub saveUpdatedImage(strImagename As String, intPartnerId As Integer)
        Try
            Dim ms As New MemoryStream()
            PictureBox1.Image.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)

            Dim data As Byte() = ms.ToArray()
            Dim fs As Double = ms.Length

            ms.Close()
            Dim params As List(Of SqlParameter) = Nothing
            Dim strsql As String
            params = New List(Of SqlParameter)()
            ' The @filename parameter carries the JPEG bytes, not a file name.
            params.Add(New SqlParameter("@filename", data))
            params.Add(New SqlParameter("@logoimagename", strImagename))

            ' The blob and name go in as parameters; the partner id is concatenated into the text.
            strsql = "Update tblPartnerPCData set ImageBlobFile = @filename, LogoImagename = @logoimagename  where partnerid = " & intPartnerId

            ExecuteNonQuery(License.strLicenseServerdsn, strsql, params)

            ' The disk copy is written from a Bitmap copy of the displayed image.
            Using bm As Bitmap = New Bitmap(PictureBox1.Image)
            ' The destination is the log writer's CustomLocation plus the image name; an existing
            ' file there is removed first.
            Dim strImagePath As String = Path.Combine(My.Application.Log.DefaultFileLogWriter.CustomLocation, strImagename)

            If File.Exists(strImagePath) Then
                File.Delete(strImagePath)
            End If

            ' Format is chosen by substring match on the uppercased path, first match wins.
            ' "logo.png.jpg" saves as PNG, while ".JPEG" contains no ".JPG" and falls through to
            ' the log branch without writing a file.
            If InStr(UCase(strImagePath), ".PNG") Then
                bm.Save(strImagePath, System.Drawing.Imaging.ImageFormat.Png)
            ElseIf InStr(UCase(strImagePath), ".JPG") Then
                bm.Save(strImagePath, System.Drawing.Imaging.ImageFormat.Jpeg)
            ElseIf InStr(UCase(strImagePath), ".BMP") Then
                bm.Save(strImagePath, System.Drawing.Imaging.ImageFormat.Bmp)
            ElseIf InStr(UCase(strImagePath), ".GIF") Then
                bm.Save(strImagePath, System.Drawing.Imaging.ImageFormat.Gif)
            ElseIf InStr(UCase(strImagePath), ".ICO") Then
                bm.Save(strImagePath, System.Drawing.Imaging.ImageFormat.Icon)
            Else
                writeOutToLog("Unable to determine Image Type to save to Disk")
            End If

            End Using

            ' Re-reads the file just written, joined with a backslash, so the main form shows the
            ' same logo.
            Dim fstream As New FileStream(My.Application.Log.DefaultFileLogWriter.CustomLocation _
                            + "\" + strImagename, FileMode.Open, FileAccess.Read)

            MyMainForm.PictureBox1.Image = Image.FromStream(fstream)
            fstream.Close()
            MyMainForm.Refresh()
        Catch ex As Exception
            ' Errors appear in a message box and are not rethrown, so the calling save method
            ' still returns its success code.
            MsgBox(ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Runs four queries against the license server and binds each result to one combo. A combo is
    ''' rebound only when its query returns rows; otherwise its DataSource stays Nothing.
    ''' </summary>
    Private Sub buildServerDropDowns()
        Dim strsql As String

        Try
            ' GLX choices are this partner's GLX servers whose serverType equals the uppercased
            ' DevMachine setting.
            strsql = "Select dsnname, partnerid from SQLServers where oemtype = 'GLX' and upper(serverType) = '" & UCase(My.Settings.DevMachine.ToString) & "' and partnerid = " & iPartnerId & " order by DSNName"

            ' DataSource is cleared first because a bound ComboBox throws if its Items collection
            ' is modified.
            cboGLXRepo.DataSource = Nothing
            Dim dta As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)
            If dta.Rows.Count > 0 Then
                cboGLXRepo.Items.Clear()
                cboGLXRepo.DataSource = dta
                cboGLXRepo.DisplayMember = "dsnname"
                ' Text shows the DSN name, and that text is what both save paths write; the
                ' partnerid value member is not read here.
                cboGLXRepo.ValueMember = "partnerid"
            End If

            ' The CYTEZA repository may be any of this partner's GLX or CYTEZA servers,
            ' de-duplicated.
            strsql = "Select distinct dsnname, partnerid from SQLServers where oemtype in('GLX','CYTEZA') and upper(serverType) = '" & UCase(My.Settings.DevMachine.ToString) & "' and partnerid = " & iPartnerId & "  order by DSNName"

            cboCYTEZARepo.DataSource = Nothing
            Dim dta2 As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)

            If dta2.Rows.Count > 0 Then
                cboCYTEZARepo.Items.Clear()
                cboCYTEZARepo.DataSource = dta2
                cboCYTEZARepo.DisplayMember = "dsnname"
                cboCYTEZARepo.ValueMember = "partnerid"
            End If

            ' Error repositories are ERR servers owned by this partner or by partner 1, plus this
            ' partner's GLX servers; UNION also removes duplicates across the two halves.
            strsql = "Select distinct dsnname, partnerid from SQLServers where oemtype in('ERR') and upper(serverType) = '" & UCase(My.Settings.DevMachine.ToString) & "' and partnerid in (" & iPartnerId & ",1) union  " _
            & "Select  distinct dsnname, partnerid from SQLServers where oemtype In('GLX') and upper(serverType) = '" & UCase(My.Settings.DevMachine.ToString) & "' and partnerid in (" & iPartnerId & ")"

            cboErrorRepo.DataSource = Nothing
            Dim dta1 As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)
            If dta1.Rows.Count > 0 Then
                cboErrorRepo.Items.Clear()
                cboErrorRepo.DataSource = dta1
                cboErrorRepo.DisplayMember = "dsnname"
                cboErrorRepo.ValueMember = "partnerid"
            End If


            cboAppVersion.DataSource = Nothing

            ' Shows pcversion with databaseversion as the value; verifyDBVersion looks up
            ' databaseversion again from the selected pcversion text.
            strsql = "Select pcversion, databaseversion from tblProductVersions where product = 'ElveNix' order by pcversion desc"
            Dim dta3 As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)
            If dta3.Rows.Count > 0 Then
                cboAppVersion.Items.Clear()
                cboAppVersion.DataSource = dta3
                cboAppVersion.DisplayMember = "pcversion"
                cboAppVersion.ValueMember = "databaseversion"
            End If

        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try


    End Sub

    ''' <summary>
    ''' Writes the form's twelve text values to the partner row, then the logo if it changed.
    ''' Returns 0, or -99 when an exception is logged.
    ''' </summary>
    Public Function updateExistingPartner(iPartnerId As Integer) As Integer

        Dim ssql As String

        Try

            ' Logo columns are not part of this statement; they change only through
            ' saveUpdatedImage.
            ssql = "Update tblPartnerPCdata set  NameToShow = '" & ic(txtNameToShow.Text) & "', " _
            & " GlxFormHeader = '" & ic(txtGLXFormHeader.Text) & "', " _
            & " GLXFormLabel  = '" & ic(txtGlxFormLabel.Text) & "', " _
            & " CYTEZAFormHeader = '" & ic(txtCYTEZAFormHeader.Text) & "', " _
            & " glxRDFmodeltoLoadwithQBCOA = '" & ic(cboDefaultModel.Text) & "', " _
            & " cytezaRepositorydsn = '" & ic(cboCYTEZARepo.Text) & "', " _
            & " Summarylevel = '" & ic(cboGLSummarylevel.Text) & "', " _
            & " PartnerPhone = '" & ic(txtPhone.Text) & "', " _
            & " PartnerEmail = '" & ic(txtEmail.Text) & "', " _
            & " MinAppVersion = '" & ic(cboAppVersion.Text) & "', " _
            & " ErrRepositoryDsn = '" & ic(cboErrorRepo.Text) & "', " _
            & " glxdatabase = '" & ic(cboGLXRepo.Text) & "' " _
            & " where partnerid = " & iPartnerId

            ' The return value is not checked, so only an exception leads to -99.
            ExecuteNonQuerySql_inMSSQL(ssql, License.strLicenseServerdsn, True)

            ' Runs after the text update; saveUpdatedImage catches its own errors, so this method
            ' still returns 0.
            If ImageChanged Then saveUpdatedImage(strImageName, iPartnerId)
            updateExistingPartner = 0

        Catch ex As Exception
            ' The statement text is passed to the log for context.
            writeOutToLog(ex, True, ssql)
            updateExistingPartner = -99
        End Try

    End Function
    ''' <summary>
    ''' Sets up a new partner in order: finds the customer's Computer license, then inserts the
    ''' partner row and saves the logo. Next it reassigns the customer and its licenses, adds a
    ''' PartnerMgt license, pushes the default model and registers the COA source. The first failure
    ''' returns its own negative code (-6 is used twice, -99 for exceptions), and earlier statements
    ''' stay in place.
    ''' </summary>
    Public Function addNewPartner(icustid As Object, INextPartnerid As Object) As Integer

        Dim strsql As String = ""
        Dim dtaCustomers As DataTable
        Dim strLicenseguid, strCompanyName As String
        Dim dtaDefaultModels As DataTable

        ' Read up front for the tblSourceSql row written at the end.
        Dim strSourceSqlStatement As String = My.Settings.SourceSqlStatement
        Dim strSourcePkSqlStatement As String = My.Settings.SourcePKSQLStatement

        Try
            ' Requires exactly one Computer license for the customer; its GUID and machine name
            ' are reused for the PartnerMgt license below.
            strsql = "Select licenseguid,QBCompanyName_machinename from tblCustomerLicenses where customerid = " & icustid & " and moduleid = 'Computer'"
            dtaCustomers = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)
            If dtaCustomers.Rows.Count = 1 Then
                strLicenseguid = dtaCustomers.Rows(0).Item("licenseguid").ToString
                strCompanyName = dtaCustomers.Rows(0).Item("QBCompanyName_machinename").ToString
            Else
                UpdateStatus("Unable to find customer Computer License - cannot continue with setup", "Red")
                Return -1
            End If

            ' The six menu and load flags start as 1 and ahaonly as 0; logoimagename is empty
            ' unless a file was picked.
            strsql = "Insert into tblPartnerPCdata (partnerid,NameToShow,GlxFormHeader,GLXFormLabel,CYTEZAFormHeader,glxRDFmodeltoLoadwithQBCOA,cytezaRepositorydsn,
                            logoimagename,Summarylevel,PartnerPhone,PartnerEmail,MinAppVersion,ErrRepositoryDsn,glxdatabase,
                            glxPushahabyDefault,cytezaAutoLoadModel,ahashowmnuNewModel,ahashowmnuOpenFromFile,ahashowmnuDefineNewSource,ahashowmnuManagehierarchy,ahaonly) 
                     values(" & INextPartnerid & ",'" & ic(txtNameToShow.Text) & "','" & ic(txtGLXFormHeader.Text) & "','" & ic(txtGlxFormLabel.Text) & "','" & ic(txtCYTEZAFormHeader.Text) & "','" & ic(cboDefaultModel.Text) & "','" & ic(Trim(cboCYTEZARepo.Text)) & "','" & ic(strImageName) & "','" & ic(cboGLSummarylevel.Text) & "','" & ic(txtPhone.Text) & "','" & ic(txtEmail.Text) & "','" & ic(cboAppVersion.Text) & "','" & ic(Trim(cboErrorRepo.Text)) & "','" & ic(Trim(cboGLXRepo.Text)) & "'," & 1 & "," & 1 & "," & 1 & "," & 1 & "," & 1 & "," & 1 & "," & 0 & ")"

            ' ExecuteNonQuerySql_inMSSQL returning 0 is treated as success throughout this method.
            If ExecuteNonQuerySql_inMSSQL(strsql, License.strLicenseServerdsn, True) <> 0 Then
                writeOutToLog("Error Inserting to tblPartnerPCdata")
                UpdateStatus("Error Inserting to tblPartnerPCdata", "Red")
                Return -1
            End If

            ' Must follow the insert, because saveUpdatedImage updates an existing row by partner
            ' id.
            If ImageChanged Then saveUpdatedImage(strImageName, INextPartnerid)

            ' The customer becomes both owned by and assigned by the new partner.
            strsql = "Update tblCustomers set partnerid = " & INextPartnerid & " , AssignedByPartnerID = " & INextPartnerid & " where customerid = " & icustid

            If ExecuteNonQuerySql_inMSSQL(strsql, License.strLicenseServerdsn, True) <> 0 Then
                writeOutToLog("Error updating tblCustomers")
                UpdateStatus("Error updating tblCustomers", "Red")
                Return -2
            End If

            strsql = "Update tblCustomerLicenses set partnerid = " & INextPartnerid & " where customerid = " & icustid

            If ExecuteNonQuerySql_inMSSQL(strsql, License.strLicenseServerdsn, True) <> 0 Then
                writeOutToLog("Error Updating tblCustomerLicenses")
                UpdateStatus("Error updating tblCustomerLicenses", "Red")
                Return -3
            End If

            strsql = "Update tblPartnerLicenses set  partnerid = " & INextPartnerid & " where customerid = " & icustid

            If ExecuteNonQuerySql_inMSSQL(strsql, License.strLicenseServerdsn, True) <> 0 Then
                writeOutToLog("Error Updating tblPartnerLicenses")
                UpdateStatus("Error updating tblPartnerLicenses", "Red")
                Return -4
            End If

            ' Clears any earlier PartnerMgt rows for this id so the insert below does not add a
            ' second one; its result is not checked.
            ExecuteNonQuerySql_inMSSQL("Delete from tblCustomerLicenses where ModuleID = 'PartnerMgt' and PartnerId = " & INextPartnerid, License.strLicenseServerdsn, True)

            ' Now is concatenated using the current culture's default date-time text.
            strsql = "Insert into tblCustomerLicenses (LicenseGuid ,ModuleID,QBCompanyName_machinename,GUIDType,Customerid,DateCreated,PartnerId,isBeingTransferred) values('" & ic(strLicenseguid) & "','PartnerMgt','" & ic(strCompanyName) & "','M'," & icustid & ",'" & Now & "'," & INextPartnerid & ",0)"

            If ExecuteNonQuerySql_inMSSQL(strsql, License.strLicenseServerdsn, True) <> 0 Then
                writeOutToLog("Error inserting  partnerMgt License to tblCustomerLicenses")
                UpdateStatus("Error inserting  partnerMgt License to tblCustomerLicenses", "Red")
                Return -5
            End If

            ' Reloaded for the new id so the repository connection string reflects the row just
            ' inserted; later saves on this form use it too.
            lPartnersettings = New PartnerSettings(License.strLicenseServerdsn, INextPartnerid)
            Dim strAhaconnectionstring As String = lPartnersettings.cytezaRepositoryConnectionString
            If strAhaconnectionstring = "" Then
                writeOutToLog("Unable to reach CYTEZA Repository - name is blank")
                UpdateStatus("Unable to reach CYTEZA Repository - cannot continue with setup", "Red")
                Return -6
            End If

            ' Empties the local rollup table, refills it with the "default" definition, then reads
            ' it back to push to the repository.
            ExecuteSqlinTempDB("Delete from CYTEZARollupDef", "default")

            InitializePCRdef("default")

            'And reload from table into RollupDef
            strsql = "Select * from cytezaRollupDef"
            dtaDefaultModels = getDatabaseRecords(strsql, My.Settings.dsTmpFile)

            If dtaDefaultModels.Rows.Count = 0 Then
                writeOutToLog("No Model found To Push To server")
                UpdateStatus("No Model found To Push To server", "Red")
                Return -7
            End If

            ' Any non-zero result from the push aborts setup with -8.
            If saveRdeftoSqlServerFromLocal(dtaDefaultModels, strAhaconnectionstring, 0) <> 0 Then
                writeOutToLog("Issue saving default Model to Sql RollupDef table")
                UpdateStatus("Issue saving default Model to Sql RollupDef table", "Red")
                Return -8
            End If

            ' Delete then insert keeps a single COA row in the repository, pointing at the
            ' selected CYTEZA DSN.
            ExecuteNonQuerySql_inMSSQL("Delete from tblSourceSql where sqlsourcename = 'COA'", strAhaconnectionstring, True)
            strsql = "Insert into tblSourceSql (sqlsourcename, dsnName, sourceSqlStatement, sourcepksqlstatement)" _
            & " Values('COA','" & ic(Me.cboCYTEZARepo.Text) & "','" & ic(strSourceSqlStatement) & "','" & ic(strSourcePkSqlStatement) & "')"

            If ExecuteNonQuerySql_inMSSQL(strsql, strAhaconnectionstring, True) <> 0 Then
                writeOutToLog("Error inserting  into tblSourceSql")
                UpdateStatus("Error inserting  into tblSourceSql", "Red")
                Return -6
            End If

            UpdateStatus("New Partner Created")
            ' Disabled after success so a second click cannot rerun setup for the same partner id.
            btnSave.Enabled = False
            Return 0
        Catch ex As Exception
            writeOutToLog(ex, True, strsql)
            Return -99
        End Try


    End Function

    ''' <summary>
    ''' Opens the server editor for this partner modally, then rebuilds every list so a newly added
    ''' server can be chosen.
    ''' </summary>
    Private Sub lblAddNewServer_Click(sender As Object, e As EventArgs) Handles lblAddNewGLXDB.Click
        Dim frm As frmSQLServers = New frmSQLServers(iPartnerId)
        frm.ShowDialog()
        frm.Dispose()
        buildServerDropDowns()
    End Sub

    ''' <summary>
    ''' Same as the GLX link: the modal server editor followed by a full rebuild of the lists.
    ''' </summary>
    Private Sub Label8_Click(sender As Object, e As EventArgs) Handles lblAddNewAHADB.Click
        Dim frm As frmSQLServers = New frmSQLServers(iPartnerId)
        frm.ShowDialog()
        frm.Dispose()
        buildServerDropDowns()
    End Sub

    ''' <summary>
    ''' Same modal edit and rebuild as the other two links.
    ''' </summary>
    Private Sub lblAddNewErrDb_Click(sender As Object, e As EventArgs) Handles lblAddNewErrDb.Click
        Dim frm As frmSQLServers = New frmSQLServers(iPartnerId)
        frm.ShowDialog()
        frm.Dispose()
        buildServerDropDowns()
    End Sub

    ''' <summary>
    ''' Fills cboDefaultModel with the distinct, sorted model names from the given repository's
    ''' rollupDef. Does nothing when the partner settings report an unsuccessful setup.
    ''' </summary>
    Public Sub UpdateCYTEZAModellist(strCYTEZAConnectionstring)

        Dim ssql As String
        Dim dtaCYTEZAModels As DataTable

        Try
            If Not lPartnersettings.isSuccessFulSetup Then Exit Sub

            ' Items are cleared only once setup has succeeded; a query error after this leaves the
            ' list empty.
            cboDefaultModel.Items.Clear()
            ssql = "Select Modelname from rollupDef group by modelName order by ModelName"
            dtaCYTEZAModels = getDatabaseRecordsSQL(strCYTEZAConnectionstring, ssql)
            For Each row In dtaCYTEZAModels.Rows
                cboDefaultModel.Items.Add(row("Modelname").ToString)
            Next
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' Returns an empty string when the GLX repository's dbversion matches the databaseversion
    ''' mapped to the selected app version. Otherwise it returns an error text that has already been
    ''' shown in the status bar.
    ''' </summary>
    Function verifyDBVersion() As String

        Dim strGLXconnectionstring As String
        Dim ssql As String
        Dim dta As DataTable
        Dim strdDBversion, strLicVersion As String
        Dim strError As String = ""


        verifyDBVersion = ""

        Try

            ' Only Nothing triggers the fallback that builds a connection string from the GLX
            ' combo, strEnv and the partner id shown in lblPID.
            If Not (lPartnersettings.glxRepositoryConnectionString Is Nothing) Then
                strGLXconnectionstring = lPartnersettings.glxRepositoryConnectionString
            Else
                strGLXconnectionstring = getConnectionString(cboGLXRepo.Text, UCase(strEnv), lblPID.Text, "GLX", "", "")
            End If

            ' Checked after the connection string is chosen; an unsuccessful setup blocks the save
            ' whatever repository is selected.
            If Not lPartnersettings.isSuccessFulSetup Then

                strError = "Unable to reach server to make this update"
                UpdateStatus(strError, "Red")
                Return strError
            End If

            'Make sure required Db version of GLX is already setup

            ssql = "select version from dbversion"
            dta = getDatabaseRecordsSQL(strGLXconnectionstring, ssql)
            ' The dbversion table must hold exactly one row.
            If dta.Rows.Count <> 1 Then
                strError = "Unable to determine database version from dbversion"
                writeOutToLog("Unable to determine database version: " & ssql)
                UpdateStatus(strError, "Red")
                Return strError
            End If

            strdDBversion = dta.Rows(0).Item("version").ToString

            ' The version lookup uses the selected combo text, not its value member.
            ssql = "select databaseversion from tblProductVersions where  pcversion = '" & ic(cboAppVersion.Text) & "'"
            dta = getDatabaseRecordsSQL(License.strLicenseServerdsn, ssql)
            If dta.Rows.Count <> 1 Then
                strError = "Unable to determine database version from tblProductVersions"
                writeOutToLog("Unable to determine database version from tblProductVersions : " & ssql)
                UpdateStatus(strError, "Red")
                Return strError
            End If

            strLicVersion = dta.Rows(0).Item("databaseversion").ToString

            ' Compared as text: for example "12" against "12" passes, but "12" against "12.0" is
            ' rejected.
            If strdDBversion <> strLicVersion Then
                strError = "App Version selected is not valid with your version of the database"
                writeOutToLog("App Version selected is not valid with your version of the database - db " & strdDBversion & " Product db " & strLicVersion)
                UpdateStatus(strError, "Red")
                Return strError

            End If


        Catch ex As Exception

            ' Returns whatever strError held when the exception occurred.
            writeOutToLog(ex, True)
            verifyDBVersion = strError
        End Try


    End Function

    Private Sub cboAppVersion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAppVersion.SelectedIndexChanged

    End Sub
End Class
