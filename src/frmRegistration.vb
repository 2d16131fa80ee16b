''' <summary>
''' Registers this computer's machine GUID against a customer through LicenseManagement, collecting
''' contact name, email and company name on screen. The constructor stores the identifiers, Load
''' copies them into labels, and the Register button validates the input, rejects an
''' already-registered GUID and then adds the user. On success it stores the returned ID in
''' nextCustID, sets gRegOK and closes. The license link opens frmLicenseReg instead and sets qLicOK
''' when that form reports success. Callers read these public fields after this form closes.
''' </summary>
Public Class frmRegistration
    Public License As LicenseManagement
    ''' <summary>
    ''' gRegOK and qLicOK become True only on their own success paths, so both stay False if the
    ''' user closes the form any other way.
    ''' </summary>
    Public gRegOK As Boolean = False
    Public qLicOK As Boolean = False
    ''' <summary>
    ''' Filled only on successful registration, with the value addNewUser returned.
    ''' </summary>
    Public nextCustID As Integer = 0
    Dim mGuid As String = ""
    Dim aCode As String = ""
    Dim fGuid As String = ""
    Dim fCompName As String = ""
    Dim aPartnerId As String = ""
    Dim mCustId As String = ""
    Dim bisTrial As Boolean = False

    Public Sub New(ByVal pCustid As String, ByVal pPartnerId As String, ByVal pmachineGuid As String, Optional pFileGUID As String = "", Optional pFileCompName As String = "", Optional pActivationCode As String = "", Optional pisTrial As Boolean = False)
        ' This call is required by the designer.
        InitializeComponent()
        mCustId = pCustid
        mGuid = pmachineGuid
        aCode = pActivationCode
        fGuid = pFileGUID
        fCompName = pFileCompName
        aPartnerId = pPartnerId
        bisTrial = pisTrial
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub frmRegistration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White
        writeOutToLog("************ USER ACTIVATION - REGISTRATION START *************")
        UpdateStatus("Please register your company.")

        lblMachineGUID.Text = mGuid
        lblActivationCode.Text = aCode
        lblFileGUID.Text = fGuid
        lblFileName.Text = fCompName
        ' The activation code labels are made visible only when a non-empty code was passed to the
        ' constructor.
        If aCode <> "" Then
            lblActCode.Visible = True
            lblActivationCode.Visible = True
        End If

        txtContactName.Focus()

    End Sub


    Sub UpdateStatus(ByVal strNewStatus As String, Optional strcolor As String = "")
        ' An empty colour name resets the text to black, so an earlier red error doesn't carry
        ' over to a normal message.
        If strcolor = "" Then
            statusbar.ForeColor = Color.Black
        Else
            statusbar.ForeColor = getColor(strcolor)
        End If

        statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub BtnRegister_Click(sender As Object, e As EventArgs) Handles BtnRegister.Click
        'Perform Validation of screen
        If Trim(txtContactName.Text) = "" Then
            UpdateStatus("Contact Name is required")
            Exit Sub
        End If
        If Trim(txtContactEmail.Text) = "" Then
            UpdateStatus("Contact Email is required")
            Exit Sub
        End If
        If InStr(txtContactEmail.Text, "@") = 0 Or InStr(txtContactEmail.Text, ".") = 0 Then
            UpdateStatus("Invalid Email is entered")
            Exit Sub
        End If
        If Trim(txtCompanyName.Text) = "" Then
            UpdateStatus("Company Name cannot be blank")
            Exit Sub
        End If

        Dim result As Integer
        Dim msg As String

        Try
            'Check if machineID exists already
            License = New LicenseManagement()
            ' The GUID is read from the label that Load filled, and any non-zero result counts as
            ' already registered.
            result = License.verifyCustomerGUID(ic(lblMachineGUID.Text))
            If result <> 0 Then
                UpdateStatus("Computer GUID has previously been registered. Update your machine ID rather than re-register", "Red")
                Exit Sub
            End If
            writeOutToLog("Running License.addNewUser...")

            result = License.addNewUser(mCustId, ic(lblMachineGUID.Text), ic(txtContactName.Text), ic(txtContactEmail.Text), ic(txtCompanyName.Text), aPartnerId, bisTrial)
            ' Only -1, -2 and -3 are treated as failures. Any other value is taken as the new
            ' customer ID, so a return of 42 sets nextCustID to 42.
            If result = -1 Then
                UpdateStatus("Computer GUID already exists. Contact Support", "Red")
                Exit Sub
            ElseIf result = -2 Then
                UpdateStatus("Issue Registrating your Computer ID. Contact Support", "Red")
                Exit Sub
            ElseIf result = -3 Then
                UpdateStatus("ID Entererd not Found", "Red")
                Exit Sub
            End If
            'If all went well, set result as nextCustID for the caller to use
            writeOutToLog("************ USER ACTIVATION - REGISTRATION END *************")
            nextCustID = result
            gRegOK = True
            ' Closing here hands control back to the caller, which reads gRegOK and nextCustID
            ' from this object before it disposes it.
            Close()

        Catch ex As Exception
            ' After an exception the form stays open and gRegOK stays False, so the user can
            ' retry.
            writeOutToLog(ex, True, "Error in FrmRegistration: " & msg)
        End Try

    End Sub

    Private Sub linkLicense_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLicense.LinkClicked
        'Opens Form to activate a new License
        Dim frm = New frmLicenseReg
        ' ShowDialog blocks until the license form closes, and LicenseOK is read before the form
        ' is disposed.
        frm.ShowDialog()
        If frm.LicenseOK Then
            qLicOK = True
            Me.Close()
        End If
        frm.Dispose()

    End Sub
End Class
