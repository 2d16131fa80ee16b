' Copies rows for the active file from the information warehouse database into the VistaDB temp
' database, one sync method per table: tblItemInventoryAssemblyLine, tblItemGroups and
' tblItemGroupLine. Each sync method first reads the warehouse rows whose ActiveFileGuid matches
' getActiveGuid(), then deletes every row in the temp table, then inserts the rows one at a time,
' each built as literal SQL text. All three share the connection string in strTempdbDatasourceName
' and log the last statement they built before rethrowing. A reflection helper turns a list into a
' DataTable, and isQBRequired reads the QBRequired flag from tblModuleNames.
Imports System.Windows.Forms
Imports VistaDB
Imports VistaDB.Provider

Partial Module modDBFunctions

    Public Sub updateTmpTblItemInventoryAssemblyLine()
        Dim dt As DataTable
        Dim dr As DataRow
        Dim strUpdateText As String = ""
        Dim strExecuteText As String = ""
        Dim cnnVistaDB As New VistaDBConnection
        cnnVistaDB.ConnectionString = strTempdbDatasourceName
        Try
            ' Apostrophes in the GUID are doubled so they stay inside the quoted literal, e.g.
            ' ab'c becomes 'ab''c'.
            dt = getDatabaseRecords("Select * from tblItemInventoryAssemblyLine  where ActiveFileGuid = '" & Replace(getActiveGuid(), "'", "''") & "'", My.Settings.dsInformationWarehouse)

            'clear table
            ExecuteSqlinTempDB("Delete from tblItemInventoryAssemblyLine", "default")

            For Each dr In dt.Rows
                Dim strSqlseed As String = "Insert into tblItemInventoryAssemblyLine([ItemInventoryAssemblyListId], [ActiveFileGuid],[ItemInventoryAssemblyLineListId],[LineNbr],[FullName],[Quantity])"
                ' Every value, LineNbr and Quantity included, is written as a quoted string
                ' literal. The two key columns are escaped inline by doubling apostrophes, while
                ' the rest go through ic.
                strUpdateText = " values ('" & dr("ItemInventoryAssemblyListId").ToString.Replace("'", "''") & "','" & dr("ActiveFileGuid").ToString.Replace("'", "''") & "','" & ic(dr("ItemInventoryAssemblyLineListId").ToString) & "','" & ic(dr("LineNbr").ToString) & "','" & ic(dr("FullName").ToString) & "','" & ic(dr("Quantity").ToString) & "')"

                strExecuteText = strSqlseed & strUpdateText

                'execute the update here
                Using cmdToExecute As VistaDBCommand = New VistaDBCommand
                    cmdToExecute.Connection = cnnVistaDB
                    ' The connection is opened and closed around each single insert, so no
                    ' connection stays open between rows. Rows inserted before a failing one stay
                    ' in the table, since nothing here groups them in a transaction.
                    cnnVistaDB.Open()
                    cmdToExecute.CommandText = strExecuteText
                    cmdToExecute.ExecuteNonQuery()
                    cnnVistaDB.Close()
                End Using
            Next

        Catch ex As Exception
            ' strExecuteText holds the statement for the row that failed, or an empty string if
            ' the read or the delete failed before the first row was built.
            writeOutToLog(ex, False, strExecuteText)
            Throw ex
        Finally
            ' This closes the connection even when an insert throws between Open and Close.
            cnnVistaDB.Close()
            cnnVistaDB.Dispose()
        End Try
    End Sub

    Public Sub updateTmpTblItemGroups()
        Dim dt As DataTable
        Dim dr As DataRow
        Dim strUpdateText As String = ""
        Dim strExecuteText As String = ""
        Dim cnnVistaDB As New VistaDBConnection
        cnnVistaDB.ConnectionString = strTempdbDatasourceName
        Try
            ' Same read, clear and insert sequence as the assembly-line sync, here covering
            ' fourteen columns.
            dt = getDatabaseRecords("Select * from tblItemGroups  where ActiveFileGuid = '" & Replace(getActiveGuid(), "'", "''") & "'", My.Settings.dsInformationWarehouse)

            'clear table
            ExecuteSqlinTempDB("Delete from tblItemGroups", "default")

            For Each dr In dt.Rows
                Dim strSqlseed As String = "Insert into tblItemGroups([ItemGroupListId], [ActiveFileGuid],[EditSequence],[TimeCreated],[TimeModified], [isActive]  " &
  ",[Name],[BarCodeValue],[ItemDesc],[UOMListId],[UOMFullName],[IsPrintItemsInGroup],[SpecialItemType] ,[ExternalGUID])"
                ' TimeCreated, TimeModified and isActive are also sent as their ToString text
                ' inside quotes, so the temp database must accept that text form for those
                ' columns.
                strUpdateText = " values ('" & dr("ItemGroupListId").ToString.Replace("'", "''") & "','" & dr("ActiveFileGuid").ToString.Replace("'", "''") & "','" & ic(dr("EditSequence").ToString) & "','" & ic(dr("TimeCreated").ToString) & "','" & ic(dr("TimeModified").ToString) & "','" & dr("isActive").ToString.Replace("'", "''") & "','" &
 ic(dr("Name").ToString) & "','" & ic(dr("BarCodeValue").ToString) & "','" & ic(dr("ItemDesc").ToString) & "','" & ic(dr("UOMListId").ToString) & "','" & ic(dr("UOMFullName").ToString) & "','" &
 ic(dr("IsPrintItemsInGroup").ToString) & "','" & ic(dr("SpecialItemType").ToString) & "','" & ic(dr("ExternalGUID").ToString) & "')"

                strExecuteText = strSqlseed & strUpdateText

                'execute the update here
                Using cmdToExecute As VistaDBCommand = New VistaDBCommand
                    cmdToExecute.Connection = cnnVistaDB
                    cnnVistaDB.Open()
                    cmdToExecute.CommandText = strExecuteText
                    cmdToExecute.ExecuteNonQuery()
                    cnnVistaDB.Close()
                End Using
            Next

        Catch ex As Exception
            writeOutToLog(ex, False, strExecuteText)
            Throw ex
        Finally
            cnnVistaDB.Close()
            cnnVistaDB.Dispose()
        End Try
    End Sub


    Public Sub updateTmpTblItemGroupLine()
        Dim dt As DataTable
        Dim dr As DataRow
        Dim strUpdateText As String = ""
        Dim strExecuteText As String = ""
        Dim cnnVistaDB As New VistaDBConnection
        cnnVistaDB.ConnectionString = strTempdbDatasourceName
        Try
            ' Same sequence again, for tblItemGroupLine with six columns.
            dt = getDatabaseRecords("Select * from tblItemGroupLine  where ActiveFileGuid = '" & Replace(getActiveGuid(), "'", "''") & "'", My.Settings.dsInformationWarehouse)

            'clear table
            ExecuteSqlinTempDB("Delete from tblItemGroupLine", "default")

            For Each dr In dt.Rows
                Dim strSqlseed As String = "Insert into tblItemGroupLine([ItemGroupListId], [ActiveFileGuid],[ItemGroupLineListId],[FullName],[Quantity],[UOM])"
                strUpdateText = " values ('" & dr("ItemGroupListId").ToString.Replace("'", "''") & "','" & dr("ActiveFileGuid").ToString.Replace("'", "''") & "','" & ic(dr("ItemGroupLineListId").ToString) & "','" & ic(dr("FullName").ToString) & "','" & ic(dr("Quantity").ToString) & "','" & ic(dr("UOM").ToString) & "')"

                strExecuteText = strSqlseed & strUpdateText

                'execute the update here
                Using cmdToExecute As VistaDBCommand = New VistaDBCommand
                    cmdToExecute.Connection = cnnVistaDB
                    cnnVistaDB.Open()
                    cmdToExecute.CommandText = strExecuteText
                    cmdToExecute.ExecuteNonQuery()
                    cnnVistaDB.Close()
                End Using
            Next

        Catch ex As Exception
            writeOutToLog(ex, False, strExecuteText)
            Throw ex
        Finally
            cnnVistaDB.Close()
            cnnVistaDB.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Builds one column per field of T, named and typed after the field. An empty list gives a
    ''' table with those columns and no rows.
    ''' </summary>
    Public Function ConvertToDataTable(Of T)(ByVal list As IList(Of T)) As DataTable
        Dim table As New DataTable()
        ' GetFields returns only public fields, so properties are ignored. A type with only
        ' properties yields rows that have no columns.
        Dim fields() = GetType(T).GetFields()
        For Each field In fields
            table.Columns.Add(field.Name, field.FieldType)
        Next
        For Each item As T In list
            Dim row As DataRow = table.NewRow()
            For Each field In fields
                row(field.Name) = field.GetValue(item)
            Next
            table.Rows.Add(row)
        Next
        Return table
    End Function


    ''' <summary>
    ''' Returns True unless exactly one tblModuleNames row matches. In that case it returns that
    ''' row's QBRequired value.
    ''' </summary>
    Public Function isQBRequired(ByVal strFieldtoCheck As String, ByVal strValueToCheck As String) As Boolean
        Dim blReturnValue As Boolean = True
        Dim strSQLText As String = ""
        Try
            ' Only "MODULEID", in any letter case, matches on the moduleid column. Any other field
            ' name matches on FormName.
            If UCase(strFieldtoCheck) = "MODULEID" Then
                strSQLText = "SELECT  [ModuleID], QBRequired,LicenseByFile FROM [tblModuleNames]  where [moduleid] ='" & Replace(strValueToCheck, "'", "''") & "'"
            Else
                strSQLText = "SELECT  [ModuleID], QBRequired,LicenseByFile FROM [tblModuleNames]  where [FormName] ='" & Replace(strValueToCheck, "'", "''") & "'"
            End If

            Dim dt As DataTable = getDatabaseRecords(strSQLText, My.Settings.dsInformationWarehouse)
            If dt.Rows.Count = 1 Then
                ' CBool accepts text such as "True", "False", "1" or "0". An empty or null
                ' QBRequired gives empty text, which makes CBool throw, and the exception is
                ' logged and rethrown.
                blReturnValue = CBool(dt.Rows(0)("QBRequired").ToString)
            Else
                ' Both zero matches and duplicate matches fall back to True.
                Return True
            End If

            Return blReturnValue

        Catch ex As Exception
            writeOutToLog(ex, True)
            Throw ex
        End Try

    End Function

End Module
