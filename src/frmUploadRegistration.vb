''' <summary>
''' Modal dialog that asks for a new company name and accepts it only if the company table reached
''' through the partner DSN passed to the constructor has no single match. A successful save sets
''' isvalidCompany and closes the form, so the caller reads that field after the dialog returns.
''' UpdateStatus shows validation messages and the time in the status bar.
''' </summary>
Public Class frmUploadRegistration
    ''' <summary>
    ''' Stays False when the form is closed any way other than a successful save.
    ''' </summary>
    Public isvalidCompany As Boolean = False
    Dim _strPartnerDsn As String = ""
    Public Sub New(Optional strPartnerDSN As String = "")

        ' This call is required by the designer.
        InitializeComponent()
        _strPartnerDsn = strPartnerDSN
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmUploadRegistration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White
        Me.cboRptBasis.SelectedIndex = 0
        ' The first report basis is preselected, and the list style stops typed values.
        cboRptBasis.DropDownStyle = ComboBoxStyle.DropDownList
        UpdateStatus("")
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If txtCompanyName.Text = "" Then
            UpdateStatus("Company Name is required", "Red")
            Exit Sub
        End If
        Try
            Dim strsqlcompany As String = "Select count(*) as cnt from company where companyname = '" & ic(txtCompanyName.Text) & "'"
            ' Only a count of exactly 1 blocks the save. If the lookup fails, the error is logged
            ' and the name is still accepted below.
            If getDatabaseRecordsSQL(_strPartnerDsn, strsqlcompany).Rows(0).Item("cnt") = 1 Then
                UpdateStatus("Company Name already exists", "Red")
                Exit Sub
            End If
        Catch ex As Exception
            writeOutToLog("Error Trying to lookup companyName " & txtCompanyName.Text, True)
        End Try
        Me.isvalidCompany = True

        Me.Close()
    End Sub

    ''' <summary>
    ''' An empty colour resets the text to black; otherwise the name, such as "Red", is resolved
    ''' through getColor.
    ''' </summary>
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")

        If strcolor = "" Then
            Me.Statusbar.ForeColor = Color.Black
        Else
            Me.Statusbar.ForeColor = getColor(strcolor)
        End If
        Me.Statusbar.Text = strNewStatus
        Me.LastTime.Text = Now.ToShortTimeString
    End Sub
End Class
