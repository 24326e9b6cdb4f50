''' <summary>
''' Plain data classes for a shopping cart. There are six order types, each marked for XmlSerializer
''' with a fixed root name and Property_ element names, plus three unserialized-by-attribute rows
''' for a priced cart line, a priced add-on line and a package offered for selection. The order
''' types share a core: a cart ID generated as a new GUID string, a package or add-on ID, a text
''' parent ID, a numeric cycle ID, an in-order flag, proration flag and dates, and a quantity that
''' starts at 1. No class here calls another, and no price, date or count is computed or checked.
''' The constructors only copy arguments and fill defaults. The XML names come from the attributes
''' rather than the property names, so a property can be renamed without changing the stored format,
''' while editing an ElementName or XmlRoot changes it.
''' </summary>
<System.Xml.Serialization.XmlRoot(ElementName:="Class_SIPHosting")>
Public Class SIPHostingOrder
    ''' <summary>
    ''' Every order class below writes this flag under the same element name, so XML from different
    ''' order types differs mainly in its root element.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_Prorated")>
    Public Property IsProrated() As Boolean
        Get
            Return Prorated
        End Get
        Set(ByVal value As Boolean)
            Prorated = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the billing start that both constructors set from the local clock at creation; nothing
    ''' here checks that it falls before BillingEndDate.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_StartDate")>
    Public Property BillingStartDate() As Date
        Get
            Return StartDate
        End Get
        Set(ByVal value As Date)
            StartDate = value
        End Set
    End Property

    ''' <summary>
    ''' Starts from a second read of the local clock, taken just after BillingStartDate's, so a new
    ''' order has a billing period of zero length apart from a few ticks.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_EndDate")>
    Public Property BillingEndDate() As Date
        Get
            Return EndDate
        End Get
        Set(ByVal value As Date)
            EndDate = value
        End Set
    End Property

    ''' <summary>
    ''' The private constructor starts this empty, while the public one stores the argument exactly
    ''' as given, Nothing included.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_DomainName")>
    Public Property DomainName() As String
        Get
            Return Domain
        End Get
        Set(ByVal value As String)
            Domain = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as ID but written as Property_CartId; the constructors fill it with a new GUID
    ''' string, and a setter call replaces it with any text at all.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_CartId")>
    Public Property ID() As String
        Get
            Return CartId
        End Get
        Set(ByVal value As String)
            CartId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_PackageId")>
    Public Property PackageId() As Integer
        Get
            Return Package
        End Get
        Set(ByVal value As Integer)
            Package = value
        End Set
    End Property

    ''' <summary>
    ''' Text-valued, unlike the numeric PackageId and CycleId beside it, so any string is accepted.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_ParentId")>
    Public Property ParentId() As String
        Get
            Return Parent
        End Get
        Set(ByVal value As String)
            Parent = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_CycleId")>
    Public Property CycleId() As Integer
        Get
            Return Cycle
        End Get
        Set(ByVal value As Integer)
            Cycle = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the InOrder field; both constructors start it as False, so only a later
    ''' setter call turns it on.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_Ordered")>
    Public Property Order() As Boolean
        Get
            Return InOrder
        End Get
        Set(ByVal value As Boolean)
            InOrder = value
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1 in both constructors; no bound is enforced, so zero or negative counts pass
    ''' through unchanged.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_Quantity")>
    Public Property OrderQuantity() As Integer
        Get
            Return Quantity
        End Get
        Set(ByVal value As Integer)
            Quantity = value
        End Set
    End Property

    ''' <summary>
    ''' Opaque text carried with the order; this class never parses it, and the public constructor
    ''' stores whatever it receives.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_SIPData")>
    Public Property MCSIPData() As String
        Get
            Return SIPData
        End Get
        Set(ByVal value As String)
            SIPData = value
        End Set
    End Property

    ''' <summary>
    ''' Private, so only code inside this class can call it; it fills every field with a neutral
    ''' default: empty domain and data, zero IDs, quantity 1, a fresh cart ID and the current time
    ''' for both billing dates.
    ''' </summary>
    Private Sub New()
        Quantity = 1
        Domain = String.Empty
        Package = 0
        ' Parent is a string, so this integer 0 is converted and stored as the text "0".
        Parent = 0
        Cycle = 0
        ' Guid.NewGuid gives a random value and ToString renders it as 32 hex digits in five
        ' hyphen-separated groups, 36 characters in all, so each instance gets its own cart ID.
        CartId = Guid.NewGuid.ToString()
        InOrder = False
        Prorated = False
        StartDate = Date.Now
        EndDate = Date.Now
        SIPData = String.Empty
    End Sub

    ''' <summary>
    ''' The caller supplies domain, package, parent, cycle and SIP data; quantity, cart ID, flags
    ''' and dates get the same defaults as in the private constructor, so a new order starts neither
    ''' in an order nor prorated.
    ''' </summary>
    Public Sub New(ByVal AssociatedDomainName As String, ByVal PackId As Integer, ByVal ParentId As String, ByVal CycleId As Integer, ByVal MCSIPData As String)
        Quantity = 1
        Domain = AssociatedDomainName
        Package = PackId
        Parent = ParentId
        Cycle = CycleId
        CartId = Guid.NewGuid.ToString()
        InOrder = False
        Prorated = False
        StartDate = Date.Now
        EndDate = Date.Now
        SIPData = MCSIPData
    End Sub

    ''' <summary>
    ''' Backing fields; XmlSerializer only writes public read/write members, so it reaches these
    ''' through the properties above.
    ''' </summary>
    Private Domain As String
    Private CartId As String
    Private Package As Integer
    Private Parent As String
    Private Cycle As Integer
    Private InOrder As Boolean
    Private Prorated As Boolean
    Private StartDate As Date
    Private EndDate As Date
    Private Quantity As Integer
    Private SIPData As String


End Class

''' <summary>
''' Same core fields and defaults as SIPHostingOrder, with three tenant contact strings in place of
''' the SIP data.
''' </summary>
<System.Xml.Serialization.XmlRoot(ElementName:="Class_HostedVoiceOrder")>
Public Class HostedVoiceOrder
    <System.Xml.Serialization.XmlElement(ElementName:="Property_Prorated")>
    Public Property IsProrated() As Boolean
        Get
            Return Prorated
        End Get
        Set(ByVal value As Boolean)
            Prorated = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_StartDate")>
    Public Property BillingStartDate() As Date
        Get
            Return StartDate
        End Get
        Set(ByVal value As Date)
            StartDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_EndDate")>
    Public Property BillingEndDate() As Date
        Get
            Return EndDate
        End Get
        Set(ByVal value As Date)
            EndDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_DomainName")>
    Public Property DomainName() As String
        Get
            Return Domain
        End Get
        Set(ByVal value As String)
            Domain = value
        End Set
    End Property

    ''' <summary>
    ''' A different GUID string is generated for every instance, so two orders for the same domain
    ''' and package still carry distinct cart IDs.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_CartId")>
    Public Property ID() As String
        Get
            Return CartId
        End Get
        Set(ByVal value As String)
            CartId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_PackageId")>
    Public Property PackageId() As Integer
        Get
            Return Package
        End Get
        Set(ByVal value As Integer)
            Package = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_ParentId")>
    Public Property ParentId() As String
        Get
            Return Parent
        End Get
        Set(ByVal value As String)
            Parent = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_CycleId")>
    Public Property CycleId() As Integer
        Get
            Return Cycle
        End Get
        Set(ByVal value As Integer)
            Cycle = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Ordered")>
    Public Property Order() As Boolean
        Get
            Return InOrder
        End Get
        Set(ByVal value As Boolean)
            InOrder = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Quantity")>
    Public Property OrderQuantity() As Integer
        Get
            Return Quantity
        End Get
        Set(ByVal value As Integer)
            Quantity = value
        End Set
    End Property

    ''' <summary>
    ''' Has no XmlElement attribute, so XmlSerializer writes it under the property's own name; the
    ''' same holds for the two tenant properties after it.
    ''' </summary>
    Public Property TenantName() As String
        Get
            Return _tenantName
        End Get
        Set(ByVal value As String)
            _tenantName = value
        End Set
    End Property

    Public Property TenantAdminName() As String
        Get
            Return _tenantAdminName
        End Get
        Set(ByVal value As String)
            _tenantAdminName = value
        End Set
    End Property

    Public Property TenantAdminMobNo() As String
        Get
            Return _tenantAdminMobNo
        End Get
        Set(ByVal value As String)
            _tenantAdminMobNo = value
        End Set
    End Property

    Private Sub New()
        Quantity = 1
        Domain = String.Empty
        Package = 0
        ' As in SIPHostingOrder, the integer 0 becomes the text "0" in this string field.
        Parent = 0
        Cycle = 0
        CartId = Guid.NewGuid.ToString()
        InOrder = False
        Prorated = False
        StartDate = Date.Now
        EndDate = Date.Now
        ' The tenant fields are set through their properties, whose setters only store the value,
        ' so the effect is the same as assigning the fields.
        TenantAdminMobNo = String.Empty
        TenantAdminName = String.Empty
        TenantName = String.Empty
    End Sub

    ''' <summary>
    ''' Only domain, package, parent, cycle and the three tenant strings come from the caller;
    ''' quantity, cart ID, flags and dates are defaulted exactly as in the private constructor.
    ''' </summary>
    Public Sub New(ByVal AssociatedDomainName As String, ByVal PackId As Integer, ByVal ParentId As String, ByVal CycleId As Integer, ByVal resourceId As Integer, tenantName As String, tenantAdminName As String, tenantAdminMobNo As String)
        Quantity = 1
        Domain = AssociatedDomainName
        Package = PackId
        Parent = ParentId
        Cycle = CycleId
        CartId = Guid.NewGuid.ToString()
        InOrder = False
        Prorated = False
        StartDate = Date.Now
        EndDate = Date.Now
        ' Visual Basic names are case-insensitive, so the tenant parameters hide the properties of
        ' the same name; the Me. prefix is what makes these lines call the properties instead of
        ' assigning a parameter to itself.
        Me.TenantAdminMobNo = tenantAdminMobNo
        Me.TenantAdminName = tenantAdminName
        Me.TenantName = tenantName
    End Sub

    Private Domain As String
    Private CartId As String
    Private Package As Integer
    Private Parent As String
    Private Cycle As Integer
    Private InOrder As Boolean
    Private Prorated As Boolean
    Private StartDate As Date
    Private EndDate As Date
    Private Quantity As Integer
    Private _tenantName As String
    Private _tenantAdminName As String
    Private _tenantAdminMobNo As String

