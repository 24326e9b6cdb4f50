Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' Customers (HB_tblCustomers) and their contacts (HB_tblCustomerContacts). A customer whose
    ''' OwnerId is not 0 stands for the company OwnerId (a reseller's account with its parent company,
    ''' or the provider's own account).
    ''' </summary>
    Partial Public Class Clients

        ''' <summary>
        ''' The customer row: FirstName, LastName, CompanyName, PrimaryEmail, CompanyId, OwnerId,
        ''' LocaleId, LanguageId, PassportLogin, PassportPassword, StillCustomer, LinkedADUserId…
        ''' </summary>
        Public Shared Function GetCustomerByCustomerId(ByVal CustomerId As Object) As SqlDataReader
            Return General.ReadRowById(Nothing, "HB_tblCustomers", "CustomerId", CustomerId)
        End Function

        ''' <summary>
        ''' The customer row, only if the customer belongs to the company.
        ''' </summary>
        Public Shared Function GetCustomer(ByVal CustomerId As Object, ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT * FROM HB_tblCustomers WHERE CustomerId = @CustomerId AND CompanyId = @CompanyId",
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

        ''' <summary>
        ''' The customer whose own white-label address (ClientWhiteLabelURL) contains the given
        ''' "//host/" text, with the customer's branding columns (ClientCPLogo, CLoginLogo,
        ''' ShowLogoOnHeader, ClientCPBName, ClientCPBackground, CompanyName, ClientCWUrl,
        ''' ClientWhiteLabelURL, ClientCopyRightText). No row when no customer claims the address.
        ''' </summary>
        Public Shared Function GetCustomerByURL(ByVal URL As String) As SqlDataReader
            If String.IsNullOrWhiteSpace(URL) Then
                Return General.ExecuteReader(Nothing, "SELECT * FROM HB_tblCustomers WHERE 1 = 0")
            End If
            Dim pattern As String = "%" & URL.Trim() & "%"
            Return General.ExecuteReader(Nothing,
                "SELECT TOP 1 * FROM HB_tblCustomers WHERE ClientWhiteLabelURL <> N'' AND ClientWhiteLabelURL LIKE @Pattern AND StillCustomer = 1 ORDER BY CustomerId",
                General.Param("@Pattern", pattern))
        End Function

        ''' <summary>
        ''' The customer's contacts (ContactId, FirstName, LastName, PrimaryEmail — stored encrypted…).
        ''' </summary>
        Public Shared Function GetClientContacts(ByVal CustomerId As Object) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                "SELECT * FROM HB_tblCustomerContacts WHERE CustomerId = @CustomerId ORDER BY ContactId",
                General.Param("@CustomerId", General.ToInt(CustomerId)))
        End Function

    End Class

End Namespace
