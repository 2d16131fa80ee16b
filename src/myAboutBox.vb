Imports ObraLio.modStandardFunctions
Public NotInheritable Class myAboutBox
    ' Keep a "locale" copy of the application information
    Private lApplicationTitle As String
    ''' <summary>
    ''' The description field takes the assembly description unless LoadOEMSettings replaces it.
    ''' </summary>
    Private lApplicationDescription As String = My.Application.Info.Description

    Private Sub myAboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An empty title means LoadOEMSettings was not called. In that case the assembly title is
        ' used, falling back to the product name.
        If lApplicationTitle = "" Then
            If My.Application.Info.Title <> "" Then
                lApplicationTitle = My.Application.Info.Title
            Else
                lApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(Application.ProductName.ToString)
            End If
        End If

        setFormValues()

    End Sub

    ''' <summary>
    ''' If this is called before the form loads, the non-empty title it sets is kept by the Load
    ''' handler.
    ''' </summary>
    Public Sub LoadOEMSettings(ByVal ApplicationTitle As String, ByVal ApplicationDescription As String, ByVal logoname As String)

        lApplicationTitle = ApplicationTitle
        lApplicationDescription = ApplicationDescription
        Me.Label1.Text = ApplicationDescription

        ' The logo is replaced only when the named file exists in the images folder under the
        ' current path; otherwise the designer image stays.
        If My.Computer.FileSystem.FileExists(getCurrentPath() & "\images\" & logoname) = True Then
            Me.picLogo.Image = System.Drawing.Image.FromFile(getCurrentPath() & "\images\" & logoname)
        End If

        setFormValues()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picLogo.Click

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PictureBox1.Click
        System.Diagnostics.Process.Start("https://www.softwarepublisher.example/home.html")
    End Sub


    Public Sub setFormValues()
        '1. About form Text
        Me.Text = String.Format("About {0}", lApplicationTitle)
        ' Initialize all of the text displayed on the About Box.

        Me.LabelProductName.Text = lApplicationTitle
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Build.ToString & "." & My.Application.Info.Version.Revision.ToString)
        Me.LblCopyright.Text = My.Application.Info.Copyright

        Me.TextBoxDescription.Text = lApplicationDescription
        Me.CenterToScreen()
        Me.BackColor = Color.White
    End Sub

End Class
