Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.5.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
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
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/CaseSI.asmx")>  _
        Public ReadOnly Property CalleRa_Case_CaseSI() As String
            Get
                Return CType(Me("CalleRa_Case_CaseSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/CasePartiesSi.asmx")>  _
        Public ReadOnly Property CalleRa_CaseParties_CasePartiesSI() As String
            Get
                Return CType(Me("CalleRa_CaseParties_CasePartiesSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/CaseSubmissionSI.asmx")>  _
        Public ReadOnly Property CalleRa_CaseSubmission_CaseSubmissionSI() As String
            Get
                Return CType(Me("CalleRa_CaseSubmission_CaseSubmissionSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/DecisionSI.asmx")>  _
        Public ReadOnly Property CalleRa_Decision_DecisionSI() As String
            Get
                Return CType(Me("CalleRa_Decision_DecisionSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/DocumentSI.asmx")>  _
        Public ReadOnly Property CalleRa_Document_DocumentSI() As String
            Get
                Return CType(Me("CalleRa_Document_DocumentSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/FinancialSI.asmx")>  _
        Public ReadOnly Property CalleRa_Financial_FinancialSI() As String
            Get
                Return CType(Me("CalleRa_Financial_FinancialSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/MeetingSI.asmx")>  _
        Public ReadOnly Property CalleRa_Meeting_MeetingSI() As String
            Get
                Return CType(Me("CalleRa_Meeting_MeetingSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/MotionSI.asmx")>  _
        Public ReadOnly Property CalleRa_Motion_MotionSI() As String
            Get
                Return CType(Me("CalleRa_Motion_MotionSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/OptionalSubmissionsSI.asm"& _ 
            "x")>  _
        Public ReadOnly Property CalleRa_OptionalSubmissions_OptionalSubmissionsSI() As String
            Get
                Return CType(Me("CalleRa_OptionalSubmissions_OptionalSubmissionsSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/PleasListSI.asmx")>  _
        Public ReadOnly Property CalleRa_PleasList_PleasListSI() As String
            Get
                Return CType(Me("CalleRa_PleasList_PleasListSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/PowerOfAttorneySI.asmx")>  _
        Public ReadOnly Property CalleRa_PowerOfAttorney_PowerOfAttorneySI() As String
            Get
                Return CType(Me("CalleRa_PowerOfAttorney_PowerOfAttorneySI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/SystemTableSI.asmx")>  _
        Public ReadOnly Property CalleRa_SystemTables_SystemTableSI() As String
            Get
                Return CType(Me("CalleRa_SystemTables_SystemTableSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Pub\NetData.mdb;Persist"& _ 
            " Security Info=True")>  _
        Public ReadOnly Property NetDataConnectionString1() As String
            Get
                Return CType(Me("NetDataConnectionString1"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("https://secure.court.gov.il/NGCS.SoftwareCompaniesInterfaces.SI/ProtocolListSi.asmx")>  _
        Public ReadOnly Property CalleRa_ProtocolList_ProtocolListSI() As String
            Get
                Return CType(Me("CalleRa_ProtocolList_ProtocolListSI"),String)
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1049, 548")>  _
        Public Property DocumentSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("DocumentSize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("DocumentSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>  _
        Public Property DocumentLocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("DocumentLocation"),Global.System.Drawing.Point)
            End Get
            Set
                Me("DocumentLocation") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0, 0")>  _
        Public Property SittingLocation() As Global.System.Drawing.Point
            Get
                Return CType(Me("SittingLocation"),Global.System.Drawing.Point)
            End Get
            Set
                Me("SittingLocation") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1049, 548")>  _
        Public Property SittingSize() As Global.System.Drawing.Size
            Get
                Return CType(Me("SittingSize"),Global.System.Drawing.Size)
            End Get
            Set
                Me("SittingSize") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As My.MySettings
            Get
                Return My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
