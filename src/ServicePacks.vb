' Brings the local VistaDB database schema up to the latest service pack level, one step at a
' time. CheckForVersionUpdates reads the installed level from the CurrentVersion machine
' parameter, then loops, calling the RunSP update for the next level and advancing when it returns
' 0. Each update opens its own connection from the dsInformationWarehouse setting and checks the
' [database schema] catalog before changing anything. Each update returns 0 on success or -1 after
' logging an exception. The level is written back after every pass, so a failure leaves the last
' completed level stored, and the next run resumes from there.
Imports VistaDB.Provider
Module ServicePacks


	Public Function CheckForVersionUpdates() As Boolean
		Dim CurrVserion As String
		Try
			writeOutToLog("Check for version updates...")
			CurrVserion = GetSysParm("CurrentVersion", "MACHINE", "", False)

			writeOutToLog("User is currently running version: " & CurrVserion)
			Dim status As Boolean = False
			' The loop ends when an update returns nonzero or when the level has no Case. For
			' example, starting at "2", SP3, SP4 and SP5 run and the level reaches "5"; then Case
			' Else sets status and the loop exits.
			While Not status
				Select Case CurrVserion
					Case "1"
						' String plus Integer is numeric addition here, so level "1" logs 2 as the
						' target service pack.
						writeOutToLog("User is Updating SP: " & CurrVserion + 1)
						If RunSP2Update() = 0 Then
							' The level is held as a string, and this Integer converts implicitly
							' to "2", so the next pass matches Case "2".
							CurrVserion = 2
						Else
							status = True
						End If
					Case "2"
						writeOutToLog("User is Updating SP: " & CurrVserion + 1)
						If RunSP3Update() = 0 Then
							CurrVserion = 3
						Else
							status = True
						End If
					Case "3"
						writeOutToLog("User is Updating SP: " & CurrVserion + 1)
						If RunSP4Update() = 0 Then
							CurrVserion = 4
						Else
							status = True
						End If
					Case "4"
						writeOutToLog("User is Updating SP: " & CurrVserion + 1)
						If RunSP5Update() = 0 Then
							CurrVserion = 5
						Else
							status = True
						End If
					Case Else
						status = True
				End Select
				' This runs on every pass, including the last one. The stored level therefore
				' matches CurrVserion whether it advanced, stayed put after a failed update, or
				' was unrecognised.
				UpdateSysParms("MACHINE", "currentversion", CurrVserion, "Current Installed Service Pack")
			End While

			' True comes back even when an update stopped the loop with -1; only an exception
			' reaching the Catch yields False.
			Return True
		Catch ex As Exception
			writeOutToLog(ex, True, "(CheckForVersionUpdates) : Sorry! We have experienced an error trying to initialize the archive database. Running Version = " & CurrVserion)
			Return False
		End Try
	End Function
	Function RunSP2Update() As Integer
		Dim oConnection As New VistaDBConnection
		Dim retVal As Integer = 0
		Dim dtResults As New DataTable
		Try
			oConnection.ConnectionString = My.Settings.dsInformationWarehouse
			oConnection.Open()
			Dim strSQL As String
			Dim dtFilesInUse As New DataTable
			' The count query yields a single row, so the loop body runs once. Any existing
			' tblErrors is dropped first so the Create Table below cannot collide, and its rows
			' are discarded.
			dtFilesInUse = getDatabaseRecords("Select count(*) as cnt from [database schema] where typeid = 1 And name = 'tblErrors'", My.Settings.dsInformationWarehouse)
			For Each drow In dtFilesInUse.Rows
				If drow("cnt") <> 0 Then
					strSQL = "DROP TABLE [tblErrors]"
					Using Command As New VistaDBCommand(strSQL, oConnection)
						Command.CommandText = strSQL
						Command.ExecuteNonQuery()
					End Using
				End If

				strSQL = "Create Table tblErrors (
								[MachineGuid] [varchar](36) NOT NULL,
								[ErrorLogdate] [datetime] NOT NULL,
								[ErrorMsg] [varchar](max) NULL
						);"
				Using Command As New VistaDBCommand(strSQL, oConnection)
					Command.CommandText = strSQL
					Command.ExecuteNonQuery()
				End Using

				' With the key on machine plus timestamp, two errors logged by one machine at the
				' same datetime cannot both be stored.
				strSQL = "ALTER TABLE [tblErrors] ADD CONSTRAINT [Err_Primary Key] PRIMARY KEY ([MachineGuid],[ErrorLogdate]);"
				Using Command As New VistaDBCommand(strSQL, oConnection)
					Command.CommandText = strSQL
					Command.ExecuteNonQuery()
				End Using
			Next


		Catch ex As Exception
			retVal = -1
			writeOutToLog(ex, True, "Critical Error - unable to Run SP2 ")
		Finally
			' Finally closes the connection on both success and failure; retVal stays 0 unless the
			' Catch ran.
			oConnection.Close()
			oConnection.Dispose()
		End Try
		Return retVal
	End Function
	Function RunSP3Update() As Integer
		Dim oConnection As New VistaDBConnection
		Dim retVal As Integer = 0
		Dim dtResults As New DataTable
		Try
			oConnection.ConnectionString = My.Settings.dsInformationWarehouse
			oConnection.Open()
			Dim strSQL As String
			Dim dtFilesInUse As New DataTable
			' This drops lookup_AccountTypes only when it is present; nothing here recreates it.
			dtFilesInUse = getDatabaseRecords("Select count(*) as cnt from [database schema] where typeid = 1 And name = 'lookup_AccountTypes'", My.Settings.dsInformationWarehouse)
			For Each drow In dtFilesInUse.Rows
				If drow("cnt") <> 0 Then
					strSQL = "DROP TABLE [lookup_AccountTypes]"
					Using Command As New VistaDBCommand(strSQL, oConnection)
						Command.CommandText = strSQL
						Command.ExecuteNonQuery()
					End Using
				End If
			Next

		Catch ex As Exception
			retVal = -1
			writeOutToLog(ex, True, "Critical Error - unable to Run SP3 ")
		Finally
			oConnection.Close()
			oConnection.Dispose()
		End Try
		Return retVal
	End Function
	Function RunSP4Update() As Integer
		Dim oConnection As New VistaDBConnection
		Dim retVal As Integer = 0
		Dim dtResults As New DataTable
		' It is declared outside the Try so the Catch can log the last statement attempted.
		Dim strSQL As String
		Try
			oConnection.ConnectionString = My.Settings.dsInformationWarehouse
			oConnection.Open()

			Dim dtFilesInUse As New DataTable
			' This returns one row per catalog object named tblFilesInUse. If there are none, the
			' step changes nothing and still returns 0.
			dtFilesInUse = getDatabaseRecords("select objectid from [database schema] where name = 'tblFilesInUse'", My.Settings.dsInformationWarehouse)
			If dtFilesInUse.Rows.Count > 0 Then
				For Each drow In dtFilesInUse.Rows
					' A typeid 3 entry named QBCountry that references the table's objectid means
					' the columns already exist, so a rerun skips all three ALTERs and the
					' backfill.
					If getDatabaseRecords("Select * from [database schema] where typeid = 3 And name = 'QBCountry' and foreignReference = " & drow("objectid").ToString, My.Settings.dsInformationWarehouse).Rows.Count = 0 Then
						strSQL = "ALTER TABLE [tblFilesInUse] ADD [QBCountry] varchar(50) Default 'US'; "
						Using Command As New VistaDBCommand(strSQL, oConnection)
							Command.CommandText = strSQL
							Command.ExecuteNonQuery()
						End Using

						strSQL = "ALTER TABLE [tblFilesInUse] ADD [QBCurrency] VarChar(50) Default 'USD'; "
						Using Command As New VistaDBCommand(strSQL, oConnection)
							Command.CommandText = strSQL
							Command.ExecuteNonQuery()
						End Using

						strSQL = "ALTER TABLE [tblFilesInUse] ADD [IsSampleFile] BIT Default FALSE; "
						Using Command As New VistaDBCommand(strSQL, oConnection)
							Command.CommandText = strSQL
							Command.ExecuteNonQuery()
						End Using

						' Existing rows are set explicitly to US and USD. This statement runs
						' through ExecuteSqlInPermDB, not through oConnection.
						strSQL = "Update tblFilesInUse set QBCountry = 'US', QBCurrency = 'USD'"

						Call ExecuteSqlInPermDB(strSQL, False)
					End If
				Next
			End If


		Catch ex As Exception
			retVal = -1
			writeOutToLog(ex, True, "Critical Error - unable to Run SP4 " & vbCrLf &
			 strSQL)
		Finally
			oConnection.Close()
			oConnection.Dispose()
		End Try
		Return retVal
	End Function

	Function RunSP5Update() As Integer
		Dim oConnection As New VistaDBConnection
		Dim retVal As Integer = 0
		Dim dtResults As New DataTable
		Dim strSQL As String
		Try
			oConnection.ConnectionString = My.Settings.dsInformationWarehouse
			oConnection.Open()

			Dim dtFilesInUse As New DataTable
			dtFilesInUse = getDatabaseRecords("select objectid from [database schema] where name = 'tblAccounts'", My.Settings.dsInformationWarehouse)
			If dtFilesInUse.Rows.Count > 0 Then
				For Each drow In dtFilesInUse.Rows
					' AccountNumber is widened only when exactly one matching entry exists; zero
					' or several entries leave the column unchanged.
					If getDatabaseRecords("Select * from [database schema] where typeid = 3 And name = 'AccountNumber' and foreignReference = " & drow("objectid").ToString, My.Settings.dsInformationWarehouse).Rows.Count = 1 Then
						strSQL = "ALTER TABLE [tblAccounts] ALTER COLUMN AccountNumber VarChar(20);"
						Using Command As New VistaDBCommand(strSQL, oConnection)
							Command.CommandText = strSQL
							Command.ExecuteNonQuery()
						End Using

					End If
				Next
			End If


		Catch ex As Exception
			retVal = -1
			writeOutToLog(ex, True, "Critical Error - unable to Run SP5 " & vbCrLf & strSQL)
		Finally
			oConnection.Close()
			oConnection.Dispose()
		End Try
		Return retVal
	End Function
End Module