End Class

''' <summary>
''' Carries only the shared core fields, with nothing product-specific beyond the domain and
''' package.
''' </summary>
<System.Xml.Serialization.XmlRoot(ElementName:="Class_ResellerHosting")>
Public Class ResellerHostingOrder
    <System.Xml.Serialization.XmlElement(ElementName:="Property_Prorated")>
    Public Property IsProrated() As Boolean
        Get
            Return Prorated
        End Get
        Set(ByVal value As Boolean)
            Prorated = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_StartDate")>
    Public Property BillingStartDate() As Date
        Get
            Return StartDate
        End Get
        Set(ByVal value As Date)
            StartDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_EndDate")>
    Public Property BillingEndDate() As Date
        Get
            Return EndDate
        End Get
        Set(ByVal value As Date)
            EndDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_DomainName")>
    Public Property DomainName() As String
        Get
            Return Domain
        End Get
        Set(ByVal value As String)
            Domain = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing when the private constructor is used, because only the public constructor
    ''' generates a GUID here.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_CartId")>
    Public Property ID() As String
        Get
            Return CartId
        End Get
        Set(ByVal value As String)
            CartId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_PackageId")>
    Public Property PackageId() As Integer
        Get
            Return Package
        End Get
        Set(ByVal value As Integer)
            Package = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_ParentId")>
    Public Property ParentId() As String
        Get
            Return Parent
        End Get
        Set(ByVal value As String)
            Parent = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_CycleId")>
    Public Property CycleId() As Integer
        Get
            Return Cycle
        End Get
        Set(ByVal value As Integer)
            Cycle = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Ordered")>
    Public Property Order() As Boolean
        Get
            Return InOrder
        End Get
        Set(ByVal value As Boolean)
            InOrder = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Quantity")>
    Public Property OrderQuantity() As Integer
        Get
            Return Quantity
        End Get
        Set(ByVal value As Integer)
            Quantity = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the private constructors of SIPHostingOrder and HostedVoiceOrder, this one sets only
    ''' Quantity; strings stay Nothing, numbers 0, flags False and dates at Date.MinValue until
    ''' assigned.
    ''' </summary>
    Private Sub New()
        Quantity = 1
    End Sub

    ''' <summary>
    ''' The cart ID is a new GUID string and both billing dates are the creation time; everything
    ''' else comes from the four arguments.
    ''' </summary>
    Public Sub New(ByVal AssociatedDomainName As String, ByVal PackId As Integer, ByVal ParentId As String, ByVal CycleId As Integer)
        Quantity = 1
        Domain = AssociatedDomainName
        Package = PackId
        Parent = ParentId
        Cycle = CycleId
        CartId = Guid.NewGuid.ToString()
        InOrder = False
        Prorated = False
        StartDate = Date.Now
        EndDate = Date.Now
    End Sub

    Private Domain As String
    Private CartId As String
    Private Package As Integer
    Private Parent As String
    Private Cycle As Integer
    Private InOrder As Boolean
    Private Prorated As Boolean
    Private StartDate As Date
    Private EndDate As Date
    Private Quantity As Integer
