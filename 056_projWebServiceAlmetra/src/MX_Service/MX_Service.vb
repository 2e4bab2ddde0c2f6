' Client side of a WCF SOAP service with two operations: two request data contracts, an item
' record, two enums, the service contract and its proxy. A caller fills a
' MachiningCenterReportItemsOrRemnantsDoneRequest with an array of MachiningCenterItemDone
' entries, or fills a MachiningCenterReportRunningModeRequest, and passes it to the matching
' method of InterfacesMachiningCenterToMx02Client, which gives it to the WCF channel to serialize
' and send. Each data class keeps its values in private backing fields, and its setters raise
' PropertyChanged only when the new value differs. Contract names, namespaces and action URIs must
' match the service's exactly, or the service cannot match the messages.
Option Strict On
Option Explicit On


Namespace MX_Service
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="MachiningCenterReportItemsOrRemnantsDoneRequest", [Namespace]:="http://schemas.datacontract.org/2004/07/Mx.Broker.Std.Request.Interface.Machin"& _ 
        "ingCenter02"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class MachiningCenterReportItemsOrRemnantsDoneRequest
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds XML members the DataContractSerializer read but could not map to a property, so
        ''' they are written back when this object is sent again. NonSerialized keeps this field out
        ''' of binary serialization only.
        ''' </summary>
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization accept a stream that lacks this field. The
        ''' array is stored as given, without a copy.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ItemsField() As MachiningCenterItemDone
        
        ''' <summary>
        ''' Nullable, so Nothing is a valid value here, unlike the non-nullable fields in the item
        ''' class.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StationField As Global.System.Nullable(Of Integer)
        
        ''' <summary>
        ''' The setter raises no PropertyChanged event, and Browsable(False) hides this property
        ''' from designer property grids.
        ''' </summary>
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Without EmitDefaultValue set to False, a Nothing array is still sent as a nil element
        ''' rather than left out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Items() As MachiningCenterItemDone()
            Get
                Return Me.ItemsField
            End Get
            Set
                ' The check compares references, not contents. Assigning a different array with
                ' equal items raises the event, but changing an element of the current array
                ' raises nothing.
                If (Object.ReferenceEquals(Me.ItemsField, value) <> true) Then
                    Me.ItemsField = value
                    Me.RaisePropertyChanged("Items")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Station() As Global.System.Nullable(Of Integer)
            Get
                Return Me.StationField
            End Get
            Set
                ' Nullable Equals treats two Nothing values as equal, so setting Nothing over
                ' Nothing raises no event. For example, Nothing followed by 3 raises the event,
                ' and 3 followed by 3 does not.
                If (Me.StationField.Equals(value) <> true) Then
                    Me.StationField = value
                    Me.RaisePropertyChanged("Station")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Raises the event with the caller's name string as given. Listeners match on that text,
        ''' so it must equal the property name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="MachiningCenterItemDone", [Namespace]:="http://schemas.datacontract.org/2004/07/Mx.Broker.Std.Request.Interface.Machini"& _ 
        "ngCenter02"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class MachiningCenterItemDone
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same round-trip store as in the request class. It is per instance, so each array element
        ''' keeps its own unknown members.
        ''' </summary>
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' BarBarCode and BarCode are separate members and have no link in this code.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BarBarCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BarCodeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsRemnantField As Boolean
        
        ''' <summary>
        ''' An Integer, so the caller must round any fractional length before setting it. A new
        ''' instance holds 0 until this is set.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LengthHundredthMMField As Integer
        
        ''' <summary>
        ''' Not nullable, so an unset value is sent as Date.MinValue rather than left out.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RealisationDateField As Date
        
        ''' <summary>
        ''' A new instance holds 0 here, which is not a member of MachiningCenterItemDoneStatusType.
        ''' The DataContractSerializer rejects enum values that have no EnumMember, so set Status
        ''' before sending.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StatusField As MachiningCenterItemDoneStatusType
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BarBarCode() As String
            Get
                Return Me.BarBarCodeField
            End Get
            Set
                ' Compares strings by reference, so a new string with the same text still raises
                ' PropertyChanged. Nothing replacing Nothing does not raise it.
                If (Object.ReferenceEquals(Me.BarBarCodeField, value) <> true) Then
                    Me.BarBarCodeField = value
                    Me.RaisePropertyChanged("BarBarCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BarCode() As String
            Get
                Return Me.BarCodeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BarCodeField, value) <> true) Then
                    Me.BarCodeField = value
                    Me.RaisePropertyChanged("BarCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsRemnant() As Boolean
            Get
                Return Me.IsRemnantField
            End Get
            Set
                ' Boolean Equals compares values, so setting the current value again raises
                ' nothing.
                If (Me.IsRemnantField.Equals(value) <> true) Then
                    Me.IsRemnantField = value
                    Me.RaisePropertyChanged("IsRemnant")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LengthHundredthMM() As Integer
            Get
                Return Me.LengthHundredthMMField
            End Get
            Set
                If (Me.LengthHundredthMMField.Equals(value) <> true) Then
                    Me.LengthHundredthMMField = value
                    Me.RaisePropertyChanged("LengthHundredthMM")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Date.Equals compares ticks only, so two dates with the same ticks but different Kind
        ''' count as equal and raise no event.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RealisationDate() As Date
            Get
                Return Me.RealisationDateField
            End Get
            Set
                If (Me.RealisationDateField.Equals(value) <> true) Then
                    Me.RealisationDateField = value
                    Me.RaisePropertyChanged("RealisationDate")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The enum is compared by value. Setting OK on a fresh item raises the event because the
        ''' field starts at 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Status() As MachiningCenterItemDoneStatusType
            Get
                Return Me.StatusField
            End Get
            Set
                If (Me.StatusField.Equals(value) <> true) Then
                    Me.StatusField = value
                    Me.RaisePropertyChanged("Status")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="MachiningCenterReportRunningModeRequest", [Namespace]:="http://schemas.datacontract.org/2004/07/Mx.Broker.Std.Request.Interface.Machin"& _ 
        "ingCenter02"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Partial Public Class MachiningCenterReportRunningModeRequest
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerialized()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' DefaultCode and DefaultLabel are independent fields, and nothing here keeps them in
        ''' step.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DefaultCodeField As Global.System.Nullable(Of Integer)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DefaultLabelField As String
        
        ''' <summary>
        ''' Starts at 0, which is outside MachiningCenterRunningModeType (1 to 3). Set it before
        ''' sending, or serialization of the request fails.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RunningModeField As MachiningCenterRunningModeType
        
        ''' <summary>
        ''' Not nullable. If never assigned, it goes out as Date.MinValue.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private RunningModeDateTimeField As Date
        
        ''' <summary>
        ''' Same Nullable equality rule as the other Station: Nothing to Nothing is no change.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StationField As Global.System.Nullable(Of Integer)
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DefaultCode() As Global.System.Nullable(Of Integer)
            Get
                Return Me.DefaultCodeField
            End Get
            Set
                ' For example, changing Nothing to 5 raises the event, and 5 to 5 does not.
                If (Me.DefaultCodeField.Equals(value) <> true) Then
                    Me.DefaultCodeField = value
                    Me.RaisePropertyChanged("DefaultCode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DefaultLabel() As String
            Get
                Return Me.DefaultLabelField
            End Get
            Set
                ' Reference comparison, as for the item strings.
                If (Object.ReferenceEquals(Me.DefaultLabelField, value) <> true) Then
                    Me.DefaultLabelField = value
                    Me.RaisePropertyChanged("DefaultLabel")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RunningMode() As MachiningCenterRunningModeType
            Get
                Return Me.RunningModeField
            End Get
            Set
                If (Me.RunningModeField.Equals(value) <> true) Then
                    Me.RunningModeField = value
                    Me.RaisePropertyChanged("RunningMode")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property RunningModeDateTime() As Date
            Get
                Return Me.RunningModeDateTimeField
            End Get
            Set
                If (Me.RunningModeDateTimeField.Equals(value) <> true) Then
                    Me.RunningModeDateTimeField = value
                    Me.RaisePropertyChanged("RunningModeDateTime")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Station() As Global.System.Nullable(Of Integer)
            Get
                Return Me.StationField
            End Get
            Set
                If (Me.StationField.Equals(value) <> true) Then
                    Me.StationField = value
                    Me.RaisePropertyChanged("Station")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' PropertyChanged is raised on the thread that runs the setter, with no marshalling.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class InterfacesMachiningCenterToMx02Client
        Inherits System.ServiceModel.ClientBase(Of IInterfacesMachiningCenterToMx02)
        Implements IInterfacesMachiningCenterToMx02
        
        ''' <summary>
        ''' Takes binding and address from the sole endpoint in configuration whose contract is
        ''' MX_Service.IInterfacesMachiningCenterToMx02. ClientBase throws if it finds none, or more
        ''' than one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects the configured endpoint by its name attribute, for when several endpoints share
        ''' this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Uses the named endpoint's binding but replaces its address with the given URI string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string form, but takes a prepared EndpointAddress, which can also carry
        ''' identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no configuration file: the caller supplies both the binding and the address in
        ''' code.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Sends the request through the channel that ClientBase opens on first use. The operation
        ''' is not one-way, so the call waits for the reply and surfaces a service fault or
        ''' communication error as an exception.
        ''' </summary>
        Public Sub ReportItemsOrRemnantsDone(ByVal request As MachiningCenterReportItemsOrRemnantsDoneRequest) Implements IInterfacesMachiningCenterToMx02.ReportItemsOrRemnantsDone
            MyBase.Channel.ReportItemsOrRemnantsDone(request)
        End Sub
        
        ''' <summary>
        ''' Same forwarding and blocking behaviour as ReportItemsOrRemnantsDone, for the
        ''' running-mode request.
        ''' </summary>
        Public Sub ReportRunningMode(ByVal request As MachiningCenterReportRunningModeRequest) Implements IInterfacesMachiningCenterToMx02.ReportRunningMode
            MyBase.Channel.ReportRunningMode(request)
        End Sub
    End Class
    
    ''' <summary>
    ''' ConfigurationName is the string that endpoint contract attributes in configuration must use
    ''' to bind to this interface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="MX_Service.IInterfacesMachiningCenterToMx02")>  _
    Public Interface IInterfacesMachiningCenterToMx02
        
        ''' <summary>
        ''' The service dispatches on the Action URI, so it must equal the service's own. The
        ''' ReplyAction makes this a request-reply operation even though it returns nothing.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IInterfacesMachiningCenterToMx02/ReportItemsOrRemnantsDone", ReplyAction:="http://tempuri.org/IInterfacesMachiningCenterToMx02/ReportItemsOrRemnantsDoneRe"& _ 
            "sponse")>  _
        Sub ReportItemsOrRemnantsDone(ByVal request As MachiningCenterReportItemsOrRemnantsDoneRequest)
        
        ''' <summary>
        ''' Same request-reply pattern, with its own action and reply action pair.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IInterfacesMachiningCenterToMx02/ReportRunningMode", ReplyAction:="http://tempuri.org/IInterfacesMachiningCenterToMx02/ReportRunningModeResponse")>  _
        Sub ReportRunningMode(ByVal request As MachiningCenterReportRunningModeRequest)
    End Interface
    
    ''' <summary>
    ''' The explicit values start at 1, so an enum field's default of 0 never maps to a member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="MachiningCenterItemDoneStatusType", [Namespace]:="http://schemas.datacontract.org/2004/07/Mx.Broker.Std.Request.Interface.Machin"& _ 
        "ingCenter02")>  _
    Public Enum MachiningCenterItemDoneStatusType
        
        ''' <summary>
        ''' EnumMember serializes the member by name, so the wire carries OK or NOK, not 1 or 2.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        OK = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        NOK = 2
    End Enum
    
    ''' <summary>
    ''' Members go on the wire by name. Renaming one breaks the contract even if its number stays
    ''' the same.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="MachiningCenterRunningModeType", [Namespace]:="http://schemas.datacontract.org/2004/07/Mx.Broker.Std.Request.Interface.Machinin"& _ 
        "gCenter02")>  _
    Public Enum MachiningCenterRunningModeType
        
        ''' <summary>
        ''' Brackets let a reserved word serve as a member name. It still serializes as Stop.
        ''' </summary>
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        [Stop] = 1
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Rest = 2
        
        <System.Runtime.Serialization.EnumMemberAttribute()>  _
        Automatic = 3
    End Enum
    
End Namespace
