' Carries one order record of ten values and maps it to XML under a Class_WorkFolderHosting root,
' each public property bound to a Property_ element for System.Xml.Serialization. Values pass
' unchanged between the properties and their private fields, so Nothing, zero and negative numbers
' are all accepted. The public constructor fills everything and generates a cart ID, and the
' private one sets only the quantity.
Imports System.Xml.Serialization

<XmlRoot(ElementName:="Class_WorkFolderHosting")>
Public Class WorkFolderHostingOrder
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

    ''' <summary>
    ''' Stored XML depends on these ElementName strings. A property can be renamed freely, but a
    ''' changed element name stops older XML from filling that property.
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
    ''' Code outside the class cannot call this constructor. Quantity becomes 1, and all other
    ''' fields keep their defaults: Nothing for the strings, False for the flags and Date.MinValue
    ''' for the dates.
    ''' </summary>
    Private Sub New()
        Me.Quantity = 1
    End Sub


    ''' <summary>
    ''' A new order always starts with Order and IsProrated False and Quantity 1.
    ''' </summary>
    Public Sub New(AssociatedDomainName As String, PackId As Integer, ParentId As String, CycleId As Integer)
        Me.Quantity = 1
        Me.Domain = AssociatedDomainName
        Me.Package = PackId
        Me.Parent = ParentId
        Me.Cycle = CycleId
        ' A different GUID string is made on every construction, so equal arguments still give
        ' different IDs.
        Me.CartId = Guid.NewGuid.ToString
        Me.InOrder = False
        Me.Prorated = False
        ' Date.Now is called again for EndDate, which therefore equals StartDate or is slightly
        ' later.
        Me.StartDate = Date.Now
        Me.EndDate = Date.Now
    End Sub
End Class