End Class

''' <summary>
''' Takes no domain argument, so DomainName stays Nothing unless set later; it adds a product ID, a
''' second count, a certificate name and a price.
''' </summary>
<System.Xml.Serialization.XmlRoot(ElementName:="Class_SSL")>
Public Class SSLOrder
    <System.Xml.Serialization.XmlElement(ElementName:="Property_Prorated")>
    Public Property IsProrated() As Boolean
        Get
            Return Prorated
        End Get
        Set(ByVal value As Boolean)
            Prorated = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_StartDate")>
    Public Property BillingStartDate() As Date
        Get
            Return StartDate
        End Get
        Set(ByVal value As Date)
            StartDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_EndDate")>
    Public Property BillingEndDate() As Date
        Get
            Return EndDate
        End Get
        Set(ByVal value As Date)
            EndDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_CartId")>
    Public Property ID() As String
        Get
            Return CartId
        End Get
        Set(ByVal value As String)
            CartId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_PackageId")>
    Public Property PackageId() As Integer
        Get
            Return Package
        End Get
        Set(ByVal value As Integer)
            Package = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_ParentId")>
    Public Property ParentId() As String
        Get
            Return Parent
        End Get
        Set(ByVal value As String)
            Parent = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_DomainName")>
    Public Property DomainName() As String
        Get
            Return Domain
        End Get
        Set(ByVal value As String)
            Domain = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_CycleId")>
    Public Property CycleId() As Integer
        Get
            Return Cycle
        End Get
        Set(ByVal value As Integer)
            Cycle = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Ordered")>
    Public Property Order() As Boolean
        Get
            Return InOrder
        End Get
        Set(ByVal value As Boolean)
            InOrder = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Quantity")>
    Public Property OrderQuantity() As Integer
        Get
            Return Quantity
        End Get
        Set(ByVal value As Integer)
            Quantity = value
        End Set
    End Property

    ''' <summary>
    ''' A count kept separately from OrderQuantity; both constructors start it at 1, and the public
    ''' one then replaces it with the caller's value.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_DomainsQuantity")>
    Public Property DomainsQuantity() As Integer
        Get
            Return DomQuantity
        End Get
        Set(ByVal value As Integer)
            DomQuantity = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_ProductId")>
    Public Property ProductId() As Integer
        Get
            Return SSProductId
        End Get
        Set(ByVal value As Integer)
            SSProductId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_CertificateName")>
    Public Property CertificateName() As String
        Get
            Return SSCertificateName
        End Get
        Set(ByVal value As String)
            SSCertificateName = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as a Double in the field named SSTotalPrice and written as Property_SectigoPrice; no
    ''' rounding is applied here.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_SectigoPrice")>
    Public Property SectigoPrice() As Double
        Get
            Return SSTotalPrice
        End Get
        Set(ByVal value As Double)
            SSTotalPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Sets only the two counts to 1; every other field keeps its type default.
    ''' </summary>
    Private Sub New()
        Quantity = 1
        DomQuantity = 1
    End Sub

    ''' <summary>
    ''' The parameters SSProductId, SSCertificateName and SSTotalPrice share names with private
    ''' fields, and inside this body those names mean the parameters, which is why their values are
    ''' stored through the properties rather than by field assignment.
    ''' </summary>
    Public Sub New(ByVal PackId As Integer, ByVal ParentId As String, ByVal CycleId As Integer, ByVal SSProductId As Integer, ByVal SSQuantity As Integer, ByVal SSDomainsQuantity As Integer, ByVal SSCertificateName As String, ByVal SSTotalPrice As Double)
        ' Both counts are first set to 1 and then overwritten further down, so the caller's values
        ' always win: SSQuantity 3 with SSDomainsQuantity 5 leaves OrderQuantity 3 and
        ' DomainsQuantity 5.
        Quantity = 1
        DomQuantity = 1
        Package = PackId
        Parent = ParentId
        Cycle = CycleId
        CartId = Guid.NewGuid.ToString()
        InOrder = False
        Prorated = False
        StartDate = Date.Now
        EndDate = Date.Now
        ' These setters only store into their backing fields, so the five lines fill SSProductId,
        ' Quantity, DomQuantity, SSCertificateName and SSTotalPrice from the arguments.
        ProductId = SSProductId
        OrderQuantity = SSQuantity
        DomainsQuantity = SSDomainsQuantity
        CertificateName = SSCertificateName
        SectigoPrice = SSTotalPrice
    End Sub

    Private CartId As String
    Private Domain As String
    Private Package As Integer
    Private Parent As String
    Private Cycle As Integer
    Private InOrder As Boolean
    Private Prorated As Boolean
    Private StartDate As Date
    Private EndDate As Date
    Private Quantity As Integer
    Private DomQuantity As Integer
    Private SSProductId As Integer
    Private SSCertificateName As String
    Private SSTotalPrice As Double
