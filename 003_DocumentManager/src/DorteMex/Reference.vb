' Holds the data shapes for the replies and requests of a SOAP service, which XmlSerializer and
' WCF message contracts map to and from XML. Most reply classes derive from queryResponse and add
' at most one payload property. Each setter stores the value and then calls the inherited
' RaisePropertyChanged, so listeners see every assignment, including those made while a reply is
' deserialized. usageReportBundle stands alone and supplies its own change notification. The
' message contract classes at the end put a single body member inside a wrapper element named by
' WrapperName.
Namespace DorteMex
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class submitJobRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Backing field for the job in the reply. It stays Nothing when the XML has no job
        ''' element, because XmlSerializer only assigns properties whose elements appear.
        ''' </summary>
        Private jobField As job
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property job() As job
            Get
                Return Me.jobField
            End Get
            Set
                Me.jobField = value
                ' The event is raised after the field is written, so a handler that reads job sees
                ' the new value. There is no equality check, so assigning the same value again
                ' still notifies.
                Me.RaisePropertyChanged("job")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class updateClientRsp
        Inherits queryResponse
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class unregisterClientRsp
        Inherits queryResponse
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class markJobDownloadedRsp
        Inherits queryResponse
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class isClientRegisteredRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Because this is a Boolean, a reply without a clientRegistered element leaves it False.
        ''' That is the same as an explicit false, and this property cannot tell the two cases
        ''' apart.
        ''' </summary>
        Private clientRegisteredField As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property clientRegistered() As Boolean
            Get
                Return Me.clientRegisteredField
            End Get
            Set
                Me.clientRegisteredField = value
                ' Like every setter here, it notifies on each assignment. Deserializing a reply
                ' fires this once when the element is read.
                Me.RaisePropertyChanged("clientRegistered")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class registerClientRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Holds the client record returned by registration, or Nothing if the element is absent.
        ''' </summary>
        Private clientField As client
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property client() As client
            Get
                Return Me.clientField
            End Get
            Set
                Me.clientField = value
                Me.RaisePropertyChanged("client")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class downloadResultRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Holds the completedDocumentBundle payload. The property's Order 0 makes it the first
        ''' element after whatever queryResponse serializes.
        ''' </summary>
        Private completedJobField As completedDocumentBundle
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property completedJob() As completedDocumentBundle
            Get
                Return Me.completedJobField
            End Get
            Set
                Me.completedJobField = value
                Me.RaisePropertyChanged("completedJob")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class usageReportBundle
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Mapped with DataType base64Binary, so the bytes travel as base64 text inside the element
        ''' and are decoded back into an array. The setter stores the array reference without
        ''' copying it, so later changes to its contents change what the bundle holds.
        ''' </summary>
        Private documentField As Byte()
        
        ''' <summary>
        ''' Order 1 places id after document in the serialized sequence. With explicit Order values,
        ''' XmlSerializer writes and expects the elements in that order.
        ''' </summary>
        Private idField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=0)>  _
        Public Property document() As Byte()
            Get
                Return Me.documentField
            End Get
            Set
                Me.documentField = value
                Me.RaisePropertyChanged("document")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        ''' <summary>
        ''' Declaring the event creates the hidden backing field PropertyChangedEvent, which
        ''' RaisePropertyChanged reads directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The handler list is copied to a local before the test. If another thread detaches a
            ' handler between the test and the call, the code still does not invoke a Nothing
            ' delegate.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' Handlers run synchronously on the thread that ran the setter, before the setter
                ' returns.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class usageReportRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Holds the usageReportBundle payload. Notification fires when the bundle reference is
        ''' replaced, not when the bundle's own document or id change; those raise the bundle's own
        ''' PropertyChanged.
        ''' </summary>
        Private usageReportField As usageReportBundle
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property usageReport() As usageReportBundle
            Get
                Return Me.usageReportField
            End Get
            Set
                Me.usageReportField = value
                Me.RaisePropertyChanged("usageReport")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class jobStatusQueryRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Each job is written as its own repeated jobs element, with no outer wrapper. IsNullable
        ''' means a Nothing entry is written as a jobs element marked xsi:nil. For example, an array
        ''' of three with the middle entry Nothing gives three jobs elements, and the second is nil.
        ''' </summary>
        Private jobsField() As job
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("jobs", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true, Order:=0)>  _
        Public Property jobs() As job()
            Get
                Return Me.jobsField
            End Get
            Set
                ' Only replacing the whole array fires notification. Assigning into an element of
                ' the existing array goes around this setter and raises nothing.
                Me.jobsField = value
                Me.RaisePropertyChanged("jobs")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class tokenInventoryRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Holds the tokenInventory payload. It stays Nothing if the reply omits the element.
        ''' </summary>
        Private tokenInventoryField As tokenInventory
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property tokenInventory() As tokenInventory
            Get
                Return Me.tokenInventoryField
            End Get
            Set
                Me.tokenInventoryField = value
                Me.RaisePropertyChanged("tokenInventory")
            End Set
        End Property
    End Class
    
End Namespace

Namespace DorteMex
    
    ''' <summary>
    ''' This is the request message for getUsageReport. IsWrapped puts reportOptions inside a
    ''' getUsageReport element in the given namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="getUsageReport", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class getUsageReport
        
        ''' <summary>
        ''' Order 0 with Unqualified form makes reportOptions the first and only child of the
        ''' wrapper, and the element carries no namespace of its own.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public reportOptions As reportOptions
        
        ''' <summary>
        ''' The parameterless constructor lets the serializer create an empty instance and fill
        ''' reportOptions afterwards. Until then reportOptions is Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' This constructor only stores the argument and does no check. Passing Nothing leaves the
        ''' body member empty.
        ''' </summary>
        Public Sub New(ByVal reportOptions As reportOptions)
            MyBase.New
            Me.reportOptions = reportOptions
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="registerClientResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class registerClientResponse
        
        ''' <summary>
        ''' The name is bracketed because Return is a Visual Basic keyword. The element name used
        ''' for the member is still return.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public [return] As registerClientRsp
        
        ''' <summary>
        ''' The serializer creates the reply through this constructor and then assigns return from
        ''' the registerClientResponse body.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' This builds a reply around an existing registerClientRsp. The same instance is stored,
        ''' not a copy.
        ''' </summary>
        Public Sub New(ByVal [return] As registerClientRsp)
            MyBase.New
            Me.[return] = [return]
        End Sub
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=true, WrapperName:="downloadResult", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class downloadResult
        
        ''' <summary>
        ''' The downloadResult request sends the whole job record as its single body member, not
        ''' just an identifier.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public job As job
        
        ''' <summary>
        ''' Needed for deserialization. job stays Nothing until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' This stores the given job reference, so later changes to that instance show up in this
        ''' request if it is sent afterwards.
        ''' </summary>
        Public Sub New(ByVal job As job)
            MyBase.New
            Me.job = job
        End Sub
    End Class
    
End Namespace
