' Holds one order record with portal settings and maps it to XML under a Class_SharepointHosting
' root via System.Xml.Serialization. Besides the package, cycle, cart and billing fields, it
' stores a portal name, a portal type, a locale and a template identifier. Both constructors set
' the template to "STS#0" and the quantity to 1. Only the public constructor fills the remaining
' fields and creates a cart ID.
Imports System.Xml.Serialization

<XmlRoot(ElementName:="Class_SharepointHosting")>
Public Class SharepointHostingOrder
    Private Domain As String
    Private CartId As String
    Private Package As Integer
    Private Parent As String
    Private Cycle As Integer
    Private InOrder As Boolean
    Private Prorated As Boolean
    Private StartDate As Date
    Private EndDate As Date
    Private Portal As String
    Private PortalSelectedType As String
    Private LocaleId As String
    Private Quantity As Integer
    ''' <summary>
    ''' This backs TemplateId. Either constructor gives it "STS#0", so it is Nothing only if it is
    ''' set to Nothing later.
    ''' </summary>
    Private _TemplateId As String

    <XmlElement(ElementName:="Property_Prorated")>
    Public Property IsProrated As Boolean
        Get
            Return Prorated
        End Get
        Set(value As Boolean)
            Prorated = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_StartDate")>
    Public Property BillingStartDate As Date
        Get
            Return StartDate
        End Get
        Set(value As Date)
            StartDate = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_EndDate")>
    Public Property BillingEndDate As Date
        Get
            Return EndDate
        End Get
        Set(value As Date)
            EndDate = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_DomainName")>
    Public Property DomainName As String
        Get
            Return Domain
        End Get
        Set(value As String)
            Domain = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_PortalName")>
    Public Property PortalName As String
        Get
            Return Portal
        End Get
        Set(value As String)
            Portal = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_PortalType")>
    Public Property PortalType As String
        Get
            Return PortalSelectedType
        End Get
        Set(value As String)
            PortalSelectedType = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_Locale")>
    Public Property Locale As String
        Get
            Return LocaleId
        End Get
        Set(value As String)
            LocaleId = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_CartId")>
    Public Property ID As String
        Get
            Return CartId
        End Get
        Set(value As String)
            CartId = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_PackageId")>
    Public Property PackageId As Integer
        Get
            Return Package
        End Get
        Set(value As Integer)
            Package = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_ParentId")>
    Public Property ParentId As String
        Get
            Return Parent
        End Get
        Set(value As String)
            Parent = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_CycleId")>
    Public Property CycleId As Integer
        Get
            Return Cycle
        End Get
        Set(value As Integer)
            Cycle = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_Ordered")>
    Public Property Order As Boolean
        Get
            Return InOrder
        End Get
        Set(value As Boolean)
            InOrder = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_Quantity")>
    Public Property OrderQuantity As Integer
        Get
            Return Quantity
        End Get
        Set(value As Integer)
            Quantity = value
        End Set
    End Property

    ''' <summary>
    ''' This property has no XmlElement attribute, so XmlSerializer names its element TemplateId,
    ''' not a Property_ name.
    ''' </summary>
    Public Property TemplateId As String
        Get
            Return _TemplateId
        End Get
        Set(value As String)
            _TemplateId = value
        End Set
    End Property

    ''' <summary>
    ''' Code outside the class cannot call this constructor. Apart from Quantity and the template,
    ''' every field keeps its default, so CartId, Portal and Locale are Nothing.
    ''' </summary>
    Private Sub New()
        Me.Quantity = 1
        _TemplateId = "STS#0"
    End Sub

    ''' <summary>
    ''' Arguments bind by position as portal name, then locale, then portal type, which differs from
    ''' the order in which PortalType and Locale are declared. All three are String, so a swap
    ''' compiles silently.
    ''' </summary>
    Public Sub New(AssociatedDomainName As String, PackId As Integer, ParentId As String,
                   CycleId As Integer, ClientPortalName As String, PortalLocale As String, ClientPortalType As String)
        Me.Quantity = 1
        _TemplateId = "STS#0"
        Me.Domain = AssociatedDomainName
        Me.Package = PackId
        Me.Parent = ParentId
        Me.Cycle = CycleId
        ' New GUID text on each construction keeps two orders with identical arguments apart.
        Me.CartId = Guid.NewGuid.ToString
        Me.InOrder = False
        Me.Prorated = False
        ' The two dates come from separate Date.Now reads, so EndDate matches StartDate or lies
        ' just after it.
        Me.StartDate = Date.Now
        Me.EndDate = Date.Now
        Me.Portal = ClientPortalName
        Me.Locale = PortalLocale
        Me.PortalType = ClientPortalType
    End Sub
End Class
