''' <summary>
''' Shows the release notes (tblReleaseNotes on the licence server) of one version. With cboVersion
''' hidden, the version is the one the caller put in lblVersion. Ticking chkShow records the
''' version in PC.dat's ReleaseNotes sys-parm, so the start-up does not show it again.
''' </summary>
Public Class frmReleaseNote
    Private lPartnerSettings As PartnerSettings

    Public Sub New(ByVal pPartnerSettings As PartnerSettings)
        ' This call is required by the designer.
        InitializeComponent()
        lPartnerSettings = pPartnerSettings
    End Sub

    Private Sub frmReleaseNote_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White
        If lPartnerSettings IsNot Nothing AndAlso lPartnerSettings.NametoShow <> "" Then Me.Text = lPartnerSettings.NametoShow & " - Release Notes"
        If cboVersion.Visible Then
            Try
                Dim dtVersions As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, "Select distinct version from tblreleaseNotes where product = 'ElveNix' order by version desc")
                cboVersion.Items.Clear()
                For Each drVersion As DataRow In dtVersions.Rows
                    cboVersion.Items.Add(drVersion("version").ToString)
                Next
                If cboVersion.Items.Count > 0 Then cboVersion.SelectedIndex = 0
            Catch ex As Exception
                writeOutToLog(ex, False, "Error while creating Release Notes Version list")
            End Try
        End If
        initform()
    End Sub

    Private Sub cboVersion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboVersion.SelectedIndexChanged
        initform()
    End Sub

    Private Function getVersion() As String
        If cboVersion.Visible Then Return cboVersion.Text
        Return lblVersion.Text
    End Function

    ''' <summary>
    ''' Lists the notes of the chosen version in list order, leaving out those marked DontShowUser.
    ''' </summary>
    Public Sub initform()
        Try
            Dim dtNotes As DataTable = getParameterizedRecordsSQL(License.strLicenseServerdsn,
                "Select note from tblreleaseNotes where product = 'ElveNix' and version = @version and (DontShowUser is null or DontShowUser = 0) order by listorder",
                New List(Of SqlClient.SqlParameter) From {New SqlClient.SqlParameter("@version", getVersion())})
            Dim strNotes As New System.Text.StringBuilder
            For Each drNote As DataRow In dtNotes.Rows
                strNotes.AppendLine("- " & drNote("note").ToString)
            Next
            txtNotes.Text = strNotes.ToString
        Catch ex As Exception
            writeOutToLog(ex, False, "Error while loading Release Notes")
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        If chkShow.Visible And chkShow.Checked Then
            UpdateSysParms("MACHINE", "ReleaseNotes", getVersion(), "Release notes seen")
        End If
        Me.Close()
    End Sub
End Class
