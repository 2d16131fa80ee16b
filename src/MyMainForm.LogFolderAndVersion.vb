' Finds a folder for the application log, checks the running version against the partner minimum,
' and handles a few form events. setDefaultLogLocation tries three candidates in order. First is
' the TempDirectory system parameter, used only when the permanent database file exists. Next is a
' pcDesktop folder under My Documents, and last are folders picked in a dialog. Each candidate
' goes through WriteableDirectory, which points the log writer at it, writes a line and saves it
' to My.Settings, so the first folder that takes the write becomes the stored setting. Errors in
' each stage are swallowed so the next stage runs.
Option Explicit On
Imports System.IO
Imports System.Data.SqlClient
Imports QBFC13Lib
Imports System.Math
Partial Public Class MyMainForm
    Inherits System.Windows.Forms.Form

    Public Function setDefaultLogLocation() As String
        Dim sBigLogLocation As String
        sBigLogLocation = ""
        Try
            If File.Exists(getPermDBPath) = True Then
                sBigLogLocation = GetSysParm("TempDirectory", getActiveGuid, "", False)
                ' A blank parameter value makes WriteableDirectory return its own message rather
                ' than "ok", so control falls through to the My Documents stage.
                If WriteableDirectory(sBigLogLocation) = "ok" Then
                    setDefaultLogLocation = "ok"
                    Exit Function
                End If
            Else
                sBigLogLocation = ""
            End If
        Catch ex As Exception

        End Try

        Try
            If File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "pcDesktop")) = False Then
                ' CreateDirectory does not fail when the folder already exists, so repeating it on
                ' later runs leaves the folder as it is.
                Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "pcDesktop"))
            End If
            sBigLogLocation = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "pcDesktop")
            If WriteableDirectory(sBigLogLocation) = "ok" Then
                setDefaultLogLocation = "ok"
                Exit Function
            End If
        Catch ex As Exception

        End Try

        Try
            Dim sResult As String = ""
            Dim frm As New frmTempDirectory(True)

            ' sResult is never assigned, so the dialog repeats until a folder passes
            ' WriteableDirectory, the user picks Exit, or an exception leaves the loop.
            While sResult = ""
                frm.ShowDialog()
                Dim sSelected As String = frm.SelectedFolder
                ' Choosing Exit ends the whole application at once through End, and nothing after
                ' this point runs.
                If sSelected = "Exit" Then
                    End

                Else
                    Try
                        sBigLogLocation = frm.SelectedFolder
                        ' A folder that fails the write test just brings the dialog back, and the
                        ' error text from WriteableDirectory is not shown.
                        If WriteableDirectory(sBigLogLocation) = "ok" Then
                            setDefaultLogLocation = "ok"
                            frm.Dispose()
                            Exit Function
                        End If
                    Catch ex As Exception

                    End Try
                End If
            End While
            frm.Dispose()
        Catch ex As Exception

        End Try

        ' Reached only if an exception escapes the dialog stage, in which case callers get the
        ' last candidate path instead of "ok".
        setDefaultLogLocation = sBigLogLocation
    End Function

    ''' <summary>
    ''' Returns "ok" when the folder accepts a log write. Otherwise it returns the exception
    ''' message, or "No directory provided" for an empty string.
    ''' </summary>
    Public Function WriteableDirectory(ByVal strDirectorytoTest As String) As String
        If strDirectorytoTest <> "" Then

            Try
                My.Application.Log.DefaultFileLogWriter.CustomLocation = strDirectorytoTest
                ' Mono's writer keeps its default folder until Location says Custom.
                My.Application.Log.DefaultFileLogWriter.Location = Logging.LogFileLocation.Custom
                ' This write is the real test of the folder. If it throws, the setting below is
                ' not saved, and the log writer keeps the custom location already set above.
                Call writeOutToLog("User updated Temp Directory to: " & strDirectorytoTest)
                My.Settings.BIGLogLocation = strDirectorytoTest
                My.Settings.Save()
                WriteableDirectory = "ok"

            Catch ex As Exception
                WriteableDirectory = ex.Message
            End Try

        Else
            WriteableDirectory = "No directory provided"
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when the check passes or is skipped, and -1 on a mismatch or any error.
    ''' </summary>
    Public Function checkAppVersion() As Integer
        Dim ReturnCode As Integer
        ReturnCode = 0

        Try
            'Maybe turn this into a function of license for this
            If License.isPartner(License.MachineGUID) = True Or isTrialMode = True Then
                ' Exit Function leaves the return value at its default of 0, so partners and trial
                ' users always pass.
                Exit Function
            End If

            If lPartnerSettings.MinAppVersion <> "" Then
                ' The check is an exact string match on Major.Minor, so version 3.2 against a
                ' minimum of "3.1" also gives -1. An empty minimum skips the check.
                If String.Format(My.Application.Info.Version.Major.ToString() + "." + My.Application.Info.Version.Minor.ToString()) <> lPartnerSettings.MinAppVersion Then
                    ReturnCode = -1
                End If
            End If

            Return ReturnCode
        Catch ex As Exception
            Call writeOutToLog(ex, False)
            Return -1
        End Try

    End Function

    Private Sub MyMainForm_Closed(sender As System.Object, e As System.EventArgs) Handles Me.Closed
        Call writeOutToLog("##### APPLICATION ENDED NORMALLY #####")
    End Sub

    ''' <summary>
    ''' Fills the type filter with display text and short codes, and the selected code is what
    ''' updateCompanyList receives.
    ''' </summary>
    Private Sub buildGuidTypes()
        Dim dt As New DataTable

        dt.Columns.Add("Text", GetType(System.String))
        dt.Columns.Add("Value", GetType(System.String))

        dt.Rows.Add("All", "A")
        dt.Rows.Add("Desktop", "F")
        dt.Rows.Add("Online", "Q")
        dt.Rows.Add("Sage50", "P")
        dt.Rows.Add("Upload", "U")

        cboGuidType.DataSource = dt
        cboGuidType.DisplayMember = "Text"
        cboGuidType.ValueMember = "Value"
        ' SelectionChangeCommitted is raised only by a user selection, so setting the index here
        ' does not reload the company list.
        cboGuidType.SelectedIndex = 0

    End Sub

    Private Sub cboGuidType_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles cboGuidType.SelectionChangeCommitted
        updateCompanyList(iCustId, CStr(cboGuidType.SelectedValue))
    End Sub

    Private Sub NewModelFormToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NewModelFormToolStripMenuItem.Click
        Dim frm As New frmReportingModel(lPartnerSettings)

        frm.ShowDialog()
        frm.Dispose()
    End Sub

    Private Sub TrusteeeReportToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles TrusteeeReportToolStripMenuItem.Click

    End Sub

End Class
