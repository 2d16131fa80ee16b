' Loads lookup tables that map one set of codes to another and checks values against them.
' fillValidations reads the province, state and country rows from the temporary data file into
' module-level two-column arrays. validateQBData then searches one of those arrays, so
' fillValidations must run first or every lookup returns "BAD". validateQBDataPair queries the
' database directly on each call instead of using an array.
Imports ObraLio.modStandardFunctions
Module modValidations

    ''' <summary>
    ''' Each array holds the source value in column 0 and its mapped value in column 1, and starts
    ''' with a single empty row.
    ''' </summary>
    Public vStates(0, 1) As String
    Public vCountries(0, 1) As String
    Public vShipTypes(0, 1) As String
    Public vShipVia(0, 1) As String
    Public vProvidences(0, 1) As String

    ''' <summary>
    ''' Returns False and stops at the first failed read, so any later list keeps its earlier
    ''' contents; a read that returns no rows also leaves its array unchanged.
    ''' </summary>
    Public Function fillValidations() As Boolean
        Dim dt As DataTable

        Try
            dt = Nothing

            dt = getDatabaseRecords("Select * from tbl_Values where validationName = 'CANPROV'", My.Settings.dsTmpFile)
            If dt.Rows.Count > 0 Then
                ' ReDim to (Count, 1) creates Count+1 rows, so the last row stays empty;
                ' validateQBData's loop bound excludes that row.
                ReDim vProvidences(dt.Rows.Count, 1)
                Dim ctr As Integer = 0
                For Each row As DataRow In dt.Rows
                    vProvidences(ctr, 0) = row.Item("valueQB").ToString
                    vProvidences(ctr, 1) = row.Item("valueDCL").ToString
                    ctr += 1
                Next

            End If
        Catch ex As Exception
            MsgBox("Error in fillValidations: " & vbCrLf & ex.Message & vbCrLf & "Unable to read Providences.")
            Return False
        End Try

        Try
            dt = Nothing

            dt = getDatabaseRecords("Select * from tbl_Values where validationName = 'STATES'", My.Settings.dsTmpFile)
            If dt.Rows.Count > 0 Then
                ReDim vStates(dt.Rows.Count, 1)
                Dim ctr As Integer = 0
                For Each row As DataRow In dt.Rows
                    vStates(ctr, 0) = row.Item("valueQB").ToString
                    vStates(ctr, 1) = row.Item("valueDCL").ToString
                    ctr += 1
                Next

            End If
        Catch ex As Exception
            MsgBox("Error in fillValidations: " & vbCrLf & ex.Message & vbCrLf & "Unable to read State Code Values.")
            Return False
        End Try

        Try
            dt = Nothing

            dt = getDatabaseRecords("Select * from tbl_Values where validationName = 'COUNTRIES'", My.Settings.dsTmpFile)
            If dt.Rows.Count > 0 Then
                ReDim vCountries(dt.Rows.Count, 1)
                Dim ctr As Integer = 0
                For Each row As DataRow In dt.Rows
                    vCountries(ctr, 0) = row.Item("valueQB").ToString
                    vCountries(ctr, 1) = row.Item("valueDCL").ToString
                    ctr += 1
                Next

            End If
        Catch ex As Exception
            MsgBox("Error in fillValidations: " & vbCrLf & ex.Message & vbCrLf & "Unable to read Country Values.")
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns column 1 of the first row whose column 0 equals vString, or "BAD" when there is no
    ''' match. Errors are shown and then rethrown to the caller.
    ''' </summary>
    Public Function validateQBData(ByVal vString As String, ByVal vArray(,) As String) As String
        Dim ctr As Integer = 0
        Dim fnd As Boolean = False
        Dim rString As String = "BAD"

        Try


            ' Length counts both columns, so Length/2 - 1 equals the number of loaded rows. With 3
            ' rows, ReDim gives 4 rows, Length 8, bound 3, and indexes 0 to 2 are scanned. The
            ' initial (0,1) array gives bound 0, so nothing is scanned.
            While ctr < (vArray.Length / 2 - 1) And fnd = False
                If vString = vArray(ctr, 0).ToString Then
                    rString = vArray(ctr, 1).ToString
                    fnd = True
                End If
                ctr += 1
            End While

            Return rString

        Catch ex As Exception
            MsgBox("Error in validateQBData: " & vbCrLf & ex.Message & vbCrLf & "Unable to Validate data.")
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns "GOOD" if tbl_valuePairs has at least one row matching the name and both values,
    ''' otherwise "BAD". Database errors are not caught here.
    ''' </summary>
    Public Function validateQBDataPair(ByVal strVName As String, ByVal strValue1 As String, ByVal strValue2 As String) As String
        Dim dt As DataTable
        Dim rString As String = "BAD"

        ' Each value passes through ic before it is concatenated into the SQL text.
        strVName = ic(strVName)
        strValue1 = ic(strValue1)
        strValue2 = ic(strValue2)
        dt = getDatabaseRecords("Select * from tbl_valuePairs where validationName = '" & strVName & "' and Value1 = '" & strValue1 & "' and value2 = '" & strValue2 & "'", My.Settings.dsTmpFile)

        If dt.Rows.Count > 0 Then
            rString = "GOOD"
        End If
        Return rString
    End Function

End Module
