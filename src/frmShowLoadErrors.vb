''' <summary>
''' Shows data load errors in a grid: the constructor keeps the DataTable it is given, and the Load
''' handler copies the first four columns of each row into named grid cells, logging any exception.
''' </summary>
Public Class frmShowLoadErrors
    Dim dterrors As DataTable
    Public Sub New(_dtErrors As Data.DataTable)
        MyClass.InitializeComponent()
        dterrors = _dtErrors
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmShowLoadErrors_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.CenterToScreen()
        Me.BackColor = Color.White

        Try
            Dim cnt As Integer = 0
            dgLoadErros.Rows.Clear()
            For Each dr In dterrors.Rows
                ' Each Add appends a row at index cnt, so the indexed writes below fill the row
                ' just added.
                dgLoadErros.Rows.Add()
                dgLoadErros.Rows.Item(cnt).Cells("RowPk").Value = dr(0)
                dgLoadErros.Rows.Item(cnt).Cells("Description").Value = dr(1)
                dgLoadErros.Rows.Item(cnt).Cells("itemError").Value = dr(2)
                dgLoadErros.Rows.Item(cnt).Cells("errorMsg").Value = dr(3)

                cnt = cnt + 1
            Next
        Catch ex As Exception
            writeOutToLog(ex, True)
        End Try
    End Sub

   
End Class
