''' <summary>
''' Shows a caller-supplied table of duplicate accounts in a grid. The constructor stores the table,
''' puts the duplicate type into lblDuptype and sets the account-number checkbox. The Load handler
''' then calls showDups, which reads all three, so they must be set before the form loads. showDups
''' copies each row into dgDups and uses the label text to decide which columns appear first.
''' </summary>
Public Class frmAccountDups
    Dim dt As DataTable
    Sub New(ByVal ptbl As DataTable, ByVal strduptype As String, ByVal baccountnumbers As Boolean)

        ' This call is required by the designer.
        Call InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dt = ptbl
        Me.lblDuptype.Text = strduptype
        ckAccountNumberSettings.Checked = baccountnumbers

    End Sub

    Private Sub frmAccountDups_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        Me.CenterToScreen()
        Me.BackColor = Color.White

        showDups()


    End Sub
    Private Sub showDups()
        ' i is the index of the grid row just added, so it stays in step only if dgDups starts
        ' with no rows.
        Dim i As Integer = 0
        If dt.Rows.Count > 0 Then

            For Each row In dt.Rows

                dgDups.Rows.Add()
                ' Each source column must exist in the table or the lookup throws; ToString turns
                ' DBNull into an empty cell.
                dgDups.Rows(i).Cells("DupIssue").Value = (row("dupIssue")).ToString
                dgDups.Rows(i).Cells("accountListId").Value = (row("accountListId")).ToString
                dgDups.Rows(i).Cells("accountname").Value = (row("accountname")).ToString
                dgDups.Rows(i).Cells("AccountNum").Value = (row("accountnumber")).ToString
                dgDups.Rows(i).Cells("accountType").Value = (row("accountType")).ToString
                dgDups.Rows(i).Cells("parentRefFullName").Value = (row("parentRefFullName")).ToString
                dgDups.Rows(i).Cells("descr").Value = (row("descr")).ToString
                i += 1
            Next
            ' Account numbers follow the account-number setting only when rows exist, so an
            ' empty table leaves that column shown.
            dgDups.Columns("AccountNum").Visible = ckAccountNumberSettings.Checked
        End If

        ' The label text selects the column order: "DescOnly" puts descr first, "NameDesc" puts
        ' accountname then descr first, and any other value keeps the designer order.
        Select Case lblDuptype.Text
            Case Is = "DescOnly"
                dgDups.Columns("descr").DisplayIndex = 0
            Case Is = "NameDesc"
                dgDups.Columns("accountname").DisplayIndex = 0
                dgDups.Columns("descr").DisplayIndex = 1

        End Select

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
