' Event handlers for frmCYTEZA. On activation, when auto-load is off and the new-model menu
' setting is on, the new-model dialog opens once per form instance unless the machine parameter
' HideNewModel is true. Other handlers open the help videos page, rebuild the source tree when the
' zero-balance box changes after loading, and open the same dialog whenever the picture is
' clicked.
Partial Public Class frmCYTEZA
    Inherits System.Windows.Forms.Form

    Private Sub frmCYTEZA_Activated(sender As Object, e As EventArgs)

        If Not lPartnerSettings.cytezaAutoLoadModel Then
            If lPartnerSettings.ahashowmnuNewModel Then
                If bhasloaded = False Then
                    ' The flag is set before the modal dialog opens, because closing it
                    ' re-activates this form and would otherwise show it again.
                    bhasloaded = True
                    Dim frm As New frmCytezaNewModel
                    Dim bHide As Boolean
                    ' A missing parameter defaults to "False", so the dialog shows unless it has
                    ' been turned off.
                    bHide = modDBFunctions.GetSysParm("HideNewModel", "MACHINE", CStr(False), False)
                    If lPartnerSettings.CYTEZAOnly Then
                        frm.lblSavetoCSV.Visible = True
                    Else
                        frm.lblSavetoCSV.Visible = False
                    End If
                    If bHide Then

                        writeOutToLog("User choose to hide frmCytezaNewModel form")
                        frm.Dispose()
                    Else
                        frm.ShowDialog()
                        frm.Dispose()
                    End If
                End If

            End If
        End If

    End Sub
    Private Sub DetailedHelpVideosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DetailedHelpVideosToolStripMenuItem.Click
        Process.Start("https://www.peerhelp.example/cyteza-help-videos.html")
    End Sub

    Private Sub ckZeroBal_CheckStateChanged(sender As Object, e As EventArgs) Handles ckZeroBal.CheckStateChanged
        ' This skips reloads while fLoaded is false, such as when the checkbox is set during
        ' setup.
        If Me.fLoaded Then
            ReloadSourceTree()
        End If

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim frmCytezaNewModel As New frmCytezaNewModel
        frmCytezaNewModel.ShowDialog()
        frmCytezaNewModel.Dispose()
    End Sub

End Class
