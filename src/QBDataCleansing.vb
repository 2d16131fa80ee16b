''' <summary>
''' Picks one line from a five-line address, choosing it by how many leading lines are filled.
''' </summary>
Module QBDataCleansing
    Public Function ConvertQBaddressField(ByVal addline1 As String, ByVal addline2 As String, ByVal addline3 As String, ByVal addline4 As String, ByVal addline5 As String) As String
        Dim returnaddress As String = ""
        Dim qbaddresslinecnt As Int16

        If addline5 = "" Then
            qbaddresslinecnt = 4
        Else
            qbaddresslinecnt = 5
        End If
        If addline4 = "" Then
            qbaddresslinecnt = 3
        End If
        If addline3 = "" Then
            qbaddresslinecnt = 2
        End If
        If addline2 = "" Then
            qbaddresslinecnt = 1
        End If

        Select Case qbaddresslinecnt
            Case 1, 2

                returnaddress = addline1
            Case 3
                returnaddress = addline1
            Case 4
                returnaddress = addline2
            Case 5
                returnaddress = addline3

        End Select

        Return returnaddress
    End Function

End Module
