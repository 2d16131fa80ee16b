' Contact form that takes a subject from a fixed list and a typed message, uploads the error logs,
' then sends the message as an Outlook mail item. The constructor keeps the partner settings for
' the log upload, and Load fills the subject list and sets placeholder text. The Send handler then
' validates, uploads, builds and sends the mail, and UpdateStatus reports each outcome on the
' status bar. The public strSubj lets a caller replace the subject before Send.
#Region "Imports"
Imports VB = Microsoft.VisualBasic
#End Region

Public Class frmEmail

#Region "Variables"
    Public strSubj As String = "" 'Used to mask the subject as a hyperlinlk.  will put something in there.
    Private lPartnerSettings As PartnerSettings

#End Region

#Region "Form/Seup Actions"
    Public Sub New(passedpartnersettings As PartnerSettings)


        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        lPartnerSettings = passedpartnersettings

    End Sub

    Private Sub frmEmail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strproj = My.Application.Info.ProductName.ToString
        Me.CenterToScreen()
        Me.BackColor = Color.White
        ' DropDownList blocks typed entries, so the subject can only be one of the rows added in
        ' buildSubjects.
        cboSubj.DropDownStyle = ComboBoxStyle.DropDownList
        buildSubjects()
        ' btnSend_Click compares against this exact string to detect an untouched box, so change
        ' both together.
        txtMessage.Text = "Enter your message here..."
        UpdateStatus("Contact us here....")
    End Sub

    Private Sub buildSubjects()

        Dim dt As New DataTable
        dt.Columns.Add("Text", GetType(String))

        dt.Rows.Add("Support Issue")

        dt.Rows.Add("General Question")

        dt.Rows.Add("Sales Question")

        ' The one-column table is bound with DisplayMember "Text", so cboSubj.Text returns the row
        ' string; index 0 preselects "Support Issue", so a subject is selected before Send.
        cboSubj.DataSource = dt
        cboSubj.DisplayMember = "Text"
        cboSubj.SelectedIndex = 0

    End Sub
#End Region

#Region "Send"
    Sub btnSend_Click(sender As System.Object, e As System.EventArgs) Handles btnSend.Click

        Try
            ' An empty box or the placeholder text set on load is rejected. Logs are
            ' uploaded before any email, and a nonzero result stops the send.
            If txtMessage.Text.Length = 0 OrElse txtMessage.Text = "Enter your message here..." Then
                UpdateStatus("A Message is required", "Red")
                Exit Sub
            ElseIf sendErrorFilesToServer(lPartnerSettings, "Logs sent from email form:" & cboSubj.Text.ToString) <> 0 Then
                UpdateStatus("unable to send logs", "Red")
                Exit Sub
            Else


                ' The wait cursor is reset after the send and in the Catch; both early exits
                ' return before it is set.
                Me.Cursor = Cursors.WaitCursor


                Dim dtTable = getDatabaseRecords("Select parmvalue from tblsysparms where parmname = 'MACHINEGUID'", My.Settings.dsInformationWarehouse)
                If dtTable.Rows.Count = 1 Then
                    Dim strMachineGuid As String = dtTable.Rows(0)("parmvalue")
                Else : writeOutToLog("Unable to retrieve MachineGuid")
                End If

                Dim strTo As String = "support@helpdesk.example"

                Dim oEmail As Microsoft.Office.Interop.Outlook.MailItem
                Dim oApp As New Microsoft.Office.Interop.Outlook.Application
                ' A COM failure here or in Send goes to the Catch, where it is only logged and no
                ' status message is shown.
                oEmail = oApp.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)


                'Build the email
                oEmail.To = strTo

                ' A subject set by the caller wins; otherwise the combo text is used for
                ' this send only.
                Dim strSendSubj As String = strSubj
                If strSendSubj = "" Then
                    strSendSubj = cboSubj.Text
                End If

                oEmail.Subject = strSendSubj

                oEmail.HTMLBody = txtMessage.Text + vbCrLf
                Dim intTextlength As Integer = oEmail.Body.Length + 1
                Dim iAttachments = oEmail.Recipients

                oEmail.Send()

                Me.Cursor = Cursors.Arrow
                MsgBox("Email Sent ", vbInformation, "Production Support")
            End If
        Catch ex As Exception
            writeOutToLog(ex.Message, False)
            Me.Cursor = Cursors.Arrow
        End Try


    End Sub

#End Region
    Public Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        ' An empty color resets the text to black so an earlier red error does not carry over;
        ' otherwise getColor maps the name, for example "Red".
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else : Statusbar.ForeColor = getColor(strcolor)
        End If
        Statusbar.Text = strNewStatus
        LastTime.Text = VB.Now.ToShortTimeString


    End Sub

End Class
