Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property App_Name() As String
            Get
                Return ResourceManager.GetString("App_Name", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property btn_Cancel() As String
            Get
                Return ResourceManager.GetString("btn_Cancel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property btn_Set() As String
            Get
                Return ResourceManager.GetString("btn_Set", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property key() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("key", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
        
        Friend ReadOnly Property Num_Workers() As String
            Get
                Return ResourceManager.GetString("Num_Workers", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Another_Instance_Running() As String
            Get
                Return ResourceManager.GetString("str_Another_Instance_Running", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_AppExitFailure() As String
            Get
                Return ResourceManager.GetString("str_AppExitFailure", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Busy_Workers_Msg() As String
            Get
                Return ResourceManager.GetString("str_Busy_Workers_Msg", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Busy_Workers_Title() As String
            Get
                Return ResourceManager.GetString("str_Busy_Workers_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_ButIsCurrently() As String
            Get
                Return ResourceManager.GetString("str_ButIsCurrently", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_CannotOpenFile() As String
            Get
                Return ResourceManager.GetString("str_CannotOpenFile", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_CannotOpenT3DFile() As String
            Get
                Return ResourceManager.GetString("str_CannotOpenT3DFile", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_ComputerDomainCalled() As String
            Get
                Return ResourceManager.GetString("str_ComputerDomainCalled", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Couldnt_change_Startup_mode() As String
            Get
                Return ResourceManager.GetString("str_Couldnt_change_Startup_mode", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_CouldntSendHeartbeat() As String
            Get
                Return ResourceManager.GetString("str_CouldntSendHeartbeat", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_CouldntStartWorker() As String
            Get
                Return ResourceManager.GetString("str_CouldntStartWorker", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_CreatedAWorker() As String
            Get
                Return ResourceManager.GetString("str_CreatedAWorker", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_DaylightCalcFailedBecause() As String
            Get
                Return ResourceManager.GetString("str_DaylightCalcFailedBecause", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Encryption_Bubble_text() As String
            Get
                Return ResourceManager.GetString("str_Encryption_Bubble_text", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_ErrCheckAlreadyRunning() As String
            Get
                Return ResourceManager.GetString("str_ErrCheckAlreadyRunning", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_EventLogCreationFailed() As String
            Get
                Return ResourceManager.GetString("str_EventLogCreationFailed", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Exit() As String
            Get
                Return ResourceManager.GetString("str_Exit", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_FailedToStopWorkerBecause() As String
            Get
                Return ResourceManager.GetString("str_FailedToStopWorkerBecause", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Following_Probs_Identified() As String
            Get
                Return ResourceManager.GetString("str_Following_Probs_Identified", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Forbidden() As String
            Get
                Return ResourceManager.GetString("str_Forbidden", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Key_Update_Pending() As String
            Get
                Return ResourceManager.GetString("str_Key_Update_Pending", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_KeyOnThisAccountIs() As String
            Get
                Return ResourceManager.GetString("str_KeyOnThisAccountIs", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_name() As String
            Get
                Return ResourceManager.GetString("str_name", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Network_Adapter_Changed() As String
            Get
                Return ResourceManager.GetString("str_Network_Adapter_Changed", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_No_Admin() As String
            Get
                Return ResourceManager.GetString("str_No_Admin", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_No_Network_Adapters() As String
            Get
                Return ResourceManager.GetString("str_No_Network_Adapters", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_NOIPV6() As String
            Get
                Return ResourceManager.GetString("str_NOIPV6", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_NoJobs() As String
            Get
                Return ResourceManager.GetString("str_NoJobs", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_NotAllowed() As String
            Get
                Return ResourceManager.GetString("str_NotAllowed", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_OK() As String
            Get
                Return ResourceManager.GetString("str_OK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_PolicyValueIs() As String
            Get
                Return ResourceManager.GetString("str_PolicyValueIs", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_ProbCheckLicense() As String
            Get
                Return ResourceManager.GetString("str_ProbCheckLicense", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Require() As String
            Get
                Return ResourceManager.GetString("str_Require", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Run_Startup() As String
            Get
                Return ResourceManager.GetString("str_Run_Startup", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Security_Key() As String
            Get
                Return ResourceManager.GetString("str_Security_Key", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Self_Tests_Problem() As String
            Get
                Return ResourceManager.GetString("str_Self_Tests_Problem", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Senders() As String
            Get
                Return ResourceManager.GetString("str_Senders", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Service_Start_Mode() As String
            Get
                Return ResourceManager.GetString("str_Service_Start_Mode", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Status() As String
            Get
                Return ResourceManager.GetString("str_Status", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_TasWorkerSecKey() As String
            Get
                Return ResourceManager.GetString("str_TasWorkerSecKey", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Tests_passed() As String
            Get
                Return ResourceManager.GetString("str_Tests_passed", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Troubleshoot() As String
            Get
                Return ResourceManager.GetString("str_Troubleshoot", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_UnexpectedProblemCheckingStartMode() As String
            Get
                Return ResourceManager.GetString("str_UnexpectedProblemCheckingStartMode", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Unhandled_Exception() As String
            Get
                Return ResourceManager.GetString("str_Unhandled_Exception", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_UnsuitableKey() As String
            Get
                Return ResourceManager.GetString("str_UnsuitableKey", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Worker() As String
            Get
                Return ResourceManager.GetString("str_Worker", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Worker_Started() As String
            Get
                Return ResourceManager.GetString("str_Worker_Started", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_WorkerBusyTitle() As String
            Get
                Return ResourceManager.GetString("str_WorkerBusyTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_WorkerDestroyed() As String
            Get
                Return ResourceManager.GetString("str_WorkerDestroyed", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property str_Workers_Busy() As String
            Get
                Return ResourceManager.GetString("str_Workers_Busy", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property strKeyRequirements() As String
            Get
                Return ResourceManager.GetString("strKeyRequirements", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property title_SetNumWorkers() As String
            Get
                Return ResourceManager.GetString("title_SetNumWorkers", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property TrayIcon() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("TrayIcon", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