End Class

''' <summary>
''' Has no domain at all; instead it carries a customization flag and a resource description string,
''' which the constructor copies unchanged.
''' </summary>
<System.Xml.Serialization.XmlRoot(ElementName:="Class_DedicatedHosting")>
Public Class DedicatedHostingOrder
    <System.Xml.Serialization.XmlElement(ElementName:="Property_Prorated")>
    Public Property IsProrated() As Boolean
        Get
            Return Prorated
        End Get
        Set(ByVal value As Boolean)
            Prorated = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_StartDate")>
    Public Property BillingStartDate() As Date
        Get
            Return StartDate
        End Get
        Set(ByVal value As Date)
            StartDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_EndDate")>
    Public Property BillingEndDate() As Date
        Get
            Return EndDate
        End Get
        Set(ByVal value As Date)
            EndDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_CartId")>
    Public Property ID() As String
        Get
            Return CartId
        End Get
        Set(ByVal value As String)
            CartId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_PackageId")>
    Public Property PackageId() As Integer
        Get
            Return Package
        End Get
        Set(ByVal value As Integer)
            Package = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_ParentId")>
    Public Property ParentId() As String
        Get
            Return Parent
        End Get
        Set(ByVal value As String)
            Parent = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_CycleId")>
    Public Property CycleId() As Integer
        Get
            Return Cycle
        End Get
        Set(ByVal value As Integer)
            Cycle = value
        End Set
    End Property

    ''' <summary>
    ''' Written as Property_Custom; it is set from the IsCustomized argument and is not checked
    ''' against PackageResources.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_Custom")>
    Public Property Customized() As Boolean
        Get
            Return Custom
        End Get
        Set(ByVal value As Boolean)
            Custom = value
        End Set
    End Property

    ''' <summary>
    ''' Free-form text; this class neither parses nor validates it, so the flag and the text can
    ''' disagree.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_Resources")>
    Public Property PackageResources() As String
        Get
            Return Resources
        End Get
        Set(ByVal value As String)
            Resources = value
        End Set
    End Property


    <System.Xml.Serialization.XmlElement(ElementName:="Property_Ordered")>
    Public Property Order() As Boolean
        Get
            Return InOrder
        End Get
        Set(ByVal value As Boolean)
            InOrder = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Quantity")>
    Public Property OrderQuantity() As Integer
        Get
            Return Quantity
        End Get
        Set(ByVal value As Integer)
            Quantity = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves everything but Quantity at type defaults, including a Nothing cart ID.
    ''' </summary>
    Private Sub New()
        Quantity = 1
    End Sub

    ''' <summary>
    ''' The customization flag and resource text are taken as given; the cart ID and both dates are
    ''' generated as in the other order types.
    ''' </summary>
    Public Sub New(ByVal PackId As Integer, ByVal ParentId As String, ByVal CycleId As Integer, ByVal IsCustomized As Boolean, ByVal CustomResources As String)
        Quantity = 1
        Package = PackId
        Parent = ParentId
        Cycle = CycleId
        CartId = Guid.NewGuid.ToString()
        InOrder = False
        Custom = IsCustomized
        Resources = CustomResources
        Prorated = False
        StartDate = Date.Now
        EndDate = Date.Now
    End Sub

    Private CartId As String
    Private Package As Integer
    Private Parent As String
    Private Cycle As Integer
    Private Custom As Boolean
    Private Resources As String
    Private InOrder As Boolean
    Private Prorated As Boolean
    Private StartDate As Date
    Private EndDate As Date
    Private Quantity As Integer

End Class

''' <summary>
''' Identifies an add-on by a string ID and links it to a package through a string LinkedPackageId;
''' it also keeps a discount held as text.
''' </summary>
<System.Xml.Serialization.XmlRoot(ElementName:="Class_AddOn")>
Public Class AddOnOrder
    Private AddOn As String
    Private CartId As String
    Private Parent As String
    Private Cycle As Integer
    Private InOrder As Boolean
    Private Prorated As Boolean
    Private StartDate As Date
    Private EndDate As Date
    Private Quantity As Integer
    Private _LinkedPackageId As String

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Prorated")>
    Public Property IsProrated() As Boolean
        Get
            Return Prorated
        End Get
        Set(ByVal value As Boolean)
            Prorated = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_StartDate")>
    Public Property BillingStartDate() As Date
        Get
            Return StartDate
        End Get
        Set(ByVal value As Date)
            StartDate = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_EndDate")>
    Public Property BillingEndDate() As Date
        Get
            Return EndDate
        End Get
        Set(ByVal value As Date)
            EndDate = value
        End Set
    End Property

    ''' <summary>
    ''' A string, unlike the numeric PackageId of the hosting orders, so IDs of any form are kept
    ''' verbatim.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_AddOnId")>
    Public Property AddOnId() As String
        Get
            Return AddOn
        End Get
        Set(ByVal value As String)
            AddOn = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_CartId")>
    Public Property ID() As String
        Get
            Return CartId
        End Get
        Set(ByVal value As String)
            CartId = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_ParentId")>
    Public Property ParentId() As String
        Get
            Return Parent
        End Get
        Set(ByVal value As String)
            Parent = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_CycleId")>
    Public Property CycleId() As Integer
        Get
            Return Cycle
        End Get
        Set(ByVal value As Integer)
            Cycle = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Ordered")>
    Public Property Order() As Boolean
        Get
            Return InOrder
        End Get
        Set(ByVal value As Boolean)
            InOrder = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Quantity")>
    Public Property OrderQuantity() As Integer
        Get
            Return Quantity
        End Get
        Set(ByVal value As Integer)
            Quantity = value
        End Set
    End Property

    ''' <summary>
    ''' Lacks an XmlElement attribute, so it serializes under its own property name; the same
    ''' applies to AdditionalDiscount.
    ''' </summary>
    Public Property LinkedPackageId() As String
        Get
            Return _LinkedPackageId
        End Get
        Set(ByVal value As String)
            _LinkedPackageId = value
        End Set
    End Property

    ''' <summary>
    ''' Held as text, not a number; any arithmetic on it needs a conversion that this class does not
    ''' do.
    ''' </summary>
    Private _AdditionalDiscount As String
    Public Property AdditionalDiscount() As String
        Get
            Return _AdditionalDiscount
        End Get
        Set(ByVal value As String)
            _AdditionalDiscount = value
        End Set
    End Property

    ''' <summary>
    ''' Besides the quantity, this only gives the discount its starting text "0"; all other fields
    ''' keep type defaults.
    ''' </summary>
    Private Sub New()
        Quantity = 1
        _AdditionalDiscount = "0"
    End Sub

    ''' <summary>
    ''' The parameters AddOnId, ParentId and CycleId hide the properties of the same names, so the
    ''' fields are assigned directly; PackageId has no matching property here and is stored as
    ''' LinkedPackageId.
    ''' </summary>
    Public Sub New(ByVal AddOnId As String, ByVal ParentId As String, ByVal CycleId As Integer, ByVal PackageId As String)
        Quantity = 1
        AddOn = AddOnId
        Parent = ParentId
        Cycle = CycleId
        CartId = Guid.NewGuid.ToString()
        InOrder = False
        Prorated = False
        StartDate = Date.Now
        EndDate = Date.Now
        ' This constructor never touches _AdditionalDiscount, so after it runs AdditionalDiscount
        ' is Nothing until something assigns it.
        LinkedPackageId = PackageId
    End Sub
End Class

''' <summary>
''' Marked Serializable for runtime serialization, which copies every field, private ones included,
''' and rebuilds objects without running a constructor or field initializer. It holds cart-line
''' values for a package and, separately, its domain, all already priced by the caller.
''' </summary>
<Serializable()>
Public Class OrderCart
    Private Domain As String
    Private PType As String
    Private CycleInfo As String
    Private MyCycleId As String
    Private MyDomainCycleId As String
    Private DiscountedPrice As Double
    Private SetupPrice As Double
    Private PName As String
    Private CtId As String
    Private DomainCycleInfo As String
    Private DomDiscountedPrice As Double
    Private DomSetupPrice As Double
    Private Prorate As Boolean
    Private EndDate As Date
    ''' <summary>
    ''' The only constructor always assigns Qty, so this initial 1 never survives construction; for
    ''' example Qty 0 leaves OrderQuantity at 0.
    ''' </summary>
    Private Quantity As Integer = 1

    ''' <summary>
    ''' Only copies its twenty arguments; no price is computed, so Price, PriceSetup, DomainPrice
    ''' and SetupPriceDomain are exactly what the caller passes, and the commission and markup
    ''' figures are stored without being combined with them here.
    ''' </summary>
    Public Sub New(ByVal DName As String, ByVal PackType As String, ByVal CycleId As String, ByVal DomainCycleId As String, ByVal CycleName As String, ByVal TSetup As Double, ByVal TPrice As Double, ByVal PackName As String, ByVal OrderId As String, ByVal DomainCycleName As String, ByVal DomainPrice As Double, ByVal DomainPriceSetup As Double, ByVal ProrateEndDate As Date, ByVal Prorated As Boolean, ByVal Qty As Integer, ByVal PackageId As String, ByVal CommissionInPercentage As Double, ByVal MarkupInPercentage As Double, ByVal CommissionAmount As Double, ByVal MarkupAmount As Double)
        Domain = DName
        MyCycleId = CycleId
        MyDomainCycleId = DomainCycleId
        PType = PackType
        CycleInfo = CycleName
        PName = PackName
        ' The OrderId argument is the value exposed as CartId.
        CtId = OrderId
        DiscountedPrice = TPrice
        DomainCycleInfo = DomainCycleName
        ' The DomainPrice parameter hides the property of the same name, so the backing field is
        ' assigned directly.
        DomDiscountedPrice = DomainPrice
        DomSetupPrice = DomainPriceSetup
        SetupPrice = TSetup
        Prorate = Prorated
        EndDate = ProrateEndDate
        Quantity = Qty
        ' Me. is required because the PackageId parameter hides the property of the same name
        ' inside this body.
        Me.PackageId = PackageId
        ' These four values go straight into backing fields; their properties are Private, so code
        ' outside this class can neither read nor change them.
        _CommissionInPercentage = CommissionInPercentage
        _MarkupInPercentage = MarkupInPercentage
        _CommissionAmount = CommissionAmount
        _MarkupAmount = MarkupAmount
    End Sub

    Private _PackageId As String
    Private _CommissionInPercentage As Double
    Private Property CommissionInPercentage As Double
        Get
            Return _CommissionInPercentage
        End Get
        Set(ByVal value As Double)
            _CommissionInPercentage = value
        End Set
    End Property

    Private _MarkupInPercentage As Double
    Private Property MarkupInPercentage As Double
        Get
            Return _MarkupInPercentage
        End Get
        Set(ByVal value As Double)
            _MarkupInPercentage = value
        End Set
    End Property

    Private _CommissionAmount As Double
    Private Property CommissionAmount As Double
        Get
            Return _CommissionAmount
        End Get
        Set(ByVal value As Double)
            _CommissionAmount = value
        End Set
    End Property

    Private _MarkupAmount As Double
    Private Property MarkupAmount As Double
        Get
            Return _MarkupAmount
        End Get
        Set(ByVal value As Double)
            _MarkupAmount = value
        End Set
    End Property

    Public Property PackageId As String
        Get
            Return _PackageId
        End Get
        Set(ByVal value As String)
            _PackageId = value
        End Set
    End Property

    Public Property CurrentDomainCycleId() As String
        Get
            Return MyDomainCycleId
        End Get
        Set(ByVal value As String)
            MyDomainCycleId = value
        End Set
    End Property

    Public Property CurrentCycleId() As String
        Get
            Return MyCycleId
        End Get
        Set(ByVal value As String)
            MyCycleId = value
        End Set
    End Property

    Public Property DomainCycle() As String
        Get
            Return DomainCycleInfo
        End Get
        Set(ByVal value As String)
            DomainCycleInfo = value
        End Set
    End Property

    Public Property DomainPrice() As Double
        Get
            Return DomDiscountedPrice
        End Get
        Set(ByVal value As Double)
            DomDiscountedPrice = value
        End Set
    End Property

    Public Property SetupPriceDomain() As Double
        Get
            Return DomSetupPrice
        End Get
        Set(ByVal value As Double)
            DomSetupPrice = value
        End Set
    End Property

    Public Property CartId() As String
        Get
            Return CtId
        End Get
        Set(ByVal value As String)
            CtId = value
        End Set
    End Property

    Public Property PackageName() As String
        Get
            Return PName
        End Get
        Set(ByVal value As String)
            PName = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by the field named DiscountedPrice; the class stores the amount as given and never
    ''' applies any discount itself.
    ''' </summary>
    Public Property Price() As Double
        Get
            Return DiscountedPrice
        End Get
        Set(ByVal value As Double)
            DiscountedPrice = value
        End Set
    End Property

    Public Property PriceSetup() As Double
        Get
            Return SetupPrice
        End Get
        Set(ByVal value As Double)
            SetupPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the CycleName argument, while the cycle's ID is kept separately in CurrentCycleId.
    ''' </summary>
    Public Property Cycle() As String
        Get
            Return CycleInfo
        End Get
        Set(ByVal value As String)
            CycleInfo = value
        End Set
    End Property

    Public Property DomainName() As String
        Get
            Return Domain
        End Get
        Set(ByVal value As String)
            Domain = value
        End Set
    End Property

    Public Property IsProrated() As Boolean
        Get
            Return Prorate
        End Get
        Set(ByVal value As Boolean)
            Prorate = value
        End Set
    End Property

    ''' <summary>
    ''' Stored whatever IsProrated says; nothing here ties the date to the flag.
    ''' </summary>
    Public Property ProratedEndDate() As Date
        Get
            Return EndDate
        End Get
        Set(ByVal value As Date)
            EndDate = value
        End Set
    End Property

    ''' <summary>
    ''' Free text; nothing here restricts it to a known set of values.
    ''' </summary>
    Public Property PackageType() As String
        Get
            Return PType
        End Get
        Set(ByVal value As String)
            PType = value
        End Set
    End Property

    ''' <summary>
    ''' The only member with an XmlElement attribute. The class has no parameterless constructor,
    ''' which XmlSerializer needs in order to create an instance.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Property_Quantity")>
    Public Property OrderQuantity() As Integer
        Get
            Return Quantity
        End Get
        Set(ByVal value As Integer)
            Quantity = value
        End Set
    End Property
End Class

''' <summary>
''' A cart line for an add-on, with the same priced fields as OrderCart minus the domain fields and
''' PackageId, and without the Serializable attribute.
''' </summary>
Public Class OrderAddOns
    Private AddOnName As String
    Private PType As String
    Private CycleInfo As String
    Private MyCycleId As String
    Private DiscountedPrice As Double
    Private CtId As String
    Private SetupPrice As Double
    Private Prorate As Boolean
    Private EndDate As Date
    ''' <summary>
    ''' The constructor, the only one this class has, always replaces this with Qty.
    ''' </summary>
    Private Quantity As Integer = 1

    ''' <summary>
    ''' PackName is stored as AddOnName and read back as PackageName, and OrderId becomes CartId; no
    ''' arithmetic is done on any of the amounts.
    ''' </summary>
    Public Sub New(ByVal PackType As String, ByVal CycleId As String, ByVal CycleName As String, ByVal TSetup As Double, ByVal TPrice As Double, ByVal PackName As String, ByVal OrderId As String, ByVal ProrateEndDate As Date, ByVal Prorated As Boolean, ByVal Qty As Integer, ByVal CommissionInPercentage As Double, ByVal MarkupInPercentage As Double, ByVal CommissionAmount As Double, ByVal MarkupAmount As Double)
        MyCycleId = CycleId
        PType = PackType
        CycleInfo = CycleName
        ' Unlike the other fields, the price is set through its property, whose setter just stores
        ' into DiscountedPrice.
        Price = TPrice
        AddOnName = PackName
        CtId = OrderId
        SetupPrice = TSetup
        Prorate = Prorated
        EndDate = ProrateEndDate
        Quantity = Qty
        ' As in OrderCart, the commission and markup figures sit behind Private properties and are
        ' reachable only from inside this class.
        _CommissionInPercentage = CommissionInPercentage
        _MarkupInPercentage = MarkupInPercentage
        _CommissionAmount = CommissionAmount
        _MarkupAmount = MarkupAmount
    End Sub

    Private _CommissionInPercentage As Double
    Private Property CommissionInPercentage As Double
        Get
            Return _CommissionInPercentage
        End Get
        Set(ByVal value As Double)
            _CommissionInPercentage = value
        End Set
    End Property

    Private _MarkupInPercentage As Double
    Private Property MarkupInPercentage As Double
        Get
            Return _MarkupInPercentage
        End Get
        Set(ByVal value As Double)
            _MarkupInPercentage = value
        End Set
    End Property

    Private _CommissionAmount As Double
    Private Property CommissionAmount As Double
        Get
            Return _CommissionAmount
        End Get
        Set(ByVal value As Double)
            _CommissionAmount = value
        End Set
    End Property

    Private _MarkupAmount As Double
    Private Property MarkupAmount As Double
        Get
            Return _MarkupAmount
        End Get
        Set(ByVal value As Double)
            _MarkupAmount = value
        End Set
    End Property

    Public Property PriceSetup() As Double
        Get
            Return SetupPrice
        End Get
        Set(ByVal value As Double)
            SetupPrice = value
        End Set
    End Property

    Public Property ProratedEndDate() As Date
        Get
            Return EndDate
        End Get
        Set(ByVal value As Date)
            EndDate = value
        End Set
    End Property

    Public Property IsProrated() As Boolean
        Get
            Return Prorate
        End Get
        Set(ByVal value As Boolean)
            Prorate = value
        End Set
    End Property

    Public Property CartId() As String
        Get
            Return CtId
        End Get
        Set(ByVal value As String)
            CtId = value
        End Set
    End Property

    Public Property CurrentCycleId() As String
        Get
            Return MyCycleId
        End Get
        Set(ByVal value As String)
            MyCycleId = value
        End Set
    End Property

    Public Property PackageName() As String
        Get
            Return AddOnName
        End Get
        Set(ByVal value As String)
            AddOnName = value
        End Set
    End Property

    Public Property Price() As Double
        Get
            Return DiscountedPrice
        End Get
        Set(ByVal value As Double)
            DiscountedPrice = value
        End Set
    End Property

    Public Property Cycle() As String
        Get
            Return CycleInfo
        End Get
        Set(ByVal value As String)
            CycleInfo = value
        End Set
    End Property

    Public Property PackageType() As String
        Get
            Return PType
        End Get
        Set(ByVal value As String)
            PType = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElement(ElementName:="Property_Quantity")>
    Public Property OrderQuantity() As Integer
        Get
            Return Quantity
        End Get
        Set(ByVal value As Integer)
            Quantity = value
        End Set
    End Property
