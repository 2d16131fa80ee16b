''' <summary>
''' Shared process-wide settings and flags. They hold a constant name, a roaming data folder built
''' under the user's application-data folder, and Boolean and string switches. The switches start at
''' fixed defaults and any code can change them.
''' </summary>
Public Class GlobalVars
    Public Const strProductName As String = "ElveNix"
    Public Shared strRoamPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\DesktopToolkit"
    Public Shared isInternetValid As Boolean = True
    Public Shared strGuidForCompanyFile As String = ""
    Public Shared IsTesting As Boolean = False
    Public Shared IsLogging As Boolean = False
    Public Shared QBLogging As Boolean = False
    Public Shared restartMe As Boolean = False
    Public Shared isExistingInstall As Boolean = False
    Public Shared isAppClosing As Boolean = False
    Public Shared okToRunTransformation As Boolean = False
    Public Shared strEnv As String = ""

End Class
