''' <summary>
''' Logs in to a Sage 50 company through its ODBC data source. New("new") accepts any company and
''' hands back its GUID and name for registration; New(guid) accepts only the company with that
''' GUID. After the dialog closes isvalidCompany says whether strConn can be used.
''' </summary>
Public Class frmSageLogin
    Public isvalidCompany As Boolean = False
    Public strConn As String = ""
    Public strCompanyGuid As String = ""
    Public strCompanyName As String = ""
    Private mstrExpectedGuid As String

    Public Sub New(ByVal strGuid As String)
        ' This call is required by the designer.
        InitializeComponent()
        mstrExpectedGuid = strGuid
    End Sub

    Private Sub frmSageLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White
    End Sub

    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        isvalidCompany = False
        Dim strTryConn As String = "DSN=" & Trim(txtDSN.Text) & ";UID=" & Trim(txtUser.Text) & ";PWD=" & txtPassword.Text & ";"
        Try
            Dim dtCompany As DataTable = getDatabaseRecords("Select CompanyName, CompanyGUID from Company", strTryConn, "Sage")
            If dtCompany.Rows.Count <> 1 Then
                lblStatus.Text = "The data source does not hold one Sage 50 company."
                Exit Sub
            End If
            If mstrExpectedGuid <> "new" And UCase(dtCompany.Rows(0)("CompanyGUID").ToString) <> UCase(mstrExpectedGuid) Then
                lblStatus.Text = "This Sage 50 company is not the company selected."
                Exit Sub
            End If
            strCompanyGuid = dtCompany.Rows(0)("CompanyGUID").ToString
            strCompanyName = dtCompany.Rows(0)("CompanyName").ToString
            strConn = strTryConn
            isvalidCompany = True
            Me.Close()
        Catch ex As Exception
            writeOutToLog(ex, False, "Sage 50 login failed for data source " & txtDSN.Text)
            lblStatus.Text = "Unable to log in to Sage 50: " & ex.Message
        End Try
    End Sub
End Class
