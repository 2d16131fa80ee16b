''' <summary>
''' A dialog that links one activation code to a customer of a partner, or returns the code to a
''' pool. The constructor keeps the partner id, module name and code, and Load displays them. Load
''' then creates License, which buildAssignTo and btnAssign need. It fills the drop-down with the
''' partner's customers, plus a "New Customer" entry keyed 0. Assigning writes the selected key and
''' the notes to the code's row in tblPartnerLicenses. Returning to the pool resets the row's
''' moduleid. isAssigned tells the caller that either action ran.
''' </summary>
Public Class frmPartnerActivate

    Public License As LicenseManagement

    Private modId As String
    Private mName As String
    Private aGUID As String
    Private PartId As String
    Public isAssigned As Boolean = False

    Sub New(pPartId As String, pmodId As String, pmName As String, pAGIUD As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        PartId = pPartId
        modId = pmodId
        mName = pmName
        aGUID = pAGIUD

    End Sub

    Private Sub frmPartnerActivate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Dim proName As String = My.Application.Info.ProductName.ToString()
        CenterToScreen()

        BackColor = System.Drawing.Color.White
        cboAssignTo.DropDownStyle = ComboBoxStyle.DropDownList


        Me.txtActivationCode.Text = aGUID
        Me.lblAssignedtoModule.Text = mName


        ' Must be created before buildAssignTo runs, because that call and btnAssign both query
        ' through License.
        License = New LicenseManagement

        buildAssignTo()
        UpdateStatus("Use the drop down to select the Company to associate with this code")

    End Sub

    Public Sub buildAssignTo()
        Try
            Dim strSql As String = "Select customerid, companyName from tblCustomers where AssignedByPartnerID = " & PartId & " order by companyname"
            Dim dt As DataTable = License.getDtUsageData(strSql, "")


            cboAssignTo.Items.Clear()
            Dim sItems As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
            sItems.Add(0, "New Customer")

            If dt.Rows.Count > 0 Then
                For Each row In dt.Rows
                    ' The text customerid is converted to the Integer key. A non-numeric id, a
                    ' repeated id, or an id of 0 (which clashes with "New Customer") throws, and
                    ' the Catch logs it.
                    sItems.Add(row("customerid").ToString, row("CompanyName").ToString)
                Next
            End If
            ' Binding the dictionary lists its KeyValuePair entries, so "key" and "value" map to
            ' the pair's Key and Value.
            cboAssignTo.DataSource = New BindingSource(sItems, Nothing)
            cboAssignTo.ValueMember = "key"
            cboAssignTo.DisplayMember = "value"
            ' Preselects the "New Customer" entry.
            cboAssignTo.SelectedValue = 0
        Catch ex As Exception
            writeOutToLog(ex, True, "Error in frmPartnerActivate buildAssignTo - contact Support")
        End Try

    End Sub


    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub


    Private Sub btnAssign_Click(sender As Object, e As EventArgs) Handles btnAssign.Click


        Dim strsql As String = ""

        Try

            ' The selected key becomes customerid, so leaving "New Customer" chosen stores 0.
            ' Quotes in the activation code are doubled for the SQL literal.
            strsql = "Update tblPartnerLicenses set customerid = " & cboAssignTo.SelectedValue.ToString & ", notes = '" & ic(txtNotes.Text) & "' where ActivationCode = '" & Replace(txtActivationCode.Text, "'", "''") & "'"
            If GlobalVars.IsTesting Then writeOutToLog("frmPartnerActivate_btnSave_Click : " & strsql)
            Me.License.ExecuteNonQuerySql_dtUsage(strsql)

            Call UpdateStatus("Activation Code Assigned.")
            Me.isAssigned = True

        Catch ex As Exception
            writeOutToLog(ex, True, "Error in frmPartnerActivate buildAssignTo - contact Support")
        End Try

    End Sub


    ''' <summary>
    ''' An empty color gives black text. Any other value is looked up through getColor. The time
    ''' label shows when the status last changed.
    ''' </summary>
    Public Sub UpdateStatus(strNewStatus As String, Optional strcolor As String = "")
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If
        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString
    End Sub

    Private Sub BtnPoolReturn_Click(sender As Object, e As EventArgs) Handles BtnPoolReturn.Click
        Dim strsql As String = ""
        Try

            If MessageBox.Show("Return Activation Code to Pool", Application.ProductName, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                strsql = "Update [tblPartnerLicenses] set moduleid = 'POOL', guidtype = '' where [ActivationCode] = '" & Replace(Me.aGUID, "'", "''") & "'"
                Dim rr As Integer = 0

                ' Uses the license server connection string.
                rr = ExecuteNonQuerySql_inMSSQL(strsql, Me.License.strLicenseServerdsn, True)

                ' Treats a return value of 0 as success, then flags the caller and closes. Any
                ' other value leaves the form open with a red failure message.
                If rr = 0 Then
                    Me.isAssigned = True
                    Me.Close()

                Else
                    UpdateStatus("Action Failed.", "Red")
                End If

            End If

        Catch ex As Exception
            writeOutToLog(ex, True, strsql)
        End Try
    End Sub
End Class
