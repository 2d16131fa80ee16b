''' <summary>
''' Asks the user for a writable temp directory and saves it through UpdateSysParms under the
''' TempDirectory key. The constructor flag sets the mode. When it is true, the exit button shows,
''' and both the close button and the Closing handler refuse to go on until a folder is chosen. When
''' it is false, the exit button is hidden and closing is not held back. SelectedFolder is public so
''' callers can read the choice, and it becomes "Exit" when the user quits the application.
''' </summary>
Public Class frmTempDirectory
    Dim _showexit As Boolean
    Public SelectedFolder As String = ""

    Public Sub New(Optional strShowExit As Boolean = True)
        MyBase.New()
        InitializeComponent()
        _showexit = strShowExit
    End Sub

    Private Sub form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToParent()
        Me.BackColor = Color.White
        Me.BringToFront()

        'Close the splash screen 
        If IsFormOpen(frmSplash) Then
            ' The splash form is closed through this form's Invoke, so the Close call runs on this
            ' form's UI thread.
            Me.Invoke(New MethodInvoker(AddressOf frmSplash.Close))
        End If

        If _showexit = False Then
            btnExit.Visible = False
        End If

        UpdateStatus("Select a directory location where we can write to during this session", "")
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        FolderBrowserDialog1.ShowDialog()
        lblSelectedDirectory.Text = FolderBrowserDialog1.SelectedPath
        ' SelectedFolder copies the label text, so the close checks and callers see the same path
        ' that is shown.
        SelectedFolder = lblSelectedDirectory.Text.ToString
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        If _showexit Then
            If SelectedFolder = "" Then
                UpdateStatus("A Temp Directory must be selected in order to continue.", "Red")
                Return
            Else
                UpdateSysParms(getActiveGuid, "TempDirectory", lblSelectedDirectory.Text, "")
            End If
        Else
            ' When the exit button is hidden, the label text is saved without checking whether a
            ' folder was chosen, so it may be empty.
            UpdateSysParms(getActiveGuid, "TempDirectory", lblSelectedDirectory.Text, "")
        End If
        Me.Close()

    End Sub

    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If

        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub frmTempDirectory_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If _showexit Then
            If SelectedFolder = "" Then
                UpdateStatus("A Temp Directory must be selected in order to continue.", "Red")
                ' Cancelling keeps the form open, so in exit mode the window's close box can't
                ' skip the folder requirement.
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Dim iResponse As Integer = MsgBox("This will close down the application - Is this what you want to do? ", vbQuestion + vbYesNo + vbDefaultButton2, Application.ProductName)

        If iResponse = vbYes Then
            SelectedFolder = "Exit"
            Application.ExitThread()
            Environment.Exit(0)
        End If

    End Sub
End Class
