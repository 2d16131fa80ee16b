' Refreshes a local VistaDB table of accounts (tblAccounts) from the QBFC session and answers
' lookups against it and a standard-accounts table. UpdateListofAccounts asks for every account,
' clears the rows tagged with the active file GUID, then passes the response to
' ParseChartOfAccountsQueryRq. That method walks each account, drives the shared multi-step
' progress form and calls UpdateAccountRecord, which deletes and then inserts one row per account.
' UpdateListofInvalidAccounts runs the same parse for inactive accounts only, without clearing
' first. A cancel on the progress form is copied into IsCanceled, which callers read back with
' getIsCanceled; the lookup functions open and close their own connections, except
' AccountListid_is_present, which uses the caller's.
Imports System.Windows.Forms
Imports VistaDB
Imports VistaDB.DDA
Imports VistaDB.Provider
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports ObraLio.modStandardFunctions
Imports ObraLio.modDBFunctions

Public Class QBAccountManagement
    Implements IDisposable

    ''' <summary>
    ''' Set by the first Dispose call, so a second call skips the disposing branch.
    ''' </summary>
    Private disposedValue As Boolean
    ''' <summary>
    ''' Copied from QBFunctions.QBConnection in the constructor; the query methods below reach the
    ''' session through mQBFunctions.QBConnection instead.
    ''' </summary>
    Private mQBSession As QBFC13Lib.QBSessionManager
    Private mQBFunctions As QBFunctions
    Private WithEvents dsReadOnlyData As DataSet
    ''' <summary>
    ''' Set to True only by ParseChartOfAccountsQueryRq when the progress form reports a cancel;
    ''' nothing in this class resets it, so a caller reusing the instance clears it with
    ''' setIsCanceled(False).
    ''' </summary>
    Private IsCanceled As Boolean = False
    ''' <summary>
    ''' Progress form owned by the caller; ParseChartOfAccountsQueryRq writes straight into its bar
    ''' and labels and polls it for cancellation.
    ''' </summary>
    Private mMultistepStatus As frmMultiStepStatus

    ''' <summary>
    ''' Shared by all instances; the initializer runs once, when the type is first used.
    ''' </summary>
    Private Shared ReadOnly DDA As IVistaDBDDA = VistaDBEngine.Connections.OpenDDA

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Lets the caller set or clear the cancel flag between runs.
    ''' </summary>
    Public Sub setIsCanceled(ByVal c As Boolean)
        IsCanceled = c
    End Sub
    Public Function getIsCanceled() As Boolean
        Return IsCanceled
    End Function
    ''' <summary>
    ''' The QBFC helper and the progress form come from the caller and are kept for every later
    ''' request, so both must already exist before any Update method runs.
    ''' </summary>
    Sub New(ByRef lQBFunctions As QBFunctions, ByRef lMultistepStatus As frmMultiStepStatus)
        mQBSession = lQBFunctions.QBConnection
        Me.mQBFunctions = lQBFunctions
        Me.mMultistepStatus = lMultistepStatus
    End Sub


    ''' <summary>
    ''' Full refresh of the chart of accounts for the active file: one query, an error check, a bulk
    ''' delete of this file's rows, then one insert per returned account.
    ''' </summary>
    Public Sub UpdateListofAccounts()
        Dim SetRequest As QBFC13Lib.IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)

        Dim oRRQ As QBFC13Lib.IAccountQuery = SetRequest.AppendAccountQueryRq

        ' asAll returns inactive accounts as well as active ones, so this single request covers
        ' the whole chart.
        oRRQ.ORAccountListQuery.AccountListFilter.ActiveStatus.SetValue(QBFC13Lib.ENActiveStatus.asAll)

        Dim myresponse As QBFC13Lib.IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(SetRequest)

        Dim lQBErrorStruct As QBFC13Lib.IResponse = Nothing

        ' CheckQBResponseForErrors returning False marks a problem and fills lQBErrorStruct with
        ' the response whose status fields are read below.
        If Not QBFunctions.CheckQBResponseForErrors(myresponse, mQBFunctions.MyQuickBooksCountry, lQBErrorStruct) Then
            Dim lStatusCode As Integer
            Dim lStatusMessage As String
            Dim lStatusSeverity As String

            lStatusCode = lQBErrorStruct.StatusCode
            lStatusMessage = lQBErrorStruct.StatusMessage
            lStatusSeverity = lQBErrorStruct.StatusSeverity

            ' Status 1 is treated as an empty result: the step is marked complete and nothing is
            ' deleted, so rows from an earlier refresh remain. Any other nonzero code throws; a
            ' code of 0 in this branch falls through and the method returns with no change.
            If lStatusCode = 1 Then
                mMultistepStatus.UpdateStepstatus("NO DATA!", "Complete")
                Return
            ElseIf lStatusCode <> 0 Then
                ' Replace turns each pair of double-quote characters in the message into "<empty>"
                ' so an empty quoted value is visible in the dialog.
                Throw New Exception("Err in UpdateListofAccounts: QuickBooks has returned the following important error:" _
                                & vbCrLf & vbCrLf & "StatusCode: " & lStatusCode _
                                & vbCrLf & vbCrLf & "StatusMessage: " & lStatusMessage.Replace("""""", "<empty>") _
                                & vbCrLf & vbCrLf & "StatusSeverity: " & lStatusSeverity)
            End If
        Else
            Try
                ' delete all records from the table where the activefileGUID = the current file guid
                Dim strSQL = "Delete from tblAccounts where activefileGUID = '" & modStandardFunctions.getActiveGuid() & "'"
                ' Runs before parsing so accounts no longer returned do not linger; only rows
                ' carrying the active file GUID are removed, so rows of other files survive.
                modDBFunctions.ExecuteSqlInPermDB(strSQL, False)

                ' The True argument is handed on unchanged to UpdateAccountRecord for every
                ' account.
                ParseChartOfAccountsQueryRq(myresponse, True)

            Catch ex As Exception
                ' Logged here and rethrown with the original stack, so the caller sees the
                ' exception that actually occurred.
                modStandardFunctions.writeOutToLog(ex)
                Throw
            Finally
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Walks every response in the set; for each account-query response it sizes the progress form,
    ''' writes each account through UpdateAccountRecord, and polls for cancellation after every
    ''' record.
    ''' </summary>
    Private Sub ParseChartOfAccountsQueryRq(responseMsgSet As QBFC13Lib.IMsgSetResponse, ByVal IsAcctActive As Boolean)
        Dim responseList As QBFC13Lib.IResponseList = responseMsgSet.ResponseList

        Dim count = responseList.Count

        ' A response whose Detail is Nothing throws an ApplicationException, which stops the whole
        ' parse, including any later responses in the set.
        For ndx = 0 To responseList.Count - 1
            Dim response As QBFC13Lib.IResponse = responseList.GetAt(ndx)
            If response.Detail IsNot Nothing Then
                response.Type.GetValue()
                If response.Type.GetValue() = QBFC13Lib.ENResponseType.rtAccountQueryRs Then

                    Dim accountList As QBFC13Lib.IAccountRetList = response.Detail

                    Dim ctr As Integer = 0
                    ' One status form per account-list response; the Finally below closes and
                    ' disposes it whether the loop finishes, is canceled or throws.
                    Dim myStatus As New frmStatus

                    Try

                        mMultistepStatus.MyProgressBar.Minimum = 0
                        mMultistepStatus.CurrentRecordNumber.Text = 0
                        ' Maximum is Count - 1 because the record label shows a zero-based index:
                        ' 50 accounts give Maximum 49, and the label runs 0 to 49 while
                        ' PerformStep moves the bar 50 times.
                        mMultistepStatus.MyProgressBar.Maximum = accountList.Count - 1
                        mMultistepStatus.lblMaximumRecord.Text = accountList.Count - 1
                        mMultistepStatus.MyProgressBar.Value = 0
                        mMultistepStatus.MyProgressBar.Step = 1

                        mMultistepStatus.lblDataType.Text = "Extracting Chart of Accounts"

                        mMultistepStatus.Refresh()

                        For ctr = 0 To accountList.Count - 1

                            Dim lAccountRet As QBFC13Lib.IAccountRet = accountList.GetAt(ctr)
                            ' A Nothing entry is skipped but still advances the bar and the label,
                            ' so the progress count stays in step with the index.
                            If lAccountRet IsNot Nothing Then
                                UpdateAccountRecord(lAccountRet, IsAcctActive)
                            End If

                            mMultistepStatus.MyProgressBar.PerformStep()

                            mMultistepStatus.CurrentRecordNumber.Text = ctr 'Key Field that changes with each record

                            mMultistepStatus.Refresh()
                            ' DoEvents lets the progress form process clicks during this loop;
                            ' without it the cancel button could not change getIsCanceled until
                            ' the loop had ended.
                            Application.DoEvents()
                            If mMultistepStatus.getIsCanceled Then
                                setIsCanceled(True)
                                ' Leaves the remaining accounts unwritten; after
                                ' UpdateListofAccounts has cleared this file's rows, a canceled
                                ' refresh leaves only the accounts written so far. The Finally
                                ' still closes the status form.
                                Exit Sub
                            End If
                            lAccountRet = Nothing
                        Next

                    Catch myappex As ApplicationException
                        ' ApplicationExceptions come mostly from UpdateAccountRecord, which wraps
                        ' its database failures; they are logged with the extra True flag and
                        ' rethrown unchanged.
                        modStandardFunctions.writeOutToLog(myappex, True)
                        Throw

                    Catch ex As Exception
                        modStandardFunctions.writeOutToLog(ex)
                        ' Any other exception also goes to the application log with its stack
                        ' trace before being rethrown.
                        My.Application.Log.WriteEntry(ex.Message & vbCrLf & ex.StackTrace, TraceEventType.Error)
                        Throw
                    Finally
                        myStatus.Close()
                        myStatus.Dispose()
                    End Try
                End If
            Else
                Throw New ApplicationException("No data available in the Chart of Accounts")
            End If

        Next ndx
    End Sub

    ''' <summary>
    ''' Writes one account as delete-then-insert keyed by list ID and file GUID, so calling it twice
    ''' for the same account leaves a single row holding the latest values.
    ''' </summary>
    Public Sub UpdateAccountRecord(ByVal objAccountRet As QBFC13Lib.IAccountRet, ByVal IsAcctActive As Boolean)

        Dim strSQL As String = ""
        Dim strSQLValues As String = ""
        Dim strAccountType As String = ""
        Dim strActiveFileGUID As String = ""

        ' Each call opens its own connection, so a refresh opens and closes one connection per
        ' account; the outer Finally closes it.
        Dim cn As New Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim cmd As New Provider.VistaDBCommand
        Dim strDatetimeNow = Now.ToString

        Try
            cn.Open()
            cmd.Connection = cn

            ' The enum's name becomes text without its "at" prefix: atBank gives "atBank", whose
            ' length 6 is over 2 and which starts with "at", so "Bank" is stored. Multi-word names
            ' keep no spaces, e.g. "OtherCurrentAsset", unlike the labels from the AccountType
            ' function.
            If Not objAccountRet.AccountType Is Nothing Then
                strAccountType = objAccountRet.AccountType.GetValue.ToString
                If Len(Trim(strAccountType)) > 2 Then
                    If strAccountType.Substring(0, 2) = "at" Then
                        strAccountType = strAccountType.Substring(2)
                    End If
                End If
            End If

            strActiveFileGUID = modStandardFunctions.getActiveGuid()

            ' start by deleting the record in case it is already in there
            ' causes all kinds of strange and hard-to-find bugs
            strSQL = "Delete from tblAccounts where [AccountListID] = @AccountListID and ActiveFileGUID = @ActiveFileGUID"

            ' These two parameters stay in cmd.Parameters after the delete and serve the insert
            ' below, which uses the same placeholder names; clearing the collection between the
            ' two statements would leave the insert without them.
            cmd.Parameters.AddWithValue("@AccountListID", objAccountRet.ListID.GetValue.ToString)
            cmd.Parameters.AddWithValue("@ActiveFileGUID", strActiveFileGUID)

            cmd.CommandText = strSQL
            cmd.ExecuteNonQuery()

            strSQL = ""

            ' The column list and the values list grow in parallel: each optional field appends
            ' its column, its placeholder and its parameter together, so both lists keep the same
            ' order. Fields whose QBFC object is Nothing add nothing.
            strSQL = "Insert into tblAccounts ([AccountListID],[ActiveFileGUID],[EditSequence],[Active]"

            strSQLValues = ") values (@AccountListID,@ActiveFileGUID,@EditSequence,@Active"
            cmd.Parameters.AddWithValue("@EditSequence", objAccountRet.EditSequence.GetValue.ToString)
            ' Active is stored as a Boolean, while most other values below are stored as text via
            ' ToString.
            cmd.Parameters.AddWithValue("@Active", CBool(objAccountRet.IsActive.GetValue()))

            If Not objAccountRet.Name Is Nothing Then
                strSQL = strSQL & ",[AccountName]"
                strSQLValues = strSQLValues & ",@AccountName"
                cmd.Parameters.AddWithValue("@AccountName", objAccountRet.Name.GetValue.ToString)
            End If

            If Not objAccountRet.TimeCreated Is Nothing Then
                strSQL = strSQL & ",[TimeCreated]"
                strSQLValues = strSQLValues & ",@TimeCreated"
                cmd.Parameters.AddWithValue("@TimeCreated", objAccountRet.TimeCreated.GetValue.ToString)
            End If

            If Not objAccountRet.TimeCreated Is Nothing Then
                strSQL = strSQL & ",[TimeModified]"
                strSQLValues = strSQLValues & ",@TimeModified"
                cmd.Parameters.AddWithValue("@TimeModified", objAccountRet.TimeModified.GetValue.ToString)
            End If

            If Not objAccountRet.Name Is Nothing Then
                strSQL = strSQL & ",[FullName] "
                strSQLValues = strSQLValues & ",@FullName"
                If Not objAccountRet.AccountNumber Is Nothing Then
                    ' With an account number, FullName is the number and the name joined by a
                    ' Chr(183) separator with a space on each side, e.g. "1000", the separator and
                    ' "Cash"; without one it is the name alone.
                    cmd.Parameters.AddWithValue("@FullName", objAccountRet.AccountNumber.GetValue.ToString & " " & Chr(183) & " " & objAccountRet.Name.GetValue.ToString)
                Else
                    cmd.Parameters.AddWithValue("@FullName", objAccountRet.Name.GetValue.ToString)
                End If
            Else
                strSQLValues = strSQLValues & ",''"
            End If

            If Not objAccountRet.FullName Is Nothing Then
                strSQL = strSQL & ",[FullNameQB] "
                strSQLValues = strSQLValues & ",@FullNameQB"
                cmd.Parameters.AddWithValue("@FullNameQB", objAccountRet.FullName.GetValue.ToString)
            End If

            If Not objAccountRet.ParentRef Is Nothing Then
                If Not objAccountRet.ParentRef.ListID Is Nothing Then
                    strSQL = strSQL & ",[ParentRefListId]"
                    strSQLValues = strSQLValues & ",@ParentRefListId"
                    cmd.Parameters.AddWithValue("@ParentRefListId", objAccountRet.ParentRef.ListID.GetValue.ToString)
                End If
                If Not objAccountRet.ParentRef.FullName Is Nothing Then
                    strSQL = strSQL & ",[ParentRefFullName]"
                    strSQLValues = strSQLValues & ",@ParentRefFullName"
                    cmd.Parameters.AddWithValue("@ParentRefFullName", objAccountRet.ParentRef.FullName.GetValue.ToString)
                End If
            End If

            If Not objAccountRet.AccountType Is Nothing Then
                strSQL = strSQL & ",[AccountType]"
                strSQLValues = strSQLValues & ",@AccountType"
                cmd.Parameters.AddWithValue("@AccountType", Trim(strAccountType))
            End If

            If Not objAccountRet.SpecialAccountType Is Nothing Then
                strSQL = strSQL & ",[SpecialAccountType]"
                strSQLValues = strSQLValues & ",@SpecialAccountType"
                cmd.Parameters.AddWithValue("@SpecialAccountType", objAccountRet.SpecialAccountType.GetValue.ToString)
            End If

            If Not objAccountRet.IsTaxAccount Is Nothing Then
                strSQL = strSQL & ",[IsTaxAccount]"
                strSQLValues = strSQLValues & ",@IsTaxAccount"
                cmd.Parameters.AddWithValue("@IsTaxAccount", objAccountRet.IsTaxAccount.GetValue.ToString)
            End If

            If Not objAccountRet.AccountNumber Is Nothing Then
                strSQL = strSQL & ",[AccountNumber]"
                strSQLValues = strSQLValues & ",@AccountNumber"
                cmd.Parameters.AddWithValue("@AccountNumber", objAccountRet.AccountNumber.GetValue.ToString)
            End If

            If Not objAccountRet.BankNumber Is Nothing Then
                strSQL = strSQL & ",[BankNumber]"
                strSQLValues = strSQLValues & ",@BankNumber"
                cmd.Parameters.AddWithValue("@BankNumber", objAccountRet.BankNumber.GetValue.ToString)
            End If

            If Not objAccountRet.Desc Is Nothing Then
                strSQL = strSQL & ",[Descr]"
                strSQLValues = strSQLValues & ",@Descr"
                ' Line feeds in the description become spaces so the stored text stays on one
                ' line.
                cmd.Parameters.AddWithValue("@Descr", Replace(objAccountRet.Desc.GetValue.ToString, vbLf, " "))
            End If

            ' A zero balance adds neither a column nor a parameter, so the insert supplies no
            ' Balance value for that account; TotalBalance below follows the same rule.
            If Not objAccountRet.Balance Is Nothing AndAlso objAccountRet.Balance.GetValue <> 0 Then
                strSQL = strSQL & ",[Balance]"
                strSQLValues = strSQLValues & ",@Balance"
                cmd.Parameters.AddWithValue("@Balance", objAccountRet.Balance.GetValue.ToString)
            End If

            If Not objAccountRet.TotalBalance Is Nothing AndAlso objAccountRet.TotalBalance.GetValue <> 0 Then
                strSQL = strSQL & ",[TotalBalance]"
                strSQLValues = strSQLValues & ",@TotalBalance"
                cmd.Parameters.AddWithValue("@TotalBalance", objAccountRet.TotalBalance.GetValue.ToString)
            End If

            If Not objAccountRet.SalesTaxCodeRef Is Nothing Then
                If Not objAccountRet.SalesTaxCodeRef.ListID Is Nothing Then
                    strSQL = strSQL & ",[SalesTaxCodeRefListId]"
                    strSQLValues = strSQLValues & ",@SalesTaxCodeRefListId"
                    cmd.Parameters.AddWithValue("@SalesTaxCodeRefListId", objAccountRet.SalesTaxCodeRef.ListID.GetValue.ToString)
                End If
                If Not objAccountRet.SalesTaxCodeRef.FullName Is Nothing Then
                    strSQL = strSQL & ",[SalesTaxCodeRefFullName]"
                    strSQLValues = strSQLValues & ",@SalesTaxCodeRefFullName"
                    cmd.Parameters.AddWithValue("@SalesTaxCodeRefFullName", objAccountRet.SalesTaxCodeRef.FullName.GetValue.ToString)
                End If
            End If

            If Not objAccountRet.TaxLineInfoRet Is Nothing Then
                If Not objAccountRet.TaxLineInfoRet.TaxLineID Is Nothing Then
                    strSQL = strSQL & ",[TaxLineInfoRetListId]"
                    strSQLValues = strSQLValues & ",@TaxLineInfoRetListId"
                    cmd.Parameters.AddWithValue("@TaxLineInfoRetListId", objAccountRet.TaxLineInfoRet.TaxLineID.GetValue.ToString)
                End If
                If Not objAccountRet.TaxLineInfoRet.TaxLineName Is Nothing Then
                    strSQL = strSQL & ",[TaxLineInfoRetTaxLineName]"
                    strSQLValues = strSQLValues & ",@TaxLineInfoRetTaxLineName"
                    cmd.Parameters.AddWithValue("@TaxLineInfoRetTaxLineName", objAccountRet.TaxLineInfoRet.TaxLineName.GetValue.ToString)
                End If
            End If

            If Not objAccountRet.CashFlowClassification Is Nothing Then
                strSQL = strSQL & ",[CashFlowClassification]"
                strSQLValues = strSQLValues & ",@CashFlowClassification"
                cmd.Parameters.AddWithValue("@CashFlowClassification", objAccountRet.CashFlowClassification.GetValue.ToString)
            End If

            If Not objAccountRet.CurrencyRef Is Nothing Then
                If Not objAccountRet.CurrencyRef.ListID Is Nothing Then
                    strSQL = strSQL & ",[CurrencyRefListId]"
                    strSQLValues = strSQLValues & ",@CurrencyRefListId"
                    cmd.Parameters.AddWithValue("@CurrencyRefListId", objAccountRet.CurrencyRef.ListID.GetValue.ToString)
                End If
                If Not objAccountRet.CurrencyRef.FullName Is Nothing Then
                    strSQL = strSQL & ",[CurrencyRefFullName]"
                    strSQLValues = strSQLValues & ",@CurrencyRefFullName"
                    cmd.Parameters.AddWithValue("@CurrencyRefFullName", objAccountRet.CurrencyRef.FullName.GetValue.ToString)
                End If
            End If

            ' Always added, stamped with the local time of this insert converted to text.
            strSQL = strSQL & ",[Balance_asofdate]"
            strSQLValues = strSQLValues & ",@Balance_asofdate"
            cmd.Parameters.AddWithValue("@Balance_asofdate", Now.ToString)

            ' Closes the values list, giving "Insert into tblAccounts
            ' ([AccountListID],...,[Balance_asofdate]) values
            ' (@AccountListID,...,@Balance_asofdate)".
            strSQL = strSQL & strSQLValues & ")"

            Try
                cmd.CommandText = strSQL
                cmd.ExecuteNonQuery()

            Catch dbex As Diagnostic.VistaDBException
                ' ErrorId 250 is handled as a duplicate account: a message box is shown, the SQL
                ' is logged, and an ApplicationException is thrown. Any other VistaDB error is
                ' logged with its SQL and wrapped with its ErrorId and LevelMessage.
                If dbex.ErrorId = 250 Then
                    MsgBox("Err in UpdateAccountRecord: Duplicate Account detected. This indicates you probably are using more than a single quickbooks file.  To continue, delete ALL of your account mappings and then refresh again")
                    modStandardFunctions.writeOutToLog(dbex, False, strSQL)
                    Throw New ApplicationException("Duplicate Account detected")
                Else
                    modStandardFunctions.writeOutToLog(dbex, False, strSQL)
                    Throw New ApplicationException("Err in UpdateAccountRecord: SQL error # " & dbex.ErrorId _
                                        & " Message " & dbex.LevelMessage, dbex)
                End If
            End Try

        Catch myappex As ApplicationException
            ' ApplicationExceptions from the inner handler pass through as they are; everything
            ' else is logged and wrapped once below, so callers only receive ApplicationException.
            Throw
        Catch myex As Exception
            modStandardFunctions.writeOutToLog(myex)
            Throw New ApplicationException("Err in UpdateAccountRecord: The update acccount program failed so the Chart of Accounts may be out of sync!" & vbCrLf _
                  & myex.Message & vbCrLf & myex.StackTrace, myex)
        Finally
            ' Runs on every path, including when Open itself failed.
            cn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites rows for inactive accounts only; no bulk delete runs first, and each account's own
    ''' delete-then-insert in UpdateAccountRecord replaces any existing row.
    ''' </summary>
    Public Sub UpdateListofInvalidAccounts(Optional ByVal stMTH As String = "")


        Dim SetRequest As QBFC13Lib.IMsgSetRequest = mQBFunctions.SetRequestObject(True, 13, 0)

        Dim oRRQ As QBFC13Lib.IAccountQuery = SetRequest.AppendAccountQueryRq

        ' asInactiveOnly limits the query to inactive accounts.
        oRRQ.ORAccountListQuery.AccountListFilter.ActiveStatus.SetValue(QBFC13Lib.ENActiveStatus.asInactiveOnly)

        Dim myresponse As QBFC13Lib.IMsgSetResponse = mQBFunctions.QBConnection.DoRequests(SetRequest)

        ''Trap Error Code
        Dim lQBErrorStruct As QBFC13Lib.IResponse = Nothing
        If Not QBFunctions.CheckQBResponseForErrors(myresponse, mQBFunctions.MyQuickBooksCountry, lQBErrorStruct) Then
            Dim lStatusCode As Integer
            Dim lStatusMessage As String
            Dim lStatusSeverity As String
            lStatusCode = lQBErrorStruct.StatusCode
            lStatusMessage = lQBErrorStruct.StatusMessage
            lStatusSeverity = lQBErrorStruct.StatusSeverity
            ' Unlike UpdateListofAccounts, status 1 gets no special case here, so an empty result
            ' for inactive accounts throws.
            If lStatusCode <> 0 Then
                Throw New Exception("Err in UpdateListofAccounts: QuickBooks has returned the following important error:" _
                                & vbCrLf & vbCrLf & "StatusCode: " & lStatusCode _
                                & vbCrLf & vbCrLf & "StatusMessage: " & lStatusMessage.Replace("""""", "<empty>") _
                                & vbCrLf & vbCrLf & "StatusSeverity: " & lStatusSeverity)
            End If
        Else
            Try

                ' False is handed on unchanged to UpdateAccountRecord for every account.
                ParseChartOfAccountsQueryRq(myresponse, False)
            Catch ex As Exception
                modStandardFunctions.writeOutToLog(ex)
                Throw
            Finally

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Uses the caller's connection and leaves it open; the match is on list ID alone with no
    ''' file-GUID filter, so a row from any file counts. Returns True when at least one row matches.
    ''' </summary>
    Public Function AccountListid_is_present(ByVal strAccountListid As String _
                                           , ByVal cn As VistaDBConnection) As Boolean
        Try

            Dim myCmd As New VistaDBCommand
            myCmd.Connection = cn
            myCmd.CommandText = "select * from tblaccounts where Accountlistid = @Accountlistid"
            myCmd.Parameters.AddWithValue("@Accountlistid", strAccountListid)
            ' Using closes the reader before the function returns, freeing the caller's connection
            ' for its next command.
            Using dr = myCmd.ExecuteReader

                If dr.HasRows Then
                    Return True
                Else
                    Return False
                End If
            End Using

        Catch dbex As VistaDB.Diagnostic.VistaDBException
            ' The log line rebuilds the query with the ID inline for readability; the command that
            ' ran was parameterized.
            modStandardFunctions.writeOutToLog(dbex, False, "select * from tblaccounts where Accountlistid = '" & strAccountListid & "'")
            Throw New ApplicationException("Err in AccountListid_is_present: SQL Error: " + dbex.Message.ToString)
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex)
            Throw New ApplicationException("Err in AccountListid_is_present: Error looking up account: " + ex.Message.ToString)
        End Try
    End Function


    ''' <summary>
    ''' Returns the account number passed in when there is no parent reference; otherwise it returns
    ''' the StandardAccountid stored on the parent's tblAccounts row, looked up by the parent's list
    ''' ID.
    ''' </summary>
    Public Function AccountStandardAccountid(ByRef objParentRef As QBFC13Lib.IQBBaseRef _
                                        , ByVal strAccountNumber As String) As String
        Dim strTmp As String = ""
        Dim cn As New Provider.VistaDBConnection(My.Settings.dsInformationWarehouse)
        Dim cmd As New Provider.VistaDBCommand

        If Not objParentRef Is Nothing Then
            Dim strParentid = objParentRef.ListID.GetValue.ToString
            Try
                cn.Open()
                cmd.Connection = cn
                cmd.CommandText = "Select * from tblaccounts where AccountListId = @AccountListId"
                cmd.Parameters.AddWithValue("@AccountListId", strParentid)

                Dim dr As Provider.VistaDBDataReader = cmd.ExecuteReader

                If dr.HasRows Then
                    Dim instance As Short = 0
                    Do While dr.Read
                        ' The second row read throws; that exception is caught by the general
                        ' handler below and wrapped again with its message and stack trace.
                        If instance > 0 Then
                            Throw New ApplicationException("Err in AccountStandardAccountid: Configuration error: the account " & objParentRef.ListID.GetValue.ToString & " returned duplicate values while looking for the standard account id.")

                        End If
                        ' With exactly one row, the trimmed StandardAccountid of that row is the
                        ' result.
                        strTmp = Trim(dr("StandardAccountid").ToString)
                        instance += 1
                    Loop
                Else
                    ' A parent missing from tblAccounts produces a string beginning "-99, "
                    ' followed by an explanation instead of an exception, so callers can tell it
                    ' apart by that prefix.
                    strTmp = "-99, The account " & objParentRef.FullName.GetValue.ToString & " is defined as a parent account but that account is not in the TELVERIX standard accounts list"
                End If
            Catch dbex As Diagnostic.VistaDBException
                modStandardFunctions.writeOutToLog(dbex, False, cmd.CommandText)
                Throw New ApplicationException("Err in AccountStandardAccountid: SQL Error looking up a standard account: " + dbex.Message.ToString, dbex)
            Catch ex As Exception
                modStandardFunctions.writeOutToLog(ex, False, cmd.CommandText)
                Throw New ApplicationException("Err in AccountStandardAccountid: Error looking up a standard account: " + ex.Message.ToString & vbCrLf & ex.StackTrace.ToString, ex)
            Finally
                If Not IsNothing(cmd) Then
                    cmd.Dispose()
                End If

                ' State 0 is ConnectionState.Closed, so only a connection that was opened gets
                ' closed.
                If Not cn.State = 0 Then
                    cn.Close()
                End If
            End Try
        Else
            strTmp = strAccountNumber
        End If

        Return strTmp
    End Function
    ''' <summary>
    ''' Checks the ID against tblStandardAccounts in the database named by the dsTmpFile setting,
    ''' not the warehouse used above; True when any row matches.
    ''' </summary>
    Public Function IsValidStandardAccountid(ByVal strAccountid As String) As Boolean
        Dim dr As Provider.VistaDBDataReader = Nothing
        Dim cn As New Provider.VistaDBConnection(My.Settings.dsTmpFile)
        Dim cmd As New Provider.VistaDBCommand
        Try
            cn.Open()
            cmd.Connection = cn
            cmd.CommandText = "select * from tblStandardAccounts where StandardAccountid = @StandardAccountid"
            cmd.Parameters.AddWithValue("@StandardAccountid", strAccountid)
            dr = cmd.ExecuteReader()

            ' HasRows is read before the Finally closes the reader, disposes the command and
            ' closes the connection.
            Return dr.HasRows

        Catch dbex As Diagnostic.VistaDBException
            modStandardFunctions.writeOutToLog(dbex, False, cmd.CommandText)
            Throw New ApplicationException("Err in IsValidStandardAccountid: SQL Error: " + dbex.Message.ToString)
        Catch ex As Exception
            modStandardFunctions.writeOutToLog(ex, False, cmd.CommandText)
            Throw New ApplicationException("Err in IsValidStandardAccountid: Error looking up account: " + ex.Message.ToString)
        Finally
            If Not IsNothing(dr) AndAlso Not dr.IsClosed Then
                dr.Close()
            End If

            cmd.Dispose()

            If Not cn.State = 0 Then
                cn.Close()
            End If
        End Try
    End Function


    ''' <summary>
    ''' Maps the account-type enum to a display label with spaces between words; any value not
    ''' listed returns " Invalid" with a leading space.
    ''' </summary>
    Public Function AccountType(ByRef objAccountType As QBFC13Lib.ENAccountType) As String
        Select Case objAccountType
            Case QBFC13Lib.ENAccountType.atAccountsPayable
                Return "Accounts payable"
            Case QBFC13Lib.ENAccountType.atAccountsReceivable
                Return "Accounts Receivable"
            Case QBFC13Lib.ENAccountType.atBank
                Return "Bank"
            Case QBFC13Lib.ENAccountType.atCostOfGoodsSold
                Return "Cost of Goods Sold"
            Case QBFC13Lib.ENAccountType.atCreditCard
                Return "Credit Card"
            Case QBFC13Lib.ENAccountType.atEquity
                Return "Equity"
            Case QBFC13Lib.ENAccountType.atExpense
                Return "Expense"
            Case QBFC13Lib.ENAccountType.atFixedAsset
                Return "Fixed Asset"
            Case QBFC13Lib.ENAccountType.atIncome
                Return "Income"
            Case QBFC13Lib.ENAccountType.atLongTermLiability
                Return "Long Term Liability"
            Case QBFC13Lib.ENAccountType.atOtherAsset
                Return "Other Asset"
            Case QBFC13Lib.ENAccountType.atOtherCurrentAsset
                Return "Other Current Asset"
            Case QBFC13Lib.ENAccountType.atOtherCurrentLiability
                Return "Other Current Liability"
            Case QBFC13Lib.ENAccountType.atOtherExpense
                Return "Other Expense"
            Case QBFC13Lib.ENAccountType.atOtherIncome
                Return "Other Income"
            Case Else
                Return " Invalid"
        End Select
    End Function
End Class
