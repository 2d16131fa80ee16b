' Lists customers that have no partner id from the license server database in a combo box so one
' can be chosen as a new partner. Next passes the chosen customerid to a modal frmPartnerPCData
' dialog, then reloads the list so it reflects any changes the dialog made. UpdateStatus writes
' messages and the current time to the status bar. saveUpdatedImage stores the picture box image
' as JPEG bytes in a partner's tblPartnerPCData row.
Imports System.IO
Imports System.Data.SqlClient
Imports ObraLio.modSQLFunctions
Imports ObraLio.modStandardFunctions

Public Class frmPartnerNew

    Public Sub New(ByVal pstrEnv As String)
        ' This call is required by the designer.
        InitializeComponent()
    End Sub

    Private Sub frmPartnerNew_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.CenterToScreen()
        Me.BackColor = Color.White
        Me.Text = My.Application.Info.ProductName.ToString()

        Call getCustomerlist()

        UpdateStatus("Select a Customer to add as a New Partner")
    End Sub
    Private Sub getCustomerlist()

        Dim strsql As String
        Dim cdt As DataTable
        Try

            ' Customers whose partnerid is already set are left out of the list.
            strsql = "SELECT customerid, companyname from tblCustomers where partnerid is null order by companyname"

            cdt = getDatabaseRecordsSQL(modSQLFunctions.License.strLicenseServerdsn, strsql)

            ' The data source is cleared first because Items.Clear cannot run while the combo box
            ' is bound.
            cboCustomer.DataSource = Nothing
            cboCustomer.Items.Clear()
            If cdt.Rows.Count <> 0 Then
                cboCustomer.DataSource = cdt
                cboCustomer.ValueMember = "customerid"
                cboCustomer.DisplayMember = "CompanyName"
                ' Selecting the first row gives SelectedValue a customerid at once, which
                ' BtnNext_Click reads.
                cboCustomer.SelectedIndex = 0
            Else
                ' With no rows the combo box stays unbound and empty.
                UpdateStatus("No Authorized Companies Found", "Red")
            End If

        Catch ex As Exception
            writeOutToLog(ex, True, strsql)
        End Try
    End Sub
    Public Sub UpdateStatus(ByVal strNewStatus As String, Optional ByVal strcolor As String = "")

        ' An empty color means black; any other name is mapped by getColor.
        If strcolor = "" Then
            Statusbar.ForeColor = Color.Black
        Else
            Statusbar.ForeColor = getColor(strcolor)
        End If

        Statusbar.Text = strNewStatus
        LastTime.Text = Now.ToShortTimeString

    End Sub
    Public Sub saveUpdatedImage(ByVal strImagename As String, ByVal iPartnerId As Integer)
        ' save the image
        Try
            Dim strSQL As String

            Dim msImage As MemoryStream = New MemoryStream
            Dim lTotalSize As Double
            Dim bImagedata() As Byte
            Dim alParamList As List(Of SqlParameter)

            ' The image is encoded as JPEG whatever its source format, and PictureBox1 must
            ' already hold an image.
            PictureBox1.Image.Save(msImage, System.Drawing.Imaging.ImageFormat.Jpeg)
            ' ToArray copies only the bytes written; lTotalSize keeps the written count.
            bImagedata = msImage.ToArray
            lTotalSize = msImage.Length
            msImage.Close()

            alParamList = Nothing
            alParamList = New List(Of SqlParameter)

            alParamList.Add(New SqlParameter("@filename", bImagedata))
            alParamList.Add(New SqlParameter("@logoimagename", strImagename))
            alParamList.Add(New SqlParameter("@partnerid", iPartnerId))

            strSQL = "Update tblPartnerPCData set ImageBlobFile = @filename, LogoImagename = @logoimagename " & _
            " where partnerid = @partnerid"

            ' This only updates an existing row for the partner and never inserts one.
            ExecuteNonQuery(modSQLFunctions.License.strLicenseServerdsn, strSQL, alParamList)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub BtnClose_Click(sender As Object, e As EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub


    Private Sub BtnNext_Click(sender As Object, e As EventArgs) Handles BtnNext.Click
        Dim frmAddPartner As New frmPartnerPCData(Nothing, True, CInt(cboCustomer.SelectedValue))
        frmAddPartner.ShowDialog()
        frmAddPartner.Dispose()
        ' The dialog is modal, so the list is reloaded only after it closes.
        Call getCustomerlist()
    End Sub
End Class
