' Shows the companies from the table passed to the constructor in a grid, under a leading "Not Me"
' row whose id is 0; Select stores the current row's customer id in SelCustomerid and closes the
' form, so callers read that field once the form has closed.
Imports EO.WebBrowser

Public Class frmCompanySelect
    Dim dt As DataTable
    ''' <summary>
    ''' Stays 0 if the form closes without Select, the same value as picking "Not Me".
    ''' </summary>
    Public SelCustomerid As Integer = 0

    Public Sub New(ptbl As DataTable)

        ' This call is required by the designer.
        InitializeComponent()
        dt = ptbl

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub frmSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim name As String = My.Application.Info.ProductName.ToString

        Me.CenterToScreen()

        Me.BackColor = Color.White
        buildSelectGrid()

    End Sub

    Private Sub buildSelectGrid()
        ' Tracks the index of the row just added, so table row n lands at grid index n+1.
        Dim peerid As Integer
        peerid = 0
        With dgSelect
            dgSelect.RowHeadersVisible = False
            dgSelect.Rows.Add()
            dgSelect.Rows(peerid).Cells("companyName").Value = "Not Me"
            dgSelect.Rows(peerid).Cells("customerid").Value = 0
            peerid += 1

            For Each row In dt.Rows
                dgSelect.Rows.Add()
                dgSelect.Rows(peerid).Cells("companyName").Value = row("CompanyName").ToString
                dgSelect.Rows(peerid).Cells("customerid").Value = row("customerid").ToString
                peerid += 1
            Next
            dgSelect.Columns(1).Visible = False
        End With
    End Sub

    Private Sub btnSelect_Click(sender As Object, e As EventArgs) Handles btnSelect.Click
        ' Table ids go into the cells as text, so the value is parsed back through CInt.
        SelCustomerid = CInt(dgSelect.Rows(dgSelect.CurrentRow.Index).Cells("customerid").Value.ToString())
        Me.Close()
    End Sub

End Class
