''' <summary>
''' Splash screen the application framework shows while the main window loads; it shows the
''' product name and version.
''' </summary>
Public Class frmSplash

    Private Sub frmSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With no product name in the assembly, the assembly name is shown instead.
        If My.Application.Info.ProductName <> "" Then
            lblProductName.Text = My.Application.Info.ProductName
        Else
            lblProductName.Text = My.Application.Info.AssemblyName
        End If
        lblVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)

    End Sub
End Class
