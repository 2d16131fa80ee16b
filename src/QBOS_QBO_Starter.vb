' Holds the settings model and startup helpers for a QuickBooks Online starter application.
' AppSettings reads and writes its company list (QBFileInfo) and entity mappings (StarterEntity)
' as an XML file through XmlSerializer, and GetQBFile looks up one company by id. QBOConnection
' chooses the client credentials and API base URL from the DevMachine setting and writes the
' environment name into the module's shared qboEnvironment field. The module keeps the shared
' state, including the settings file path that the AppSettings(sharedFolder) constructor sets, and
' EstablishFoldersAndFiles resolves and creates the data folder.
Imports System.IO

Public Class QBOStarterClassHelper

    ''' <summary>
    ''' Root object for XmlSerializer, which needs the public parameterless constructor and the
    ''' read/write list properties to rebuild it.
    ''' </summary>
    Public Class AppSettings
        Property QBFileInfoList As List(Of QBFileInfo)
        Property TreezEntitySettings As List(Of StarterEntity)


        ''' <summary>
        ''' Default Settings
        ''' </summary>
        Public Sub New()
            QBFileInfoList = New List(Of QBFileInfo)
            TreezEntitySettings = New List(Of StarterEntity)
        End Sub

        ''' <summary>
        ''' Initialize New Settings by retrieving the XML Config file or generated defaults
        ''' </summary>
        Public Sub New(sharedFolder As String)
            ' Chaining to the default constructor leaves both lists non-null even when no file is
            ' found or nothing can be read.
            Me.New()
            ' Retrieves the Application Level Settings XML file
            Dim settings As New AppSettings
            ' Sets the module's shared path as a side effect, e.g. sharedFolder "C:\Data" gives
            ' "C:\Data\QBO Starter.XML".
            QBOStarterMethodHelper.strXMLAppSettingsFullFileName = System.IO.Path.Combine(sharedFolder, QBOStarterMethodHelper.QBXMLName & ".XML")
            If System.IO.File.Exists(QBOStarterMethodHelper.strXMLAppSettingsFullFileName) Then
                settings = Deserialize(Of AppSettings)(QBOStarterMethodHelper.strXMLAppSettingsFullFileName)
            End If

            ' With no file, settings is still the fresh default, so its empty lists are copied;
            ' when Deserialize returns Nothing the lists from Me.New stay.
            If settings IsNot Nothing Then
                QBFileInfoList = settings.QBFileInfoList
                TreezEntitySettings = settings.TreezEntitySettings
            End If

        End Sub

        Public Sub Save(PathAndFile As String)

            Try
                ' Any existing file is removed before writing, and a failure is rethrown as a new
                ' exception carrying only the inner message.
                If System.IO.File.Exists(PathAndFile) Then
                    System.IO.File.Delete(PathAndFile)
                End If
                Serialize(Of AppSettings)(Me, PathAndFile)
            Catch ex As Exception
                Throw New Exception("Error saving the updated Settings data: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Writes indented XML; CloseOutput makes Close also release the file stream that
        ''' XmlWriter.Create opened for the path.
        ''' </summary>
        Private Sub Serialize(Of T)(obj As T, sConfigFilePath As String)

            Dim serializer As New Xml.Serialization.XmlSerializer(GetType(T))
            Dim settings As New Xml.XmlWriterSettings
            settings.Indent = True
            settings.CloseOutput = True
            Dim writer As System.Xml.XmlWriter = Xml.XmlWriter.Create(sConfigFilePath, settings)
            serializer.Serialize(writer, obj)
            writer.Flush()
            writer.Close()
        End Sub

        ''' <summary>
        ''' The parameter is a file path, not XML text. CanDeserialize checks that the root element
        ''' matches what the serializer expects for T; on a mismatch the result is Nothing instead
        ''' of an exception.
        ''' </summary>
        Private Function Deserialize(Of T)(ByVal xml As String) As T
            Dim s As New Xml.Serialization.XmlSerializer(GetType(T))
            Using fs As New IO.FileStream(xml, IO.FileMode.Open)
            Dim reader As New System.Xml.XmlTextReader(fs)
            ' With no resolver, external resources referenced by the file are not fetched.
            reader.XmlResolver = Nothing
            If s.CanDeserialize(reader) Then
                Dim obj As T = DirectCast(s.Deserialize(reader), T)
                reader.Close()
                Return DirectCast(obj, T)
            Else
                reader.Close()
                Return Nothing
            End If
            End Using
        End Function

        ''' <summary>
        ''' Returns an empty default QBFileInfo (Id Nothing, blank strings, Active True) when qbID
        ''' is Guid.Empty or when the count of matches is not exactly one, so zero or duplicate ids
        ''' both give the default.
        ''' </summary>
        Public Function GetQBFile(qbID As Guid) As QBFileInfo
            Dim file As New QBFileInfo
            If qbID <> Guid.Empty Then
                Dim q = From f In _qbFileInfoList
                        Where f.Id =
                    qbID
                If q.Count = 1 Then
                    file = q.Single
                End If
            End If
            Return file
        End Function
    End Class

    ''' <summary>
    ''' Defaults let a freshly created record, such as the one GetQBFile returns on no match,
    ''' serialize without null strings.
    ''' </summary>
    Public Class QBFileInfo
        Property Id As Guid? = Nothing
        Property QBCompanyname As String = ""
        Property QBPathOrRealm As String = ""
        Property QBVersion As String = ""
        Property Active As Boolean = True
        Property AuthTicket As String = ""
        Property RefreshToken As String = ""
    End Class

    Public Class StarterEntity
        Property Id As Guid?
        Property EntityName As String
        Property QBFullFileName As String
        Property QBORealmID As String
        Property QBClassID As String
    End Class

    Public Class QBOConnection
        Property ClientID As String
        Property ClientSecret As String
        Property RedirectURL As String
        Property QueryBaseURL As String

        ''' <summary>
        ''' Initialize The Connection Info
        ''' </summary>
        Public Sub New()
            ' DevMachine is compared case-insensitively through ToUpper; "PROD" and "UAT" both use
            ' the production endpoint and environment, while any other value, including an empty
            ' one, selects the sandbox.
            Select Case My.Settings.DevMachine.ToUpper
                Case "PROD"
                    ClientID = "YOUR_PRODUCTION_CLIENT_ID"
                    ClientSecret = "YOUR_PRODUCTION_CLIENT_SECRET"
                    qboEnvironment = "Production"
                    QueryBaseURL = "https://quickbooks.api.intuit.com/"
                Case "UAT"
                    ClientID = "YOUR_PRODUCTION_CLIENT_ID"
                    ClientSecret = "YOUR_PRODUCTION_CLIENT_SECRET"
                    qboEnvironment = "Production"
                    QueryBaseURL = "https://quickbooks.api.intuit.com/"
                Case Else
                    ClientID = "YOUR_SANDBOX_CLIENT_ID"
                    ClientSecret = "YOUR_SANDBOX_CLIENT_SECRET"
                    qboEnvironment = "Sandbox"
                    ' This Service Root URL applies to Sandbox company
                    QueryBaseURL = "https://sandbox-quickbooks.api.intuit.com/" ' For IPP in Sandbox mode
            End Select

            ' The redirect address is the same in every environment.
            RedirectURL = "https://www.redirect-host.example"
        End Sub

    End Class

End Class

''' <summary>
''' Shared state used across the application; fields stay unset until the constructors and
''' EstablishFoldersAndFiles above assign them.
''' </summary>
Module QBOStarterMethodHelper
    Public QBApp As String = "QBO Starter"
    Public QBXMLName As String = "QBO Starter"
    Public qboConnection As QBOStarterClassHelper.QBOConnection
    Public qboEnvironment As String
    ' Base Folder Structure where all Settings files will reside
    Public ActiveQBORealmID As String
    Public qbPathAndFileName As String
    Public baseFolder As String
    Public appFolder As String
    Public appSharedUNCLocation As String
    Public strXMLAppSettingsFullFileName As String
    Public appSettings As QBOStarterClassHelper.AppSettings
    Public ESE_URL As String
    Public isQBOSandbox As Boolean = False

    ''' <summary>
    ''' Compare all Public Properties of two classes and Return True if they are all equal
    ''' </summary>
    Public Function CompareObjects(source1 As Object, source2 As Object, Optional excludeList As List(Of String) = Nothing) As Boolean
        ' If both arguments are Nothing, the loop is skipped and the result stays True. If only one is, the result is False.
        Dim isMatch As Boolean = True

        Try
            If source1 IsNot Nothing AndAlso source2 IsNot Nothing Then
                If excludeList Is Nothing Then
                    excludeList = New List(Of String)
                End If
                For Each prop In source1.GetType.GetProperties
                    Dim propertyName As String = prop.Name
                    If Not excludeList.Contains(propertyName) Then
                        ' Key/value properties are compared by Key and by Value separately; the
                        ' first differing property stops the loop.
                        If prop.PropertyType.Name.ToString.Contains("KeyValuePair") Then
                            If Not (prop.GetValue(source1).Key <> prop.GetValue(source2).Key Or
                        prop.GetValue(source1).Value <> prop.GetValue(source2).Value) Then
                                Continue For
                            Else
                                isMatch = False
                                Exit For
                            End If


                        ElseIf prop.PropertyType.Name = "KVP" Then
                            If Not (prop.GetValue(source1).Key <> prop.GetValue(source2).Key Or
                        prop.GetValue(source1).Value <> prop.GetValue(source2).Value) Then
                                Continue For
                            Else
                                isMatch = False
                                Exit For
                            End If
                        ElseIf prop.GetValue(source1) <> prop.GetValue(source2) Then
                            isMatch = False
                            Exit For
                        End If
                    End If
                Next
            ElseIf source1 IsNot Nothing OrElse source2 IsNot Nothing Then
                isMatch = False
            End If
        Catch ex As Exception
            isMatch = False
        End Try

        Return isMatch
    End Function

    ''' <summary>
    ''' On first run the folder becomes CommonApplicationData\CompanyName\ProductName and is saved
    ''' to the user settings; later runs use the stored path for both baseFolder and appFolder.
    ''' </summary>
    Public Sub EstablishFoldersAndFiles()
        ' Create Base QuickBooks Managed folder path in %CommonApplication%
        If My.Settings.CommonDataFolder Is Nothing OrElse String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
            baseFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
                                    My.Application.Info.CompanyName)
            appFolder = Path.Combine(baseFolder, My.Application.Info.ProductName)
            My.Settings.CommonDataFolder = appFolder
            My.Settings.Save()
        Else
            baseFolder = My.Settings.CommonDataFolder
            appFolder = My.Settings.CommonDataFolder
        End If


        ' Both folders are created when missing; when they are the same path, the second check
        ' finds the folder already present.
        If Not String.IsNullOrEmpty(My.Settings.CommonDataFolder) Then
            If Not My.Computer.FileSystem.DirectoryExists(baseFolder) Then
                My.Computer.FileSystem.CreateDirectory(baseFolder)
            End If
            If Not My.Computer.FileSystem.DirectoryExists(appFolder) Then
                My.Computer.FileSystem.CreateDirectory(appFolder)
            End If

        End If
    End Sub

End Module

Public Class frmLocate
End Class
