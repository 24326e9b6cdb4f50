' Holds a person's name, phone, address and job details as sixteen strings, each behind a matching
' property that reads or writes its field directly. Every field and property is declared Private,
' so the values can only be set and read by code inside this class, and the Methods region holds
' no members.
Imports Microsoft.VisualBasic

Public Class ADUserAccount


#Region "Properties"
    ''' <summary>
    ''' Backing fields start as Nothing, not empty strings, until a setter runs. No field is
    ''' validated, trimmed or checked against the others, so DisplayName need not agree with
    ''' FirstName, Initials and LastName.
    ''' </summary>
    Private _DisplayName As String
    Private _FirstName As String
    Private _LastName As String
    Private _Initials As String
    ''' <summary>
    ''' Home, mobile, business and fax numbers are kept as free text, so any formatting or
    ''' separators are stored exactly as given.
    ''' </summary>
    Private _HomePhone As String
    Private _MobilePhone As String
    Private _BusinessPhone As String
    Private _Fax As String
    ''' <summary>
    ''' Address parts are stored separately, and State and ZipCode hold any text with no check
    ''' against Country.
    ''' </summary>
    Private _Address As String
    Private _City As String
    Private _Country As String
    Private _State As String
    Private _ZipCode As String
    Private _Company As String
    Private _JobTitle As String
    Private _Department As String
#End Region
#Region "Accessors"

    ''' <summary>
    ''' Each accessor below only copies between the caller and its field, so a get returns exactly
    ''' what the last set stored, Nothing included. Because every accessor is Private, renaming one
    ''' only affects code inside this class.
    ''' </summary>
    Private Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
        Set(ByVal value As String)
            _DisplayName = value
        End Set
    End Property

    Private Property FirstName() As String
        Get
            Return _FirstName
        End Get
        Set(ByVal value As String)
            _FirstName = value
        End Set
    End Property

    Private Property LastName() As String
        Get
            Return _LastName
        End Get
        Set(ByVal value As String)
            _LastName = value
        End Set
    End Property

    Private Property Initials() As String
        Get
            Return _Initials
        End Get
        Set(ByVal value As String)
            _Initials = value
        End Set
    End Property

    Private Property HomePhone() As String
        Get
            Return _HomePhone
        End Get
        Set(ByVal value As String)
            _HomePhone = value
        End Set
    End Property

    Private Property MobilePhone() As String
        Get
            Return _MobilePhone
        End Get
        Set(ByVal value As String)
            _MobilePhone = value
        End Set
    End Property

    Private Property BusinessPhone() As String
        Get
            Return _BusinessPhone
        End Get
        Set(ByVal value As String)
            _BusinessPhone = value
        End Set
    End Property

    Private Property Fax() As String
        Get
            Return _Fax
        End Get
        Set(ByVal value As String)
            _Fax = value
        End Set
    End Property

    Private Property Address() As String
        Get
            Return _Address
        End Get
        Set(ByVal value As String)
            _Address = value
        End Set
    End Property

    Private Property City() As String
        Get
            Return _City
        End Get
        Set(ByVal value As String)
            _City = value
        End Set
    End Property

    Private Property Country() As String
        Get
            Return _Country
        End Get
        Set(ByVal value As String)
            _Country = value
        End Set
    End Property

    Private Property State() As String
        Get
            Return _State
        End Get
        Set(ByVal value As String)
            _State = value
        End Set
    End Property

    Private Property ZipCode() As String
        Get
            Return _ZipCode
        End Get
        Set(ByVal value As String)
            _ZipCode = value
        End Set
    End Property

    Private Property Company() As String
        Get
            Return _Company
        End Get
        Set(ByVal value As String)
            _Company = value
        End Set
    End Property

    Private Property JobTitle() As String
        Get
            Return _JobTitle
        End Get
        Set(ByVal value As String)
            _JobTitle = value
        End Set
    End Property

    Private Property Department() As String
        Get
            Return _Department
        End Get
        Set(ByVal value As String)
            _Department = value
        End Set
    End Property
#End Region
#Region "Methods"

#End Region
End Class
