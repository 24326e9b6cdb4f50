' Holds fourteen values for one order record and maps each public property to a fixed Property_
' element under a Class_CRMHosting root for System.Xml.Serialization. Besides the package, cycle,
' cart and billing fields, it carries a unique name, a server member identifier, a locale and a
' currency code, all plain strings. The properties store whatever they receive. The public
' constructor sets every field from its eight arguments, and the private one sets only the
' quantity.
Imports System.Xml.Serialization

<XmlRoot(ElementName:="Class_CRMHosting")>
Public Class CRMHostingOrder
    Private Domain As String
    Private CartId As String
    Private Package As Integer
    Private Parent As String
    Private Cycle As Integer
    Private InOrder As Boolean
    Private Prorated As Boolean
    Private StartDate As Date
    Private EndDate As Date
    ''' <summary>
    ''' UName and ServerId are filled only from the constructor arguments OrgUniqueName and
    ''' ServerGroupMemberId, or later through UniqueName and ServerMemberID.
    ''' </summary>
    Private UName As String
    Private ServerId As String
    Private Quantity As Integer
    Private LocaleId As String
    Private ISOCurrencyID As String

    ''' <summary>
    ''' XmlSerializer writes these public properties, not the fields. A String left as Nothing is
    ''' omitted from the output, while Integer, Boolean and Date values are always written.
    ''' </summary>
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

    <XmlElement(ElementName:="Property_UniqueName")>
    Public Property UniqueName As String
        Get
            Return UName
        End Get
        Set(value As String)
            UName = value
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

    <XmlElement(ElementName:="Property_ServerMemberID")>
    Public Property ServerMemberID As String
        Get
            Return ServerId
        End Get
        Set(value As String)
            ServerId = value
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

    <XmlElement(ElementName:="Property_Locale")>
    Public Property Locale As String
        Get
            Return LocaleId
        End Get
        Set(value As String)
            LocaleId = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_ISOCurrency")>
    Public Property ISOCurrency As String
        Get
            Return ISOCurrencyID
        End Get
        Set(value As String)
            ISOCurrencyID = value
        End Set
    End Property

    ''' <summary>
    ''' Code outside the class cannot call this constructor. It sets Quantity to 1 and leaves
    ''' CartId, Domain, Parent and the four CRM strings as Nothing.
    ''' </summary>
    Private Sub New()
        Me.Quantity = 1
    End Sub

    Public Sub New(AssociatedDomainName As String, PackId As Integer, ParentId As String,
                   CycleId As Integer, OrgUniqueName As String, ServerGroupMemberId As String,
                   LocaleId As String, ISOCurrencyID As String)
        Me.Quantity = 1
        Me.Domain = AssociatedDomainName
        Me.Package = PackId
        Me.Parent = ParentId
        Me.Cycle = CycleId
        ' A new GUID string is made each time, so repeated orders with equal arguments still carry
        ' distinct IDs.
        Me.CartId = Guid.NewGuid.ToString
        Me.InOrder = False
        Me.Prorated = False
        ' Date.Now is read separately for each date, so EndDate can trail StartDate by a moment.
        Me.StartDate = Date.Now
        Me.EndDate = Date.Now
        Me.UName = OrgUniqueName
        Me.ServerId = ServerGroupMemberId
        ' The parameters LocaleId and ISOCurrencyID hide the fields of the same names, so these
        ' two lines assign through the properties. Writing LocaleId = LocaleId here would only
        ' assign the parameter to itself.
        Me.Locale = LocaleId
        Me.ISOCurrency = ISOCurrencyID
    End Sub
End Class
