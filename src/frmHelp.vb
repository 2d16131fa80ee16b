' Shows help text for a field from the help table and lets the user open the application's log
' file. SetHelpfield sets the label and fills the text box, and the review button opens the log if
' it exists.
Imports System.IO
Public Class frmHelp

    Private Sub frmHelp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToParent()

    End Sub

    Sub SetHelpfield(strFieldtoshow As String)
        Dim dtHelp As DataTable, strsql As String
        Try
            ' Doubling single quotes keeps a name such as Item's inside the SQL literal as
            ' Item''s.
            strsql = "Select * from tblHelp where HelpItem = '" & Replace(strFieldtoshow, "'", "''") & "' order by listorder"

            Me.lblFieldName.Text = strFieldtoshow
            dtHelp = getDatabaseRecordsSQL(modsqlFunctions.License.strLicenseServerdsn, strsql)

            If dtHelp.Rows.Count > 0 Then
                For Each r In dtHelp.Rows
                    Me.pcBlank.AppendText(r("HelpText").ToString)
                    ' Two line breaks leave a blank line between entries, which arrive in
                    ' listorder order.
                    Me.pcBlank.AppendText(vbNewLine)
                    Me.pcBlank.AppendText(vbNewLine)
                Next
                ' With no matching rows, the text box is not made visible here.
                Me.pcBlank.Visible = True
            End If

        Catch ex As Exception
            modstandardfunctions.writeOutToLog(ex, True, "Sorry Cannot show help at this time")
        End Try


    End Sub

    Private Sub btnReview_Click(sender As Object, e As EventArgs) Handles btnReview.Click
        Dim DBLog As String
        ' Path is the temp directory parameter, a backslash, then the assembly name plus .log.
        DBLog = GetSysParm("TempDirectory", getActiveGuid(), "", False) & "\" & My.Application.Info.AssemblyName & ".log"
        If File.Exists(DBLog) Then
            System.Diagnostics.Process.Start(DBLog)
        End If
    End Sub
End Class
