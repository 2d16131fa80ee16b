Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.5.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=C:\Users\xx\AppData\Roaming\DesktopToolkit\PC.dat")>  _
        Public Property dsInformationWarehouse() As String
            Get
                Return CType(Me("dsInformationWarehouse"),String)
            End Get
            Set
                Me("dsInformationWarehouse") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\ProgramData\BrameVel\logs")>  _
        Public Property BIGLogLocation() As String
            Get
                Return CType(Me("BIGLogLocation"),String)
            End Get
            Set
                Me("BIGLogLocation") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=C:\Users\xx\AppData\Roaming\DesktopToolkit\tmpData.dat")>  _
        Public Property dsTmpFile() As String
            Get
                Return CType(Me("dsTmpFile"),String)
            End Get
            Set
                Me("dsTmpFile") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("pctmpData.dat")>  _
        Public ReadOnly Property TmpDBName() As String
            Get
                Return CType(Me("TmpDBName"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PC.dat")>  _
        Public ReadOnly Property ArchiveDBName() As String
            Get
                Return CType(Me("ArchiveDBName"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1000")>  _
        Public ReadOnly Property IterationCount() As Integer
            Get
                Return CType(Me("IterationCount"),Integer)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\ProgramData\BrameVel\")>  _
        Public Property CommonDataFolder() As String
            Get
                Return CType(Me("CommonDataFolder"),String)
            End Get
            Set
                Me("CommonDataFolder") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("QBOConnection.xml")>  _
        Public Property SettingsXMLFileName() As String
            Get
                Return CType(Me("SettingsXMLFileName"),String)
            End Get
            Set
                Me("SettingsXMLFileName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("select ActiveFileGUID as sourcepk, Companyname  from Company")>  _
        Public Property SourcePKSQLStatement() As String
            Get
                Return CType(Me("SourcePKSQLStatement"),String)
            End Get
            Set
                Me("SourcePKSQLStatement") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("PROD")>  _
        Public Property DevMachine() As String
            Get
                Return CType(Me("DevMachine"),String)
            End Get
            Set
                Me("DevMachine") = value
            End Set
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Server=127.0.0.1,1;Database=ElveNixLicense;Uid=elvenix;Pwd=elvenix;Connection Timeout=10;")>  _
        Public ReadOnly Property LicenseServerdsn() As String
            Get
                Return CType(Me("LicenseServerdsn"),String)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("select  ActiveFileGuid, AccountListId , ParentRefListId , AccountNumber ,  AccountName " & _ 
            ", Accounttype , Balance, Active"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                  ,case Accounttype  when 'Income' then 'Income Statement'   " & _ 
            " when 'Expense' then 'Income Statement'  when 'OtherIncome' then 'Income Statemen" & _ 
            "t'"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                  when 'OtherExpense' then 'Income Statement'  when 'CostOfGoodsSold' the" & _ 
            "n 'Income Statement'  when 'Nonposting' then ''  else 'Balance Sheet'"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                  end as" & _ 
            " modelfilter from ChartofAccounts where ActiveFileGuid =")>  _
        Public Property SourceSqlStatement() As String
            Get
                Return CType(Me("SourceSqlStatement"),String)
            End Get
            Set
                Me("SourceSqlStatement") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.ObraLio.My.MySettings
            Get
                Return Global.ObraLio.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
