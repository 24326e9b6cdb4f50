Imports System.Data.SqlClient
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A domain-name extension (TLD) a company sells: its own, or one of the companies above it
    ''' (the provider's catalogue reaches every reseller).
    ''' </summary>
    <Serializable()>
    Public Class TLDInfo

        Public Property TLDId As Integer

        ''' <summary>
        ''' The extension without its dot, e.g. "com".
        ''' </summary>
        Public Property TLD As String = String.Empty

        ''' <summary>
        ''' The registrar that registers it (0: none chosen).
        ''' </summary>
        Public Property RegistrarId As Integer

        ''' <summary>
        ''' The active TLDs the company sells, by name.
        ''' </summary>
        Public Shared Function GetTLDList(ByVal CompanyId As Integer) As List(Of TLDInfo)
            Return Read(String.Empty, General.Param("@CompanyId", CompanyId))
        End Function

        ''' <summary>
        ''' The active TLDs the company sells that are priced in the payment group, by name.
        ''' </summary>
        Public Shared Function GetTLDList(ByVal CompanyId As Integer, ByVal PaymentGroupId As Integer) As List(Of TLDInfo)
            Return Read(" AND EXISTS (SELECT 1 FROM HB_tblDomainTLDPrices p WHERE p.TLDID = t.TLDID AND p.PGID = @PGID)",
                        General.Param("@CompanyId", CompanyId), General.Param("@PGID", PaymentGroupId))
        End Function

        ''' <summary>
        ''' The condition on a TLD (alias t) that the company (parameter @CompanyId) sells it: its own,
        ''' its parent's or its parent's parent's.
        ''' </summary>
        Friend Const SoldByCompany As String =
            "t.CompanyId IN (SELECT c.CompanyId FROM HB_tblCompanies c WHERE c.CompanyId = @CompanyId " &
            "UNION SELECT c.ParentCompanyId FROM HB_tblCompanies c WHERE c.CompanyId = @CompanyId " &
            "UNION SELECT p.ParentCompanyId FROM HB_tblCompanies c INNER JOIN HB_tblCompanies p ON p.CompanyId = c.ParentCompanyId WHERE c.CompanyId = @CompanyId)"

        Private Shared Function Read(ByVal Condition As String, ByVal ParamArray Parameters() As SqlParameter) As List(Of TLDInfo)
            Dim found As New List(Of TLDInfo)
            Using reader As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT t.TLDID, t.TLD, t.RegistrarId FROM HB_tblDomainTLDs t WHERE t.IsActive = 1 AND " & SoldByCompany & Condition & " ORDER BY t.TLD",
                Parameters)
                While reader.Read()
                    found.Add(New TLDInfo With {.TLDId = CInt(reader("TLDID")), .TLD = reader("TLD").ToString(), .RegistrarId = CInt(reader("RegistrarId"))})
                End While
            End Using
            Return found
        End Function

    End Class

    ''' <summary>
    ''' The price of registering a TLD for one period (CycleId: the price row of HB_tblDomainTLDPrices)
    ''' in a payment group, as a company charges it: the listed price less its discount and, for a
    ''' commission-based reseller, plus the reseller's markup on the TLD.
    ''' </summary>
    <Serializable()>
    Public Class TLDPriceInfo

        Public Property TLDId As Integer
        Public Property TLD As String = String.Empty
        Public Property PaymentGroupId As Integer
        Public Property CycleId As Integer
        Public Property Years As Integer
        Public Property Price As Double
        Public Property CurrencySymbol As String = String.Empty

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Looks the price up. A TLD the company does not sell, or a period that is not the TLD's in
        ''' that payment group, throws ArgumentException.
        ''' </summary>
        Public Sub New(ByVal TLDId As Integer, ByVal PaymentGroupId As Integer, ByVal CycleId As Integer, ByVal CompanyId As Integer,
                       ByVal OrderType As Constants.DomainOrderTypes, ByVal IsCommissionReseller As Boolean)
            If OrderType <> Constants.DomainOrderTypes.Registration Then Throw New ArgumentOutOfRangeException(NameOf(OrderType))
            Using reader As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT t.TLD, p.Years, p.Price, p.Discount, g.CurrencySymbol, ISNULL(m.Markup, 0) AS Markup " &
                "FROM HB_tblDomainTLDs t INNER JOIN HB_tblDomainTLDPrices p ON p.TLDID = t.TLDID INNER JOIN HB_tblPaymentGroups g ON g.PGID = p.PGID " &
                "LEFT JOIN HB_tblResellerMarkups m ON m.ItemType = 3 AND m.ItemId = t.TLDID AND m.CompanyId = @CompanyId " &
                "WHERE t.TLDID = @TLDID AND p.CycleId = @CycleId AND p.PGID = @PGID AND t.IsActive = 1 AND " & TLDInfo.SoldByCompany,
                General.Param("@CompanyId", CompanyId), General.Param("@TLDID", TLDId), General.Param("@CycleId", CycleId), General.Param("@PGID", PaymentGroupId))
                If Not reader.Read() Then
                    Throw New ArgumentException("TLD " & TLDId & " has no registration price " & CycleId & " in payment group " & PaymentGroupId & " for the company.")
                End If
                Me.TLDId = TLDId
                Me.PaymentGroupId = PaymentGroupId
                Me.CycleId = CycleId
                TLD = reader("TLD").ToString()
                Years = CInt(reader("Years"))
                CurrencySymbol = reader("CurrencySymbol").ToString()
                Dim net As Double = CDbl(reader("Price")) - CDbl(reader("Discount"))
                If IsCommissionReseller Then net += net * CDbl(reader("Markup")) / 100
                Price = Utility.Utility.RoundTo2(net)
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' A category of TLDs (generic, country code…), for grouping them in a shop.
    ''' </summary>
    <Serializable()>
    Public Class TLDCategories

        Public Property CategoryId As Integer
        Public Property CategoryName As String = String.Empty

        Public Shared Function GetCategories() As List(Of TLDCategories)
            Return LookupList.Read("HB_tblTLDCategories", Function(id, name) New TLDCategories With {.CategoryId = id, .CategoryName = name})
        End Function

    End Class

    ''' <summary>
    ''' The purpose a domain is registered for, which some registries ask for (e.g. the .us nexus
    ''' purposes).
    ''' </summary>
    <Serializable()>
    Public Class TLDPurpose

        Public Property PurposeId As Integer
        Public Property PurposeCode As String = String.Empty
        Public Property PurposeName As String = String.Empty

        Public Shared Function GetPurposes() As List(Of TLDPurpose)
            Return LookupList.Read("HB_tblTLDPurposes", Function(id, name) New TLDPurpose With {.PurposeId = id, .PurposeName = name}, "PurposeCode",
                                   Sub(item, code) item.PurposeCode = code)
        End Function

    End Class

    ''' <summary>
    ''' The legal type of a registrant, which some registries ask for (e.g. the .ca legal types).
    ''' </summary>
    <Serializable()>
    Public Class TLDLegalTypes

        Public Property LegalTypeId As Integer
        Public Property LegalTypeCode As String = String.Empty
        Public Property LegalTypeName As String = String.Empty

        Public Shared Function GetLegalTypes() As List(Of TLDLegalTypes)
            Return LookupList.Read("HB_tblTLDLegalTypes", Function(id, name) New TLDLegalTypes With {.LegalTypeId = id, .LegalTypeName = name}, "LegalTypeCode",
                                   Sub(item, code) item.LegalTypeCode = code)
        End Function

    End Class

    ''' <summary>
    ''' Reads a list of the domain look-up tables (Id, Name and, for some, a Code column), by name.
    ''' </summary>
    Friend NotInheritable Class LookupList

        Friend Shared Function Read(Of T)(ByVal Table As String, ByVal Make As Func(Of Integer, String, T),
                                          Optional ByVal CodeColumn As String = Nothing, Optional ByVal SetCode As Action(Of T, String) = Nothing) As List(Of T)
            Dim found As New List(Of T)
            ' Table and CodeColumn are this file's own constant names.
            Using reader As SqlDataReader = General.ExecuteReader(Nothing,
                "SELECT Id, Name" & If(CodeColumn Is Nothing, String.Empty, ", " & CodeColumn) & " FROM " & Table & " WHERE IsActive = 1 ORDER BY Name")
                While reader.Read()
                    Dim item As T = Make(CInt(reader("Id")), reader("Name").ToString())
                    If SetCode IsNot Nothing Then SetCode(item, reader(CodeColumn).ToString())
                    found.Add(item)
                End While
            End Using
            Return found
        End Function

    End Class

End Namespace
