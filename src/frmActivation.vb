''' <summary>
''' Takes an activation code from the user, looks it up on the license server, decides which
''' company, file or machine identifier the license binds to, and records the license and module
''' assignment for a customer. BtnActivate_Click drives the flow: it calls ValidateActivationCode,
''' which fills its ByRef arguments and may replace the caller's customer id when that id is "0".
''' The handler then reconciles customer and partner ids into a Notes fragment, runs registration
''' when there is still no customer, and writes the license rows. Callers read the outcome after the
''' form closes, through ActivationOK and the Act* fields. License is created in the Load handler,
''' so every handler that talks to the server depends on Load having run first, and UpdateStatus is
''' the one place that writes the status bar.
''' </summary>
Public Class frmActivation
    Inherits Form
    ''' <summary>
    ''' Stays Nothing until frmActivation_Load creates it; both click handlers and
    ''' ValidateActivationCode make their server calls through it.
    ''' </summary>
    Public License As LicenseManagement

    Dim strsql As String = ""

    ''' <summary>
    ''' Set True in three places: after a completed activation, when a file-type license already
    ''' exists for an existing install, or after a successful import.
    ''' </summary>
    Public ActivationOK As Boolean = False

    ''' <summary>
    ''' Backing field for Customerid, where "0" means no customer yet; the registration path writes
    ''' the new customer id straight into this field.
    ''' </summary>
    Dim strCustomerid As String = "0"
    ''' <summary>
    ''' Must be set before the form loads, because the Load handler reads it once to decide the
    ''' button layout.
    ''' </summary>
    Public strShowLicenseImport As Boolean = False

    Public Actmoduleid As String = "" 'new ModuleId Pending
    Public ActlicGuid As String = "" 'new LicGuid pending
    Public ActLicName As String = "" 'new Company info pending
    Public ActRptBasis As String = "" 'new Rptbasis
    Public ActCode As String = "" 'new ActCode(if needed)
    ''' <summary>
    ''' Filled only at the end of a completed activation, from strCustomerid, which after
    ''' registration holds the newly created customer id.
    ''' </summary>
    Public ActCustomerid As String = "" 'given customerid(if previously registered)
    Public ActGuidType As String = "" 'Qbo or file.
    Public ActPartnerid As String = "0" 'given Partnerid

    Private strLicenseeid As String = ""
    ''' <summary>
    ''' Supplied by the constructor; ValidateActivationCode refreshes it for the code's partner and
    ''' takes the repository connection string from it, and a failed registration replaces it with a
    ''' partner-0 instance.
    ''' </summary>
    Dim lpartnersettings As PartnerSettings

    Public Sub New(passedpartnersettings As PartnerSettings)
        InitializeComponent()
        lpartnersettings = passedpartnersettings
    End Sub

    Property Customerid() As String
        Get
            Return strCustomerid
        End Get
        Set(ByVal value As String)
            ' The setter calls ToString on the incoming value, so assigning Nothing throws instead
            ' of storing an empty id.
            strCustomerid = value.ToString
        End Set
    End Property
    Property LicenseeID() As String
        Get
            Return strLicenseeid
        End Get
        Set(ByVal value As String)
            strLicenseeid = value
        End Set
    End Property
    ''' <summary>
    ''' Prepares the form: creates License, arranges the buttons and loads the current customer id
    ''' that activation starts from.
    ''' </summary>
    Private Sub frmActivation_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim strTitle = My.Application.Info.ProductName.ToString 'to get assembly attributes

        Me.CenterToScreen()
        Me.BackColor = System.Drawing.Color.White

        License = New LicenseManagement

        If strShowLicenseImport Then
            BtnImport.Visible = True
        Else
            ' With the import button hidden, Close moves into its position so no empty slot is
            ' left on the form.
            btnClose.Left = BtnImport.Left
            btnClose.Top = BtnImport.Top
        End If

        ' This starting value is what BtnActivate_Click snapshots as passedCustomerId to detect
        ' that validation produced a different customer.
        Customerid = License.GetCustomerId

        UpdateStatus("Enter an activation code to get access to new products")
    End Sub
    ''' <summary>
    ''' Runs the full activation: validate the code, reconcile customer and partner ids, handle
    ''' file-type licenses, register or save the computer license, write the license rows, then
    ''' refresh the cache. Any exit before the end leaves ActivationOK False.
    ''' </summary>
    Private Sub BtnActivate_Click(sender As Object, e As EventArgs) Handles BtnActivate.Click
        Try
            Dim strsql As String = ""
            Dim strlicCount As Integer = 0


            If Trim(txtActivationCode.Text) = "" Then
                UpdateStatus("Validation Code cannot be blank", "Red")
                Exit Sub
            End If

            writeOutToLog("User entered activation code: " & txtActivationCode.Text)

            writeOutToLog("************ USER ACTIVATION - START *************")

            Dim new_strModuleid As String = ""
            Dim new_strModuleName As String = ""
            Dim new_strLicGuid As String = ""
            Dim new_strLicname As String = ""
            Dim newGuidType As String = ""
            Dim newstrPartnerid As String = ""
            Dim newstrReportBasis As String = ""

            ' Taken before validation because passing the Customerid property ByRef writes the
            ' possibly changed value back into it when ValidateActivationCode returns.
            Dim passedCustomerId As String = Me.Customerid
            Dim CustPartnerId As String = License.getCustomersPartnerId()

            Dim DbCustomerid As String = "" 'Existing CustomerId for Activation Code (found in Database)
            Dim DBpartnerid As String = ""
            Dim SQLappend As String = ""

            Dim new_licenseCnt As Integer = 0
            Dim newstrReportBasisDB As String = ""

            Dim InsertAppendStrlic As Boolean = True 'this is just to track if we need to insert or not
            Dim InsertAppendStrModule As Boolean = True 'this is just to track if we need to insert or not

            'Note in this function , customerid can only change in ValidateActivationCode when file or is unassigned, the rest of the time 
            'any change is done on new company created by registration.

            If verifySQLConnection(License.strLicenseServerdsn) Then
                ' This branch runs when verifySQLConnection returns True; it logs the connection
                ' problem, shows the help form and stops before any lookup is made.
                writeOutToLog("**FrmActivation: No internet Connection " & Now)

                Dim [friend] As New frmHelp
                frmHelp.SetHelpfield("pcLicenseServer")
                [friend].lblFieldName.Text = "License Server Issue"
                [friend].ShowDialog()
                [friend].Dispose()
                Exit Sub
            End If

            'RESPONSE FROM API
            Dim ResponseCode As String = ValidateActivationCode(Customerid, new_strModuleid, new_strModuleName, new_strLicGuid, new_strLicname, newGuidType, newstrPartnerid, new_licenseCnt, newstrReportBasisDB)
            'customerid in memory should have changed, by reference.

            Select Case ResponseCode
                ' The Act* fields are filled as soon as the code validates, so they hold values
                ' even when a later step exits with ActivationOK still False.
                Case "ok"
                    Actmoduleid = new_strModuleid
                    ActlicGuid = new_strLicGuid
                    ActLicName = new_strLicname
                    ActRptBasis = newstrReportBasisDB
                    ActCode = txtActivationCode.Text
                    ActGuidType = newGuidType
                    ActPartnerid = newstrPartnerid
                ' ValidateActivationCode has already shown the reason, and an exception inside it
                ' returns Nothing, which also lands in the Else branch.
                Case "Fail"
                    Exit Sub
                Case Else
                    Exit Sub
            End Select

            'at this point we have a validated entry, if the activation code was unassigned,file can be un assigned too, then customerid can have changed status.

            'Get info back from Validate activation to be used pre or post registration.



            If Customerid <> "0" And passedCustomerId <> "0" Then
                ' When both ids are real but differ, the form keeps the starting customer and the
                ' other id survives only in the Notes text.
                If passedCustomerId <> Customerid Then 'We have changed Customerid so need to do special things
                    Dim newCustomerId As String = ""
                    newCustomerId = Me.Customerid
                    Me.Customerid = passedCustomerId
                    DbCustomerid = newCustomerId

                    strsql = "Select companyname from tblCustomers where customerid = " & DbCustomerid

                    Dim dtGet As DataTable
                    Dim dbCompanyname As String = ""
                    Dim rowCnt As Integer = 0

                    dtGet = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)
                    ' A name is taken only when exactly one row comes back; with none or several
                    ' it stays empty.
                    Select Case dtGet.Rows.Count
                        Case 1
                            dbCompanyname = dtGet.Rows(0)("companyname").ToString
                    End Select

                    ' For customer 42 named Acme this yields ", Notes=  'Activation Code
                    ' Originally Assigned to customerId: 42 - Acme'", which is handed to
                    ' updateActivationCode.
                    SQLappend = ", Notes=  'Activation Code Originally Assigned to customerId: " & DbCustomerid & " - " & ic(dbCompanyname) & "'"

                End If
            End If

            ' When the customer already belongs to a partner other than the code's partner, the
            ' customer's partner is kept and the code's partner is only noted.
            If CustPartnerId <> newstrPartnerid And CustPartnerId <> "0" Then
                DBpartnerid = newstrPartnerid
                newstrPartnerid = CustPartnerId

                Dim newAddition As String = "Activation Code Originally Assigned to partnerId: " & DBpartnerid & "'"
                ' With no earlier note the fragment opens the quoted Notes value itself; otherwise
                ' the partner text is added onto the existing fragment.
                If SQLappend = "" Then
                    SQLappend = ", Notes= '" & newAddition
                Else
                    SQLappend = SQLappend & " and to Partnerid : " & DBpartnerid & "'"
                End If
            End If

            ' Only GuidType "F" gets special handling here; every other type keeps both insert
            ' flags True.
            Select Case newGuidType
                Case "F"
                    ' A file that already has a license on an existing install counts as
                    ' activated, and nothing is written.
                    If new_licenseCnt <> 0 And isExistingInstall Then
                        ActivationOK = True
                        UpdateStatus("File is already Licensed for: " & new_strModuleName & " - activation Code not required")
                        Exit Sub
                    End If

                    ' With no customer yet, customers already holding this license GUID under the
                    ' code's partner are offered for selection, and the existing license row is
                    ' then not updated again.
                    If Customerid = "0" Then
                        strsql = "Select c.customerid, c.companyname, c.assignedbypartnerid from tblCustomerLicenses cl inner join tblcustomers c on c.customerid = cl.customerid where cl.licenseguid = '" & ic(new_strLicGuid) & "' and c.assignedbypartnerid = " & newstrPartnerid

                        Dim dtCust As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)

                        If dtCust.Rows.Count > 0 Then
                            Dim frmCompany As New frmCompanySelect(dtCust)

                            frmCompany.ShowDialog()

                            Customerid = frmCompany.SelCustomerid
                            InsertAppendStrlic = False

                            frmCompany.Dispose()

                        End If

                    Else
                        ' For a known customer, any existing holder of the license GUID means the
                        ' license update is skipped.
                        strsql = "Select c.customerid, c.companyname from tblCustomerLicenses cl inner join tblcustomers c on c.customerid = cl.customerid where cl.licenseguid = '" & ic(new_strLicGuid) & "'"

                        Dim dtCust As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, strsql)

                        If dtCust.Rows.Count > 0 Then
                            InsertAppendStrlic = False
                        End If
                    End If

                    ' The module row is inserted only when validation counted zero matching
                    ' licenses for this GUID, module and type.
                    If new_licenseCnt = 0 Then
                        InsertAppendStrModule = True
                    Else
                        InsertAppendStrModule = False
                    End If
            End Select

            'register here
            If Customerid = "0" Or Customerid = "" Then
                ' Registration receives the machine GUID, the license GUID and name, and the typed
                ' code, so it can create the customer that the code will be assigned to.
                Dim [friend] As New frmRegistration(strCustomerid, newstrPartnerid, License.MachineGUID, ic(new_strLicGuid), ic(new_strLicname), txtActivationCode.Text, False)

                ' This form closes before the registration dialog opens, and the handler keeps
                ' running after Close.
                Me.Close()
                [friend].ShowDialog()

                ' A zero id from registration means it failed: partner settings fall back to
                ' partner 0, an error is shown, and nothing is recorded.
                If [friend].nextCustID = 0 Then 'reverse assigment of activation code
                    lpartnersettings = New PartnerSettings(License.strLicenseServerdsn, 0)
                    Dim newfriend As New ErrorMessage
                    newfriend.imgErrortype.Image = My.Resources.imgError
                    newfriend.lblHeader.Text = "Unable "
                    newfriend.txtErrorMessage.Text = "Sorry we are unable to register you at this time"
                    newfriend.ShowDialog()
                    newfriend.Dispose()
                    [friend].Dispose()
                    Exit Sub
                End If
                ' Writing the backing field also changes what the Customerid property returns, so
                ' the writes below use the new customer.
                strCustomerid = [friend].nextCustID
                [friend].Dispose()
            Else
                ' Module "17" skips the computer license here and all of the license writes below,
                ' since its GUID is only "Pending".
                If new_strModuleid <> "17" Then
                    If License.saveComputerLicense(Customerid, newstrPartnerid) = False Then Exit Sub
                End If
            End If

            If new_strModuleid <> "17" Then
                If InsertAppendStrlic Then
                    ' Each writer must return True; any other result stops the flow before the
                    ' beta flag, the cache refresh and ActivationOK.
                    If License.updateActivationCode(new_strLicGuid, Customerid, txtActivationCode.Text, SQLappend) <> True Then Exit Sub
                End If

                If InsertAppendStrModule Then
                    If License.saveModuleLicense(new_strLicGuid, new_strLicname, new_strModuleid, newGuidType, Customerid, newstrPartnerid) <> True Then Exit Sub
                End If

                ' Uses the customer id that License reports at this point, not the form's
                ' Customerid.
                ExecuteNonQuerySql_inMSSQL("Update tblCustomers set Betaonly = 0 where CustomerId = " & License.GetCustomerId, License.strLicenseServerdsn, True)
            End If

            ' Reloads the license cache so the rows just written take effect without restarting.
            License.RefreshLicenseCache(isInternetValid, License.MachineGUID)

            ActCustomerid = strCustomerid
            ActivationOK = True
            writeOutToLog("************ USER ACTIVATION - COMPLETED *************")
            UpdateStatus("Activation Successfull!")
            Me.Close()

        Catch ex As Exception
            ' Errors are only logged, so the form stays open and ActivationOK keeps its earlier
            ' value.
            writeOutToLog(ex, True, "Error while Running : frmWelcome BtnActivate_Click")
        End Try
    End Sub
    ''' <summary>
    ''' Looks the code up, rejects it unless there is exactly one unused match, and gets the license
    ''' GUID and name for the code's module. Returns "ok" or "Fail", or Nothing after an exception.
    ''' Customerid is replaced only when the caller passed "0".
    ''' </summary>
    Function ValidateActivationCode(ByRef Customerid As String, ByRef strModuleId As String, ByRef strModuleName As String, ByRef strlicGuid As String, ByRef strLicName As String, ByRef strGuidType As String, ByRef strPartnerid As String, ByRef strlicenseCnt As Integer, ByRef strReportBasis As String) As String
        Dim ActivationDate As String = ""
        Dim strCategory As String = ""
        Try
            ' The typed code is trimmed and compared against ActivationCode converted to text,
            ' joined with module details such as category and QBRequired.
            Dim strsql As String = "Select pl.*,mn.Category,mn.LicensebyFile, mn.modulename , QBRequired from " & _
                "tblPartnerLicenses pl inner join tblModuleNames mn on mn.ModuleID = pl.ModuleID" & _
                " where convert(nvarchar(36), ActivationCode) = '" & ic(Trim(txtActivationCode.Text)) & "'"

            Dim dt As DataTable = License.getDtUsageData(strsql, "")

            ' Zero matches and duplicate matches are both reported as an invalid code.
            Select Case dt.Rows.Count
                Case 1
                    Dim strByFile As Boolean

                    For Each row In dt.Rows
                        Dim rowCustomerid As String = row("Customerid").ToString
                        ' Any non-empty ActivationDate marks the code as already used, which is
                        ' checked right after the loop.
                        ActivationDate = row("ActivationDate").ToString
                        strGuidType = row("GuidType").ToString
                        strModuleId = row("ModuleID").ToString
                        strModuleName = row("ModuleName").ToString
                        strCategory = row("Category").ToString
                        strPartnerid = row("PartnerId").ToString
                        strByFile = row("LicenseByFile")
                        Dim strReqCompany As Boolean = row("QBRequired").ToString

                        If Customerid = "0" Then
                            Customerid = row("CustomerId").ToString
                        End If

                        writeOutToLog("Info found from Activation Code:")
                        writeOutToLog("CustomerId " & Customerid.ToString)
                        writeOutToLog("ActivationDate " & ActivationDate)
                        writeOutToLog("GuidType " & strGuidType)
                        writeOutToLog("ModuleId " & strModuleId)
                        writeOutToLog("Category " & strCategory)
                        writeOutToLog("PartnerId " & strPartnerid)
                        writeOutToLog("LicenseByFile " & strByFile)
                    Next

                Case Else
                    UpdateStatus("Invalid Validation Code entered", "Red")
                    Return "Fail"

            End Select

            If ActivationDate <> "" Then
                UpdateStatus("Activation Code has already been assigned", "Red")
                Return "Fail"
            End If

            ' Partner properties are refreshed for the code's partner before the module forms
            ' below use its repository connection string.
            lpartnersettings.RefreshPartnerproperties(CInt(strPartnerid), True)
            'now at this point we have validated that code is on db and no date.

            Select Case strModuleId
                Case "2" 'QB
                    ' This form is created but never shown; its labels are read directly for the
                    ' company file GUID and name.
                    Dim frm As New frmPeerComparison(True, lpartnersettings, "", "")

                    frm.Hide()

                    strlicGuid = frm.lblQBGuid.Text
                    strLicName = frm.lblQBFileName.Text
                    ' The global GUID is set before isok is checked, so it keeps the value even
                    ' when this module fails.
                    GlobalVars.strGuidForCompanyFile = strlicGuid

                    If frm.isok = False Then
                        frm.Dispose()
                        Return "Fail"
                    Else
                        frm.Dispose()
                    End If
                Case "15"
                    Dim fOnline As New frmQBOActivate(lpartnersettings.glxRepositoryConnectionString)

                    fOnline.ShowDialog()

                    ' No company read (a cancelled sign-in) leaves them Nothing: that is "none" too.
                    strlicGuid = If(fOnline.QBOCompanyGUID, "none")
                    strLicName = If(fOnline.QBOCompanyName, "none")
                    fOnline.Dispose()

                    ' A cancelled sign-in fails without a status message.
                    If strlicGuid = "none" Then
                        Return "Fail"
                    End If

                Case "16"
                    Dim fOnline As New frmUploadRegistration(lpartnersettings.glxRepositoryConnectionString)

                    fOnline.ShowDialog()
                    If fOnline.isvalidCompany = False Then
                        UpdateStatus("It seems we are unable to register this option at this time", "Red")
                        fOnline.Dispose()
                        Return "Fail"
                    End If
                    ' Gets a fresh GUID from the server with newid(); a new company row of type
                    ' 'U' is then created in the repository under that GUID.
                    Dim dtGet As DataTable = License.getDtUsageData("Select newid() as guid", "")

                    Select Case dtGet.Rows.Count
                        Case 1
                            strlicGuid = dtGet.Rows(0)("Guid").ToString
                            strLicName = fOnline.txtCompanyName.Text
                            strReportBasis = fOnline.cboRptBasis.Text
                            fOnline.Dispose()
                            strsql = "Insert into company([ActiveFileGUID],[CompanyName],[ReportBasis],[GUIDType]) values('" & strlicGuid & _
                                "','" & ic(strLicName) & "','" & ic(strReportBasis) & "','U')"

                            ExecuteNonQuerySql_inMSSQL(strsql, lpartnersettings.glxRepositoryConnectionString, True)

                        Case Else

                            UpdateStatus("It seems we are unable to register this option at this time", "Red")
                            fOnline.Dispose()
                            Return "Fail"
                    End Select


                ' Binds the license to this machine, named by its host name.
                Case "0"
                    strlicGuid = License.MachineGUID()
                    strLicName = Net.Dns.GetHostName()

                Case "17"
                    ' The placeholder "Pending" is used as the GUID in the license count query
                    ' below.
                    strlicGuid = "Pending"

                Case "22"
                    Dim fOnline As New frmSageLogin("new")
                    fOnline.ShowDialog()
                    If fOnline.isvalidCompany = False Then
                        UpdateStatus("It seems we are unable to register this option at this time", "Red")
                        fOnline.Dispose()
                        Return "Fail"
                    End If

                    strlicGuid = fOnline.strCompanyGuid
                    strLicName = fOnline.strCompanyName
                    ' The report basis is stored as "?" and the company row uses type 'P'.
                    strReportBasis = "?"

                    fOnline.Dispose()

                    strsql = "Insert into company([ActiveFileGUID],[CompanyName],[ReportBasis],[GUIDType]) values('" & ic(strlicGuid) & _
                        "','" & ic(strLicName) & "','" & strReportBasis & "','P')"

                    ExecuteNonQuerySql_inMSSQL(strsql, lpartnersettings.glxRepositoryConnectionString, True)

                Case "C"
                    ' Only the GUID is set here, so the license name stays as the caller passed
                    ' it.
                    strlicGuid = License.MachineGUID()

                Case Else
                    UpdateStatus("Unable to register: Activation Code is for a Module that is not valid in ElveNix.", "Red")
                    Return "Fail"
            End Select


            ' Counts existing licenses matching this GUID, module and GUID type; the caller reuses
            ' the count.
            strsql = "Select count(*) As cnt from tblCustomerLicenses " & _
                "where licenseGuid = '" & ic(strlicGuid) & "' and moduleid = '" & ic(strModuleId) & "' and guidtype = '" & ic(strGuidType) & "'"

            Dim dtCust As DataTable = License.getDtUsageData(strsql, "")

            For Each row In dtCust.Rows
                strlicenseCnt = row("cnt").ToString
            Next
            ' GuidType "F" goes on with existing licenses because the caller decides what to do
            ' from the count, while every other type fails.
            If strlicenseCnt <> 0 Then
                Select Case strGuidType
                    Case "F"
                    Case Else
                        UpdateStatus("There is already a license for the module : " & strModuleName, "Red")
                        Return "Fail"
                End Select
            End If
            Return "ok"
        Catch ex As Exception
            writeOutToLog(ex, True, "Error while Running : ValidateActivationCode")


        End Try
    End Function

    ''' <summary>
    ''' Shows the message in black, or in the colour that getColor returns for the given name, and
    ''' stamps the current time next to it.
    ''' </summary>
    Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")
        If strcolor = "" Then
            Me.Statusbar.ForeColor = Color.Black
        Else
            Me.Statusbar.ForeColor = getColor(strcolor)
        End If

        Me.Statusbar.Text = strNewStatus
        Me.LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Closes without activating: ActivationOK is left unchanged and "trial" is written into
        ' wherenext first.
        wherenext.Text = "trial"
        Me.Close()
    End Sub

    ''' <summary>
    ''' Imports a license through frmLicenseReg instead of a code; on success it adopts the imported
    ''' customer and GUID, then either restarts the application or just closes.
    ''' </summary>
    Private Sub BtnImport_Click(sender As Object, e As EventArgs) Handles BtnImport.Click
        Dim [friend] As New frmLicenseReg
        [friend].ShowDialog()
        If [friend].LicenseOK Then
            Me.Customerid = [friend].licenseCustomerid
            ActivationOK = [friend].LicenseOK
            License.RefreshLicenseCache(isInternetValid, [friend].strGuid)
            If restartMe = True Then
                ' Pending messages are pumped, a restart is requested, and the thread and the
                ' process are ended so this instance does not keep running beside the new one.
                Application.DoEvents()
                Application.Restart()
                Application.ExitThread()
                Environment.Exit(0)
            Else
                Me.Close()
            End If
        End If
        ' The import dialog is disposed whether or not the import succeeded.
        [friend].Dispose()
    End Sub
End Class
