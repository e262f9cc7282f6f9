Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0"),  _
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
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.PackageProvider")>  _
        Public Property PackageProvider() As String
            Get
                Return CType(Me("PackageProvider"),String)
            End Get
            Set
                Me("PackageProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source={0};Initial Catalog={1};Integrated Security=True;MultipleActiveResult"& _ 
            "Sets=True")>  _
        Public Property eRecordingClientConnectionString() As String
            Get
                Return CType(Me("eRecordingClientConnectionString"),String)
            End Get
            Set
                Me("eRecordingClientConnectionString") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.InstrumentsProvider")>  _
        Public Property InstrumentProvider() As String
            Get
                Return CType(Me("InstrumentProvider"),String)
            End Get
            Set
                Me("InstrumentProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.HistoryProvider")>  _
        Public Property HistoryProvider() As String
            Get
                Return CType(Me("HistoryProvider"),String)
            End Get
            Set
                Me("HistoryProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.RejectionsProvider")>  _
        Public Property RejectionProvider() As String
            Get
                Return CType(Me("RejectionProvider"),String)
            End Get
            Set
                Me("RejectionProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.StatusProvider")>  _
        Public Property StatusProvider() As String
            Get
                Return CType(Me("StatusProvider"),String)
            End Get
            Set
                Me("StatusProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source={0};Initial Catalog={1};User Id={2}; Password={3};MultipleActiveResultS"& _ 
            "ets=True")>  _
        Public Property eRecordingServerConnectionString() As String
            Get
                Return CType(Me("eRecordingServerConnectionString"),String)
            End Get
            Set
                Me("eRecordingServerConnectionString") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.VendorProvider")>  _
        Public Property VendorProvider() As String
            Get
                Return CType(Me("VendorProvider"),String)
            End Get
            Set
                Me("VendorProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=dbserver.example;Initial Catalog=docupro_sample;User Id=ServiceUser; Password=YOUR_PASSWORD"& _ 
            ";MultipleActiveResultSets=True")>  _
        Public Property TestServerConnection() As String
            Get
                Return CType(Me("TestServerConnection"),String)
            End Get
            Set
                Me("TestServerConnection") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=dbserver.example;Initial Catalog=docupro_sample;MultipleActiveResultSets=True")>  _
        Public Property TestClientConnection() As String
            Get
                Return CType(Me("TestClientConnection"),String)
            End Get
            Set
                Me("TestClientConnection") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.PackageXmlProvider")>  _
        Public Property PackageXmlProvider() As String
            Get
                Return CType(Me("PackageXmlProvider"),String)
            End Get
            Set
                Me("PackageXmlProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.NonPersistent.EndorsementProvider")>  _
        Public Property EndorsementProvider() As String
            Get
                Return CType(Me("EndorsementProvider"),String)
            End Get
            Set
                Me("EndorsementProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.OptionsSqlProvider")>  _
        Public Property OptionsProvider() As String
            Get
                Return CType(Me("OptionsProvider"),String)
            End Get
            Set
                Me("OptionsProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.ValidationActionProvider")>  _
        Public Property ValidationActionProvider() As String
            Get
                Return CType(Me("ValidationActionProvider"),String)
            End Get
            Set
                Me("ValidationActionProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.CheckoutProvider")>  _
        Public Property CheckoutProvider() As String
            Get
                Return CType(Me("CheckoutProvider"),String)
            End Get
            Set
                Me("CheckoutProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.DocumentsProvider")>  _
        Public Property DocumentProvider() As String
            Get
                Return CType(Me("DocumentProvider"),String)
            End Get
            Set
                Me("DocumentProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity")>  _
        Public Property ReceiptProvider() As String
            Get
                Return CType(Me("ReceiptProvider"),String)
            End Get
            Set
                Me("ReceiptProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.TransactionsProvider")>  _
        Public Property TransactionProvider() As String
            Get
                Return CType(Me("TransactionProvider"),String)
            End Get
            Set
                Me("TransactionProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.WorkflowProvider")>  _
        Public Property WorkflowProvider() As String
            Get
                Return CType(Me("WorkflowProvider"),String)
            End Get
            Set
                Me("WorkflowProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("ERecordingModule.DataAccess.Entity.ImageProvider")>  _
        Public Property ImagesProvider() As String
            Get
                Return CType(Me("ImagesProvider"),String)
            End Get
            Set
                Me("ImagesProvider") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property ApplicationId() As String
            Get
                Return CType(Me("ApplicationId"),String)
            End Get
            Set
                Me("ApplicationId") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.ERecordingModule.My.MySettings
            Get
                Return Global.ERecordingModule.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
