''' <summary>
''' Translates the name of a calling screen or job, matched case-insensitively, into flags saying
''' which lists to synchronise and whether to ask the user first. GetSyncData fills in the public
''' properties, which the caller reads afterwards. Nothing resets the flags before the Select, so a
''' second call on the same instance keeps flags set by the first. Names with no Case leave the
''' defaults.
''' </summary>
Public Class SyncData

	Public Property ApptoRun As String = ""
	Public Property Copy_to_Temp As Boolean = True

	Public Property askSync As Boolean = False
	Public Property askSyncTable As String = "LastQBAccountSync"
	''' <summary>
	''' It has no declared type, so it is Object; the Cases that touch it only set it to Nothing.
	''' </summary>
	Public Property syncObject = Nothing
	Public Property sAccounts As Boolean = False
	Public Property sCustomers As Boolean = False
	Public Property sItems As Boolean = False
	Public Property sVendors As Boolean = False
	Public Property sEmployees As Boolean = False
	Public Property sSalesReps As Boolean = False
	Public Property sCustom As Boolean = False
	Public Property sLocation As Boolean = False
	Public Property sContactVendor As Boolean = False
	Public Property sContactCustomer As Boolean = False
	Public Property sInventoryAdd As Boolean = False
	Public Property sBom As Boolean = False
	Public Property sBundleItems As Boolean = False
	Public Property sListofDeleted As Boolean = False


	Public Sub GetSyncData(ByVal pApptoRun As String)
		Try
			' UCase on both sides makes the match case-insensitive; for example, "FRMLOCATE"
			' selects the frmLocate Case.
			Select Case UCase(pApptoRun)
				' This Case matches but is empty, so this name keeps every default.
				Case UCase("frmPeerComparison")


				Case UCase("frmVetSynctoSQL")
					askSync = True
					askSyncTable = "LastQBAccountSync"
					sAccounts = True

				Case UCase("frmCPtoQB")
					sAccounts = True

				Case UCase("frmImportVBOJE")
					sAccounts = True

				Case UCase("frmTreeMaint")
					sAccounts = True

				Case UCase("frmExportSalesOrdersMain")
					sCustomers = True
					sSalesReps = True
					sItems = True

				Case UCase("frmImportFile")
					sAccounts = True
					sCustomers = True

				Case UCase("frmSyncFishyPOwQB")
					sVendors = True
					sCustomers = True
					sItems = True

				Case UCase("frmFishysync")
					Copy_to_Temp = True
					sVendors = True
					sCustomers = True
					sItems = True

				Case UCase("SyncQuickBooksLists")
					sListofDeleted = True
					sAccounts = True
					sCustom = True

				Case UCase("frmImportCatalog")
					syncObject = Nothing

				Case UCase("frmClubInvoices")
					sCustomers = True
					sItems = True
					sCustom = True

				Case UCase("frmExportShiptoAddresses")
					sCustomers = True

				Case UCase("frmePayments")
					sEmployees = True
					sAccounts = True
					sCustom = True

				Case UCase("QBCOA")
					sAccounts = True

				Case UCase("frmLocate")
					' This is the only Case that turns Copy_to_Temp off and the only one that
					' points askSyncTable at LastQBCustomerSync.
					Copy_to_Temp = False
					askSync = True
					askSyncTable = "LastQBCustomerSync"
					askSync = True
					sVendors = True
					sCustomers = True
					sItems = True
					sLocation = True
					sContactVendor = True
					sContactCustomer = True
					sInventoryAdd = True
					sBom = True
					sBundleItems = True
				Case Else
					syncObject = Nothing

			End Select
		Catch ex As Exception
			writeOutToLog(ex, True, "Error in GetSyncData...")
		End Try

	End Sub



End Class
