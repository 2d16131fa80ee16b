' Pulls an all-dates custom summary report from QuickBooks, one row per account with a single
' total column, and stores it in tblTrialBalance in the temporary VistaDB database. The
' constructor takes the QuickBooks session from the QBFunctions object and keeps the status form,
' which FetchTrialBalanceData updates for each report row. FetchTrialBalanceData sends the
' request, logs the raw XML, clears the table, and then inserts one parameterized row per data
' row. Each row is tagged with the most recent text-row heading as its parent. fnReturnColumnData
' turns each report cell into text for those inserts.
Imports System.Data.OleDb
Imports QBFC13Lib
Public Class QBAccountFormat
    Dim mQBSession As QBSessionManager
    Dim mQBFunctions As QBFunctions
    Dim IsCanceled As Boolean = False
    Dim mMultistepStatus As frmMultiStepStatus

    Public Sub setIsCanceled(ByVal bCanceled As Boolean)
        IsCanceled = bCanceled
    End Sub

    Public Function getIsCanceled() As Boolean
        getIsCanceled = IsCanceled
    End Function

    ''' <summary>
    ''' The session is read from lQBFunctions once, here. FetchTrialBalanceData sends its request
    ''' through this stored session, so the connection has to exist when this object is built, not
    ''' just before the fetch.
    ''' </summary>
    Public Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        mQBSession = lQBFunctions.QBConnection
        mQBFunctions = lQBFunctions
        mMultistepStatus = lMultistepStatus
    End Sub

    Public Sub FetchTrialBalanceData()
        ' The temp database path comes from My.Settings.dsTmpFile. The connection and command are
        ' released in the Finally block whatever happens.
        Dim cnPCData As New VistaDB.Provider.VistaDBConnection(My.Settings.dsTmpFile)
        Dim gCmd As New VistaDB.Provider.VistaDBCommand
        Dim bInsert As Boolean
        bInsert = True

        Try
            cnPCData.Open()
            gCmd.Connection = cnPCData

            Dim msgsetRequest As IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)

            Dim pQuery As ICustomSummaryReportQuery
            pQuery = msgsetRequest.AppendCustomSummaryReportQueryRq

            ' Summarizing rows by account with a total-only column means each data row carries the
            ' account name in column 1 and the balance in column 2, which the Select Case below
            ' relies on.
            pQuery.CustomSummaryReportType.SetValue(ENCustomSummaryReportType.csrtCustomSummary)
            pQuery.SummarizeRowsBy.SetValue(ENSummarizeRowsBy.srbAccount)


            pQuery.ORReportPeriod.ReportDateMacro.SetValue(ENReportDateMacro.rdmAll)
            pQuery.SummarizeColumnsBy.SetValue(ENSummarizeColumnsBy.scbTotalOnly)

            pQuery.ReturnRows.SetValue(ENReturnRows.rrAll)

            Dim msgsetResponse As IMsgSetResponse = mQBSession.DoRequests(msgsetRequest)
            Call WriteXMLtoLogDirectory(msgsetResponse.ToXMLString, "msgset_response.xml")

            Dim responseError As IResponse = Nothing

            ' A False result leaves the failing response in responseError. A True result leaves
            ' the good response there, and its Detail is read below.
            If QBFunctions.CheckQBResponseForErrors(msgsetResponse, mQBFunctions.MyQuickBooksCountry, responseError) = False Then

                Dim iStatusCode As Integer = responseError.StatusCode
                Dim sStatusMessage As String = responseError.StatusMessage
                Dim sStatusSeverity As String = responseError.StatusSeverity

                ' Status 1 is logged as no data and the sub returns before the delete, so
                ' tblTrialBalance keeps its earlier rows. Any other non-zero code is thrown, and a
                ' code of 0 here does nothing.
                If iStatusCode = 1 Then
                    writeOutToLog("Balance sheet query returned NO data ?!")
                    Exit Sub
                ElseIf iStatusCode <> 0 Then
                    Throw New Exception("Err in FetchTrialBalanceData: " & _
                                  "QuickBooks has returned the following " & _
                                  "important error:" & vbCrLf & vbCrLf & _
                                  "StatusCode: " & iStatusCode & vbCrLf & vbCrLf & _
                                  "StatusMessage: " & sStatusMessage.Replace("""""", "<empty>") & vbCrLf & vbCrLf & _
                                  "StatusSeverity: " & sStatusSeverity)

                End If


            Else
                Try
                    ' The table is emptied only after a good response, so each successful run
                    ' replaces the whole trial balance.
                    Call ExecuteSqlinTempDB("Delete from tblTrialBalance", "default")

                    Dim rRet As IReportRet = responseError.Detail
                    If rRet.ReportData Is Nothing Then
                        Throw New ApplicationException("No Balance sheet information reported for")
                    Else
                        Dim sql As String = ""
                        Dim values As String = ""
                        Dim sParentAccountName As String = ""
                        mMultistepStatus.MyProgressBar.Minimum = 0
                        mMultistepStatus.CurrentRecordNumber.Text = 0
                        mMultistepStatus.MyProgressBar.Value = 0
                        mMultistepStatus.MyProgressBar.Step = 1
                        mMultistepStatus.lblDataType.Text = "Extracting Trial Balance"
                        mMultistepStatus.lblDataType.Visible = True
                        ' The maximum is reset on each pass to Count - 1. With 10 rows it is 9,
                        ' CurrentRecordNumber shows 0 through 9, and the progress bar holds the
                        ' tenth PerformStep at the maximum.
                        For j As Long = 0 To rRet.ReportData.ORReportDataList.Count - 1

                            mMultistepStatus.MyProgressBar.Maximum = rRet.ReportData.ORReportDataList.Count - 1
                            mMultistepStatus.lblMaximumRecord.Text = rRet.ReportData.ORReportDataList.Count - 1
                            mMultistepStatus.Refresh()

                            Dim rData As IORReportData
                            rData = rRet.ReportData.ORReportDataList.GetAt(j)
                            bInsert = True

                            sql = "Insert into tblTrialBalance ("
                            values = ") values ("
                            gCmd.Parameters.Clear()
                            ' A text row is a heading. Its text becomes ParentName for the data
                            ' rows after it until a subtotal row clears it.
                            If Not rData.TextRow Is Nothing Then
                                sParentAccountName = rData.TextRow.value.GetValue.ToString
                            End If
                            If Not rData.SubtotalRow Is Nothing Then
                                ''Just ignore totals becauase we can roll them up ourselves if needed
                                sParentAccountName = ""

                            End If

                            If Not rData.DataRow Is Nothing Then
                                If Not rData.DataRow.ColDataList Is Nothing Then
                                    For iCol As Integer = 0 To rData.DataRow.ColDataList.Count - 1
                                        Dim rColData As IColData
                                        rColData = rData.DataRow.ColDataList.GetAt(iCol)
                                        Select Case rColData.colID.GetValue
                                            Case 1

                                                ' ic is applied before the comparison. A row whose
                                                ' account cell matches "No accnt" still builds its
                                                ' SQL, but the statement is not executed.
                                                If ic(fnReturnColumnData(rColData)) = "No accnt" Then
                                                    'don't insert this record
                                                    bInsert = False
                                                End If

                                                ' Column 1 adds two columns at once. ParentName uses
                                                ' the heading captured above, or an empty string
                                                ' after a subtotal or before any heading.
                                                sql = sql & "[Accountname],[ParentName]"
                                                values = values & "@Accountname,@ParentName"
                                                gCmd.Parameters.AddWithValue("@Accountname", fnReturnColumnData(rColData))
                                                gCmd.Parameters.AddWithValue("@ParentName", sParentAccountName)
                                            Case 2
                                                sql = sql & ",[Balance]"
                                                values = values & ",@Balance"
                                                gCmd.Parameters.AddWithValue("@Balance", fnReturnColumnData(rColData))
                                            Case Else
                                                ' Other columns are read, but their values are
                                                ' discarded.
                                                fnReturnColumnData(rColData)
                                        End Select
                                    Next iCol
                                    values = values & ")"
                                    ' For a full row the statement reads Insert into
                                    ' tblTrialBalance ([Accountname],[ParentName],[Balance])
                                    ' values (@Accountname,@ParentName,@Balance). Parameters were
                                    ' cleared at the start of the row, so none carry over.
                                    sql = sql & values

                                    'write record to Database
                                    If bInsert = True Then
                                        gCmd.CommandText = sql
                                        gCmd.ExecuteNonQuery()
                                    End If
                                End If

                            End If

                            ' Progress advances for every report row, including heading and
                            ' subtotal rows that insert nothing.
                            mMultistepStatus.MyProgressBar.PerformStep()
                            mMultistepStatus.CurrentRecordNumber.Text = j
                            mMultistepStatus.Refresh()
                            ' DoEvents lets the status form repaint during a long report. It also
                            ' lets other queued UI events run in the middle of the loop.
                            System.Windows.Forms.Application.DoEvents()
                        Next j

                    End If
                Catch ex As Exception
                    Call writeOutToLog(ex, False)
                    ' Inner failures are logged, then wrapped with the original as InnerException
                    ' and passed to the outer handler.
                    Throw New ApplicationException("Error in fetching trial balance ", ex)
                End Try

            End If

        Catch ex As Exception
            ' Every failure, including the wrapped one above, is shown to the user. It is then
            ' rethrown as a new ApplicationException that carries only the message text, not the
            ' original exception object.
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Throw New ApplicationException("Failure in Export. Exact message is" & vbCrLf & ex.Message)
        Finally
            gCmd.Dispose()
            cnPCData.Close()
            cnPCData.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Returns the cell's value as text, or an empty string when the cell has no value, so missing
    ''' cells become empty parameters rather than Nothing.
    ''' </summary>
    Public Function fnReturnColumnData(ByVal objData As IColData) As String
        If Not objData.value Is Nothing Then
            fnReturnColumnData = objData.value.GetValue.ToString
        Else
            fnReturnColumnData = ""
        End If
    End Function
End Class
