' Holds one domain order record, made of sixteen fields plus two auto-implemented properties, and
' maps it to XML under a Class_Domain root for System.Xml.Serialization. Where the hosting records
' have a package, it has an Integer TLDId, and it adds a transfer flag, a transfer code and
' several registrant strings. The properties store values unchecked. The public constructor fills
' everything from its twelve arguments, and the private one sets only the quantity.
Imports System.Xml.Serialization

<XmlRoot(ElementName:="Class_Domain")>
Public Class DomainOrder
    Private Domain As String
    Private CartId As String
    Private TLD As Integer
    Private Parent As String
    Private Cycle As Integer
    Private Transfer As Boolean
    Private InOrder As Boolean
    Private TCode As String
    Private Prorated As Boolean
    Private StartDate As Date
    Private EndDate As Date
    Private Quantity As Integer
    Private LegalType As String
    Private USCategory As String
    Private USAppPurpose As String
    Private ResidentCountry As String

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

    ''' <summary>
    ''' These two properties have no XmlElement attribute, so XmlSerializer writes them under their
    ''' own names, RegistrantType and IDCardVATNumber, not a Property_ name. Renaming either one
    ''' changes the XML.
    ''' </summary>
    Public Property RegistrantType As String
    Public Property IDCardVATNumber As String

    <XmlElement(ElementName:="Property_CartId")>
    Public Property ID As String
        Get
            Return CartId
        End Get
        Set(value As String)
            CartId = value
        End Set
    End Property

    ''' <summary>
    ''' TLDId is stored as an Integer, so an unset value is 0, not Nothing.
    ''' </summary>
    <XmlElement(ElementName:="Property_TLDId")>
    Public Property TLDId As Integer
        Get
            Return TLD
        End Get
        Set(value As Integer)
            TLD = value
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

    <XmlElement(ElementName:="Property_TransferCode")>
    Public Property TransferCode As String
        Get
            Return TCode
        End Get
        Set(value As String)
            TCode = value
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

    ''' <summary>
    ''' Nothing links IsTransfer to TransferCode. Both are kept exactly as passed, so a False flag
    ''' with a code, or True with Nothing, is stored as is.
    ''' </summary>
    <XmlElement(ElementName:="Property_IsTransfer")>
    Public Property IsTransfer As Boolean
        Get
            Return Transfer
        End Get
        Set(value As Boolean)
            Transfer = value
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

    <XmlElement(ElementName:="Property_LegalType")>
    Public Property LegalTypeID As String
        Get
            Return LegalType
        End Get
        Set(value As String)
            LegalType = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_USCategory")>
    Public Property USCategoryID As String
        Get
            Return USCategory
        End Get
        Set(value As String)
            USCategory = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_USAppPurpose")>
    Public Property USAppPurposeID As String
        Get
            Return USAppPurpose
        End Get
        Set(value As String)
            USAppPurpose = value
        End Set
    End Property

    <XmlElement(ElementName:="Property_ResidentCountry")>
    Public Property ResidentCountryID() As String
        Get
            Return ResidentCountry
        End Get
        Set(ByVal value As String)
            ResidentCountry = value
        End Set
    End Property

    ''' <summary>
    ''' Code outside the class cannot call this constructor. Every field except Quantity keeps its
    ''' default, so TLD is 0, the strings are Nothing and the dates are Date.MinValue.
    ''' </summary>
    Private Sub New()
        Me.Quantity = 1
    End Sub

    ''' <summary>
    ''' The parameters DomainName, ParentId, CycleId, IsTransfer and TransferCode hide the
    ''' properties of the same names, which is why the body writes the fields through Me. Arguments
    ''' bind by position, so the last two are the VAT number and then the registrant type.
    ''' </summary>
    Public Sub New(DomainName As String, IdTLD As Integer, ParentId As String,
                   CycleId As Integer, IsTransfer As Boolean, TransferCode As String,
                   USLegalTypeID As String, CategoryID As String, AppPurpose As String,
                   USResidentCountryID As String, SEIDCardVATNumber As String,
                   SERegistrantType As String)
        Me.Quantity = 1
        Me.Domain = DomainName
        Me.TLD = IdTLD
        Me.Parent = ParentId
        Me.Cycle = CycleId
        Me.Transfer = IsTransfer
        ' Each order gets fresh GUID text that does not depend on the domain name, so two orders
        ' for one domain still differ in ID.
        Me.CartId = Guid.NewGuid.ToString
        Me.InOrder = False
        Me.TCode = TransferCode
        Me.Prorated = False
        Me.StartDate = Date.Now
        Me.EndDate = Date.Now
        ' These four values go through their property setters, which store them unchanged.
        Me.LegalTypeID = USLegalTypeID
        Me.USCategoryID = CategoryID
        Me.USAppPurposeID = AppPurpose
        Me.ResidentCountryID = USResidentCountryID
        Me.RegistrantType = SERegistrantType
        ' This is assigned in the reverse of the parameter order. Both values are String, so
        ' swapping them at a call site compiles without error and stores each under the other
        ' property.
        Me.IDCardVATNumber = SEIDCardVATNumber
    End Sub
End Class
