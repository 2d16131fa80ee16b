''' <summary>
''' The hidden Check For Updates menu: compares the running version with the newest one in the
''' licence server's tblProductVersions.
''' </summary>
Module modAutoUpdate

    ''' <summary>
    ''' True when the running version is the newest one the licence server lists.
    ''' </summary>
    Public Function CheckUpdateRequirement(ByVal strRunningVersion As String) As Boolean
        Try
            Dim strNewest As String = ExecuteSqlScalar(License.strLicenseServerdsn, "Select max(pcversion) from tblProductVersions where product = 'ElveNix'")
            If strNewest = "" Then Return True
            Return New Version(strRunningVersion) >= New Version(strNewest)
        Catch ex As Exception
            writeOutToLog(ex, False, "Error in CheckUpdateRequirement")
            Return True
        End Try
    End Function

    ''' <summary>
    ''' No download address for the installer is known to the program, so nothing is downloaded and
    ''' the caller reports the failure.
    ''' </summary>
    Public Function DownLoadfilefromWeb(ByVal strVersion As String) As String
        writeOutToLog("No download location is known for the installer of version: " & strVersion)
        Return ""
    End Function
End Module
