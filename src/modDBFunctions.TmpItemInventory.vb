Imports VistaDB.Provider

Partial Module modDBFunctions

    ''' <summary>
    ''' Copies the active company file's tblItemInventory rows from the warehouse into the temp
    ''' database and replaces whatever the temp table held. One connection object serves the whole
    ''' run. It is opened and closed around each insert and disposed in Finally. Rows are written
    ''' one statement at a time, with no transaction around the loop.
    ''' </summary>
    Public Sub updateTmpTblItemInventory()
        Dim DR As DataRow
        ' strSQL holds the values clause and strSQL1 the full insert. Both are declared outside
        ' Try so the Catch below can log the last statement built.
        Dim strSQL As String = ""
        Dim strSQL1 As String = ""
        Dim s As VistaDBConnection = New VistaDBConnection
        s.ConnectionString = strTempdbDatasourceName
        Try
            Dim DT As DataTable
            ' Only rows whose ActiveFileGuid matches the active file are read from the warehouse.
            DT = getDatabaseRecords("Select * from tblItemInventory  where ActiveFileGuid = '" & getActiveGuid() & "'", My.Settings.dsInformationWarehouse)

            ' The delete runs after the read, so a failed read leaves the old temp rows in place.
            ' It has no file filter, so afterwards the table holds only the active file's rows, or
            ' none when the read returned no rows.
            ExecuteSqlinTempDB("Delete from tblItemInventory", "default")
            For Each DR In DT.Rows
                ' These 21 columns pair by position with the 21 values on the next line, so a
                ' column added or moved must change both lists at the same place.
                Dim strInsert As String = "Insert into tblItemInventory([ItemListId],[ActiveFileGUID],[EditSequence],[TimeCreated],[TimeModified],  [ItemInventoryAssemblyRefListId],[ItemInventoryAssemblyRefFullName],[ItemInventoryRefListid],[ItemInventoryRefFullName],  [InventorySiteListId],[InventorySiteFullName],[InventorySiteLocationsListId],[InventorySiteLocationFullName],  [ReorderLevel],[QuantityOnHand],[QuantityOnPurchaseOrders],[QuantityOnSalesOrders],[QuantityToBeBuiltByPendingBuildTxns],  [QuantityRequiredByPendingBuildTxns],[QuantityOnPendingTransfers],[AssemblyBuildPoint])"
                ' Every value is wrapped in quotes as a text literal, so conversion to each
                ' column's type is left to the temp database. ToString turns a DBNull into an
                ' empty string before ic is called.
                strSQL = " values ('" & ic(DR("ItemListId").ToString) & "','" & ic(DR("ActiveFileGuid").ToString) & "','" & ic(DR("EditSequence").ToString) & "','" & ic(DR("TimeCreated").ToString) & "','" & ic(DR("TimeModified").ToString) & "','" & ic(DR("ItemInventoryAssemblyRefListId").ToString) & "','" & ic(DR("ItemInventoryAssemblyRefFullName").ToString) & "','" & ic(DR("ItemInventoryRefListid").ToString) & "','" & ic(DR("ItemInventoryRefFullName").ToString) & "','" & ic(DR("InventorySiteListId").ToString) & "','" & ic(DR("InventorySiteFullName").ToString) & "','" & ic(DR("InventorySiteLocationsListId").ToString) & "','" & ic(DR("InventorySiteLocationFullName").ToString) & "','" & ic(DR("ReorderLevel").ToString) & "','" & ic(DR("QuantityOnHand").ToString) & "','" & ic(DR("QuantityOnPurchaseOrders").ToString) & "','" & ic(DR("QuantityOnSalesOrders").ToString) & "','" & ic(DR("QuantityToBeBuiltByPendingBuildTxns").ToString) & "','" & ic(DR("QuantityRequiredByPendingBuildTxns").ToString) & "','" & ic(DR("QuantityOnPendingTransfers").ToString) & "','" & ic(DR("AssemblyBuildPoint").ToString) & "')"
                strSQL1 = strInsert & strSQL
                Using Command As New VistaDBCommand
                    Command.Connection = s
                    ' The connection is reopened for every row. If an insert throws, it stays open
                    ' until Finally closes it.
                    s.Open()
                    Command.CommandText = strSQL1
                    Command.ExecuteNonQuery()
                    s.Close()
                End Using
            Next
        Catch ex As Exception
            ' strSQL1 holds the last insert built, or is empty when the read or delete failed, so
            ' the log shows which row stopped the copy. Rows inserted before the failure stay in
            ' the temp table.
            writeOutToLog(ex, False, strSQL1)
            Throw ex
        Finally
            s.Close()
            s.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same read, clear and insert pattern for tblInventorySite, reading only the
    ''' active file's rows.
    ''' </summary>
    Public Sub updateTmpTblInventorySites()
        Dim DR As DataRow
        Dim strSQL As String = ""
        Dim strSQL1 As String = ""
        Dim s As VistaDBConnection = New VistaDBConnection
        s.ConnectionString = strTempdbDatasourceName
        Try
            Dim DT As DataTable
            DT = getDatabaseRecords("Select * from tblInventorySite  where ActiveFileGuid = '" & getActiveGuid() & "'", My.Settings.dsInformationWarehouse)

            ' Clears every row in the temp table after the read succeeds. An empty read therefore
            ' leaves the table empty.
            ExecuteSqlinTempDB("Delete from tblInventorySite", "default")
            For Each DR In DT.Rows
                ' These 29 columns are matched by position with the 29 values built below.
                Dim strInsert As String = "Insert into tblInventorySite([InventorySiteListId],[ActiveFileGuid],[EditSequence],[TimeCreated],[TimeModified]," &
                "[isActive],[Name],[ParentSiteRefListId],[ParentSiteRefFullName],[IsDefaultSite],[SiteDesc] , [Contact], [Phone],[Fax],[Email],[SiteAddr1]," &
                "[SiteAddr2],[SiteAddr3],[SiteAddr4],[SiteAddr5],[SiteCity],[SiteState],[SitePostalCode] ,[SiteCountry],[SiteBlockAddr1]," &
                "[SiteBlockAddr2],[SiteBlockAddr3],[SiteBlockAddr4],[SiteBlockAddr5])"
                ' isActive and IsDefaultSite are concatenated without surrounding quotes, unlike
                ' every other value here. Their text goes into the statement as bare tokens, which
                ' the temp database must accept as literals for the insert to run.
                strSQL = " values ('" & ic(DR("InventorySiteListId").ToString) & "','" & ic(DR("ActiveFileGuid").ToString) & "','" & ic(DR("EditSequence").ToString) & "','" & ic(DR("TimeCreated").ToString) & "','" & ic(DR("TimeModified").ToString) & "'," &
                ic(DR("isActive").ToString) & ",'" & ic(DR("Name").ToString) & "','" & ic(DR("ParentSiteRefListId").ToString) & "','" & ic(DR("ParentSiteRefFullName").ToString) & "'," & ic(DR("IsDefaultSite").ToString) & ",'" & ic(DR("SiteDesc").ToString) & "','" & ic(DR("Contact").ToString) & "','" & ic(DR("Phone").ToString) & "','" & ic(DR("Fax").ToString) & "','" & ic(DR("Email").ToString) &
                "','" & ic(DR("SiteAddr1").ToString) & "','" & ic(DR("SiteAddr2").ToString) & "','" & ic(DR("SiteAddr3").ToString) & "','" & ic(DR("SiteAddr4").ToString) & "','" & ic(DR("SiteAddr5").ToString) & "','" & ic(DR("SiteCity").ToString) & "','" & ic(DR("SiteState").ToString) & "','" & ic(DR("SitePostalCode").ToString) & "','" & ic(DR("SiteCountry").ToString) &
                "','" & ic(DR("SiteBlockAddr1").ToString) & "','" & ic(DR("SiteBlockAddr2").ToString) & "','" & ic(DR("SiteBlockAddr3").ToString) & "','" & ic(DR("SiteBlockAddr4").ToString) & "','" & ic(DR("SiteBlockAddr5").ToString) & "')"
                strSQL1 = strInsert & strSQL
                Using Command As New VistaDBCommand
                    Command.Connection = s
                    s.Open()
                    Command.CommandText = strSQL1
                    Command.ExecuteNonQuery()
                    s.Close()
                End Using
            Next
        Catch ex As Exception
            ' The log gets the last insert text, and the exception is then rethrown so the caller
            ' sees that the copy stopped.
            writeOutToLog(ex, False, strSQL1)
            Throw ex
        Finally
            s.Close()
            s.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern for tblItemInventoryAssembly, and here every value, isActive
    ''' included, is sent as a quoted literal.
    ''' </summary>
    Public Sub updateTmpTblItemInventoryAssembly()
        Dim DR As DataRow
        Dim strSQL As String = ""
        Dim strSQL1 As String = ""
        Dim s As VistaDBConnection = New VistaDBConnection
        s.ConnectionString = strTempdbDatasourceName
        Try
            Dim DT As DataTable
            DT = getDatabaseRecords("Select * from tblItemInventoryAssembly  where ActiveFileGuid = '" & getActiveGuid() & "'", My.Settings.dsInformationWarehouse)

            ' Runs only after the read succeeds, and removes rows of every file, not just the
            ' active one.
            ExecuteSqlinTempDB("Delete from tblItemInventoryAssembly", "default")
            For Each DR In DT.Rows
                ' The vbTab pieces put tab characters inside the column list, where SQL reads them
                ' as whitespace. The 41 columns pair by position with the 41 values below.
                Dim strInsert As String = "Insert into tblItemInventoryAssembly([ItemInventoryAssemblyListId], [ActiveFileGuid],[EditSequence],[TimeCreated],[TimeModified], [isActive]  ," &
                "[Name],[FullName],[BarCodeValue],[ClassRefListId],[ClassRefFullName] , [ParentRefListId], [ParentRefFullName]," &
                "[SubLevel],[ManufacturerPartNumber],[UOMListId],[UOMFullName],[IsTaxIncluded],[SalesTaxCodeRefListId] ,[SalesTaxCodeRefFullName] ," &
                "[SalesDesc] ,[SalesPrice], [IncomeAccountRefListId],[IncomeAccountRefFullName] ,[PurchaseDesc] ,[PurchaseCost] ,[PurchaseTaxCodeRefListId] ," &
                "[PurchaseTaxCodeRefFullName] ," & vbTab & "[COGAccountRefListId] ,[COGAccountRefFullName] ,[PrefVendorRefListId] ,[PrefVendorRefFullName]," &
                "[AssetAccountRefListId] ,[AssetAccountRefFullName]," & vbTab & "[BuildPoint] ,[Max],[QuantityOnHand],[AverageCost], [QuantityOnOrder],[QuantityOnSalesOrder],[ExternalGUID])"
                strSQL = " values ('" & ic(DR("ItemInventoryAssemblyListId").ToString) & "','" & ic(DR("ActiveFileGuid").ToString) & "','" & ic(DR("EditSequence").ToString) & "','" & ic(DR("TimeCreated").ToString) & "','" & ic(DR("TimeModified").ToString) & "','" & ic(DR("isActive").ToString) & "','" &
                ic(DR("Name").ToString) & "','" & ic(DR("FullName").ToString) & "','" & ic(DR("BarCodeValue").ToString) & "','" & ic(DR("ClassRefListId").ToString) & "','" & ic(DR("ClassRefFullName").ToString) & "','" & ic(DR("ParentRefListId").ToString) & "','" & ic(DR("ParentRefFullName").ToString) & "','" & ic(DR("SubLevel").ToString) & "','" &
                ic(DR("ManufacturerPartNumber").ToString) & "','" & ic(DR("UOMListId").ToString) & "','" & ic(DR("UOMFullName").ToString) & "','" & ic(DR("IsTaxIncluded").ToString) & "','" & ic(DR("SalesTaxCodeRefListId").ToString) & "','" & ic(DR("SalesTaxCodeRefFullName").ToString) & "','" & ic(DR("SalesDesc").ToString) & "','" & ic(DR("SalesPrice").ToString) & "','" &
                ic(DR("IncomeAccountRefListId").ToString) & "','" & ic(DR("IncomeAccountRefFullName").ToString) & "','" & ic(DR("PurchaseDesc").ToString) & "','" & ic(DR("PurchaseCost").ToString) & "','" & ic(DR("PurchaseTaxCodeRefListId").ToString) & "','" & ic(DR("PurchaseTaxCodeRefFullName").ToString) & "','" & ic(DR("COGAccountRefListId").ToString) & "','" & ic(DR("COGAccountRefFullName").ToString) & "','" &
                ic(DR("PrefVendorRefListId").ToString) & "','" & ic(DR("PrefVendorRefFullName").ToString) & "','" & ic(DR("AssetAccountRefListId").ToString) & "','" & ic(DR("AssetAccountRefFullName").ToString) & "','" & ic(DR("BuildPoint").ToString) & "','" & ic(DR("Max").ToString) & "','" & ic(DR("QuantityOnHand").ToString) & "','" & ic(DR("AverageCost").ToString) & "','" &
                ic(DR("QuantityOnOrder").ToString) & "','" & ic(DR("QuantityOnSalesOrder").ToString) & "','" & ic(DR("ExternalGUID").ToString) & "')"
                ' strSQL1 is overwritten on each row, so at any failure it holds the statement for
                ' the row being inserted.
                strSQL1 = strInsert & strSQL
                Using Command As New VistaDBCommand
                    Command.Connection = s
                    s.Open()
                    Command.CommandText = strSQL1
                    Command.ExecuteNonQuery()
                    s.Close()
                End Using
            Next
        Catch ex As Exception
            writeOutToLog(ex, False, strSQL1)
            Throw ex
        Finally
            ' Runs on success and failure alike, so the connection is released even when an insert
            ' throws partway through the loop.
            s.Close()
            s.Dispose()
        End Try
    End Sub


End Module