End Class

''' <summary>
''' Describes a package offered for selection: ID, name, cycle, proration and customization flags,
''' plus free-text add-on, domain and comment options, all copied from the constructor.
''' </summary>
Public Class SelectedHosting
    Private CycleInfo As String
    Private PName As String
    Private Prorate As Boolean
    Private AddonOption As String
    Private DomainOption As String
    Private Comment As String
    Private Package As String
    Private Customize As Boolean
    ''' <summary>
    ''' Declared as String although IsCustomized exposes it as Boolean, so Visual Basic converts the
    ''' value on every get and set.
    ''' </summary>
    Private Customized As String

    Public Property PackageName() As String
        Get
            Return PName
        End Get
        Set(ByVal value As String)
            PName = value
        End Set
    End Property

    Public Property Cycle() As String
        Get
            Return CycleInfo
        End Get
        Set(ByVal value As String)
            CycleInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Set from DoProrate; a plain stored flag with no date attached.
    ''' </summary>
    Public Property IsProratable() As Boolean
        Get
            Return Prorate
        End Get
        Set(ByVal value As Boolean)
            Prorate = value
        End Set
    End Property

    Public Property PackageId() As String
        Get
            Return Package
        End Get
        Set(ByVal value As String)
            Package = value
        End Set
    End Property

    ''' <summary>
    ''' This and AssociateDomain hold plain text options copied from the constructor; this class
    ''' does not interpret them.
    ''' </summary>
    Public Property AssociateAddon() As String
        Get
            Return AddonOption
        End Get
        Set(ByVal value As String)
            AddonOption = value
        End Set
    End Property

    Public Property AssociateDomain() As String
        Get
            Return DomainOption
        End Get
        Set(ByVal value As String)
            DomainOption = value
        End Set
    End Property

    Public Property PackageComment() As String
        Get
            Return Comment
        End Get
        Set(ByVal value As String)
            Comment = value
        End Set
    End Property

    Public Property IsCustomizable() As Boolean
        Get
            Return Customize
        End Get
        Set(ByVal value As Boolean)
            Customize = value
        End Set
    End Property

    ''' <summary>
    ''' Reading applies Visual Basic's Boolean conversion to the stored text: "True" or "False" in
    ''' any letter case, or a number where 0 gives False and any other gives True, so "1" reads as
    ''' True. Other text throws InvalidCastException, and writing stores "True" or "False".
    ''' </summary>
    Public Property IsCustomized() As Boolean
        Get
            Return Customized
        End Get
        Set(ByVal value As Boolean)
            Customized = value
        End Set
    End Property

    ''' <summary>
    ''' PackId becomes PackageId and the CycleId argument is stored as Cycle; CustomizedAlready is
    ''' kept as raw text and only converted when IsCustomized is read.
    ''' </summary>
    Public Sub New(ByVal PackId As String, ByVal PackName As String, ByVal CycleId As String, ByVal DoProrate As Boolean, ByVal AddOnOpt As String, ByVal DomainOpt As String, ByVal PackComment As String, ByVal Customizable As Boolean, ByVal CustomizedAlready As String)
        Package = PackId
        CycleInfo = CycleId
        PName = PackName
        Prorate = DoProrate
        AddonOption = AddOnOpt
        DomainOption = DomainOpt
        Comment = PackComment
        Customize = Customizable
        Customized = CustomizedAlready
    End Sub
End Class
