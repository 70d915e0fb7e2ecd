Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.ServiceModel
Imports System.Windows.Forms
Imports System.Xml.Serialization

Namespace DorteMex
	
    <Serializable(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/"), _
     DesignerCategoryAttribute("code"), _
     System.Diagnostics.DebuggerStepThrough(), _
     CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234")> _
    Public Class reportOptions
        Implements INotifyPropertyChanged

        Private jobReportField As Boolean

        Private tradesReportField As Boolean

        Private fromDateField As String

        Private toDateField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> _
        Public Property jobReport() As Boolean
            Get
                Return Me.jobReportField
            End Get
            Set(ByVal value As Boolean)
                Me.jobReportField = value
                Me.RaisePropertyChanged("jobReport")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> _
        Public Property tradesReport() As Boolean
            Get
                Return Me.tradesReportField
            End Get
            Set(ByVal value As Boolean)
                Me.tradesReportField = value
                Me.RaisePropertyChanged("tradesReport")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)> _
        Public Property fromDate() As String
            Get
                Return Me.fromDateField
            End Get
            Set(ByVal value As String)
                Me.fromDateField = value
                Me.RaisePropertyChanged("fromDate")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)> _
        Public Property toDate() As String
            Get
                Return Me.toDateField
            End Get
            Set(ByVal value As String)
                Me.toDateField = value
                Me.RaisePropertyChanged("toDate")
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <Serializable(), _
     DesignerCategoryAttribute("code"), _
     System.Diagnostics.DebuggerStepThrough(), _
     CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")> _
    Public Class jobQueryCriteria
        Implements INotifyPropertyChanged

        Private clientIdField As String

        Private jobIdField As String

        Private jobStatusField As jobStatusType

        Private jobStatusFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> _
        Public Property clientId() As String
            Get
                Return Me.clientIdField
            End Get
            Set(ByVal value As String)
                Me.clientIdField = value
                Me.RaisePropertyChanged("clientId")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> _
        Public Property jobId() As String
            Get
                Return Me.jobIdField
            End Get
            Set(ByVal value As String)
                Me.jobIdField = value
                Me.RaisePropertyChanged("jobId")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)> _
        Public Property jobStatus() As jobStatusType
            Get
                Return Me.jobStatusField
            End Get
            Set(ByVal value As jobStatusType)
                Me.jobStatusField = value
                Me.RaisePropertyChanged("jobStatus")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property jobStatusSpecified() As Boolean
            Get
                Return Me.jobStatusFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.jobStatusFieldSpecified = value
                Me.RaisePropertyChanged("jobStatusSpecified")
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <Serializable(), _
     DesignerCategoryAttribute("code"), _
     System.Diagnostics.DebuggerStepThrough(), _
     CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34234"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.telrotia.com/")> _
    Public Class originalDocument
        Implements INotifyPropertyChanged

        Private clientIdField As String

        Private dateField As DateTime

        Private dateFieldSpecified As Boolean

        Private documentField As Byte()

        Private idField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)> _
        Public Property clientId() As String
            Get
                Return Me.clientIdField
            End Get
            Set(ByVal value As String)
                Me.clientIdField = value
                Me.RaisePropertyChanged("clientId")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)> _
        Public Property [date]() As DateTime
            Get
                Return Me.dateField
            End Get
            Set(ByVal value As DateTime)
                Me.dateField = value
                Me.RaisePropertyChanged("date")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property dateSpecified() As Boolean
            Get
                Return Me.dateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.dateFieldSpecified = value
                Me.RaisePropertyChanged("dateSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=2)> _
        Public Property document() As Byte()
            Get
                Return Me.documentField
            End Get
            Set(ByVal value As Byte())
                Me.documentField = value
                Me.RaisePropertyChanged("document")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)> _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
