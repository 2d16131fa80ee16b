''' <summary>
''' Three independent lookups against the license server database. Each builds a SQL string and runs
''' it with getDatabaseRecordsSQL on License.strLicenseServerdsn. The first turns license GUIDs into
''' a filter clause, the second decides whether a customer counts as trial, and the third fetches an
''' activation code. Failures are written to writeOutToLog.
''' </summary>
Module modAuthorizations
    ''' <summary>
    ''' Returns a clause ready to append to another query, for example GUIDs a and b give " where
    ''' Sourcepk in ('a','b')". It returns an empty string when no rows match or FromWhere is not
    ''' "SERVER", so the caller's query is then unfiltered. On an exception it returns a message
    ''' text instead of a clause.
    ''' </summary>
    Public Function GetAuthorizedGUIDS(Optional ByVal iConsultantId As Integer = 0, Optional ByVal FromWhere As String = "SERVER") As String
        Dim strListOfGuids As String = ""
        Dim sql As String = ""
        Try
            'build list of guids we are allowed to access
            Select Case FromWhere
                Case "SERVER"
                    ' Zero selects the current customer's licenses; any other id selects the
                    ' licenses linked to that consultant.
                    If iConsultantId = 0 Then
                        sql = "SELECT distinct LicenseGuid from tblCustomerLicenses where Customerid = " & License.GetCustomerId
                    Else
                        sql = "SELECT distinct LicenseGuid from tblCustomerLicenses where licenseguid in (select licenseguid from tblConsultants where consultantid  = " & iConsultantId & ")"
                    End If
                    Dim dtLicenses As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, sql)
                    For Each DR In dtLicenses.Rows
                        If strListOfGuids = "" Then
                            strListOfGuids = " where  Sourcepk in ('" & DR("LicenseGuid").ToString & "'"
                        Else
                            strListOfGuids = strListOfGuids & ",'" & DR("LicenseGuid").ToString & "'"
                        End If
                    Next
                    ' The closing parenthesis is added only if the first GUID opened the list.
                    If strListOfGuids <> "" Then strListOfGuids = strListOfGuids & ")"
                Case Else
                    strListOfGuids = ""
            End Select

            Return strListOfGuids
        Catch ex As Exception
            writeOutToLog(ex, True, sql)
            Return "Error geting authozed GUIDS"
        End Try

    End Function

    ''' <summary>
    ''' Returns False as soon as any license outside modules C and Computer exists. Otherwise the
    ''' result is the customer's betaOnly flag.
    ''' </summary>
    Public Function CheckIfInTrial(iCustId As String) As Boolean
        Dim sql As String = "Select * FROM tblCustomerLicenses where moduleid  not in ('C','Computer') and Customerid = '" & Replace(iCustId, "'", "''") & "'"
        Dim dt As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, sql)
        If dt.Rows.Count <> 0 Then Return False


        'maybe in beta only
        sql = "Select betaOnly from tblCustomers where customerid = '" & Replace(iCustId, "'", "''") & "'"
        Dim Betadt As DataTable = Nothing
        Try
            Betadt = getDatabaseRecordsSQL(License.strLicenseServerdsn, sql)
            If Betadt.Rows.Count = 0 Then Return True 'if we do not know, we better say they are in beta only
            Return CBool(Betadt.Rows(0)("betaOnly"))
        Catch ex As Exception
            writeOutToLog(ex, True, "Error In CheckIfInTrial")
        End Try


        ' Reached only when the beta lookup throws.
        Return False
    End Function

    ''' <summary>
    ''' Maps the GUID type letter to a module id, and any other letter falls back to "2". Returns
    ''' "N/A" unless exactly one row matches, so duplicate rows also give "N/A".
    ''' </summary>
    Public Function lookupActivationCodeByGuidType(strGuid As String, strGuidType As String) As String

        Try
            Dim strModuleId As String
            Dim theSql As String
            Select Case strGuidType
                Case "P"
                    strModuleId = "22"
                Case "U"
                    strModuleId = "16"
                Case "Q"
                    strModuleId = "15"
                Case Else
                    strModuleId = "2"
            End Select

            theSql = "select activationcode from tblPartnerLicenses where moduleid = '" & strModuleId & "' and licenseGuid = '" & Replace(strGuid, "'", "''") & "'"
            Dim rawData As DataTable = getDatabaseRecordsSQL(License.strLicenseServerdsn, theSql)

            If rawData.Rows.Count = 1 Then
                Return rawData.Rows(0)("ActivationCode").ToString
            Else
                Return "N/A"
            End If
        Catch ex As Exception
            writeOutToLog(ex, True)
            ' Unlike the other functions, the error is logged and then still passed on to the
            ' caller.
            Throw ex
        End Try

    End Function

End Module
