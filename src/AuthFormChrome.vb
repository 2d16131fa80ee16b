' Stand-in for the sign-in window. The real one hosts a web browser on the QuickBooks Online sign-in
' page and reads the authorization code and realm id from the redirect. This plain form shows the
' sign-in address and the company of the Intuit.Ipp stand-in's company file: Connect signs in to that
' company, Cancel (or closing the window) leaves RealmId and Code empty.
Public Class AuthFormChrome
    Public RealmId As String = ""
    Public Code As String = ""

    Public Sub Initialize(authorizeUri As String, redirectUrl As String)
        txtAuthorizeUri.Text = authorizeUri
        lblRedirect.Text = redirectUrl
        Try
            lblCompany.Text = Intuit.Ipp.Core.CompanyFile.CompanyName
        Catch ex As Exception
            writeOutToLog(ex)
            lblCompany.Text = "No QuickBooks Online company found"
            btnConnect.Enabled = False
        End Try
    End Sub

    Private Sub AuthFormChrome_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToParent()
        Me.BackColor = Color.White
    End Sub

    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click
        Try
            RealmId = Intuit.Ipp.Core.CompanyFile.RealmId
            Code = Guid.NewGuid().ToString("N")
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        RealmId = ""
        Code = ""
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
