Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' A hosted organisation with its customer and its place in the directory, as the hosted-OU web methods
    ''' search, add, change and remove them. The unit itself is made in the hosted domain's
    ''' directory (RemoteServer.ActiveDirectory.HostedDirectory, an "organizationalunit" object at OULDAPURL).
    ''' </summary>
    <Serializable()>
    Public Class OrganizationalUnitDetail
        Inherits OrganizationalUnit

#Region "Properties"

        Public Property CompanyId As Integer
        Public Property CustomerName As String = String.Empty
        Public Property CustomerCompanyName As String = String.Empty
        ''' <summary>The hosted domain's DNS name.</summary>
        Public Property ADDomainName As String = String.Empty
        ''' <summary>The unit's LDAP path (LDAP://OU=…,DC=…).</summary>
        Public Property OULDAPURL As String = String.Empty

#End Region

#Region "Lists"

        ''' <summary>
        ''' The hosted organisations of the company's customers matching the filters, by name (each text filter
        ''' matches part of the value; blank: any; CustomerId above 0 narrows to one customer).
        ''' </summary>
        Public Overloads Shared Function GetOrganizationalUnits(ByVal OrgName As String, ByVal CustomerId As Integer, ByVal CompanyId As Object, ByVal CustomerName As String,
                                                      ByVal CustomerCompanyName As String, ByVal DomainName As String) As List(Of OrganizationalUnitDetail)
            Dim result As New List(Of OrganizationalUnitDetail)
            For Each row As DataRow In DBCore.ActiveDirectory.SearchHostedOrgs(OrgName, CustomerId, DBCore.General.ToInt(CompanyId), CustomerName, CustomerCompanyName, DomainName).Rows
                Dim unit As New OrganizationalUnitDetail()
                unit.Fill(row)
                result.Add(unit)
            Next
            Return result
        End Function

        Protected Friend Overrides Sub Fill(ByVal Row As DataRow)
            MyBase.Fill(Row)
            CompanyId = CInt(Row("CompanyId"))
            CustomerName = Row("CustomerName").ToString()
            CustomerCompanyName = Row("CustomerCompanyName").ToString()
            ADDomainName = Row("ADDomainName").ToString()
            OULDAPURL = Row("OULDAPURL").ToString()
        End Sub

#End Region

#Region "Changes"

        ''' <summary>
        ''' Adds a hosted organisation for OU.CustomerId: an organisational unit named after OU.OrganizationName
        ''' (its internal name: the name's letters and digits and the customer id, made unique) in the hosted
        ''' domain OU.ADDomainId (0: the first domain), whose users log on with OU.UPNSuffix (empty: the domain's
        ''' name). AssociatedKey is the new HostedOrgId.
        ''' </summary>
        Public Shared Function CreateOrganizationalUnit(ByVal OU As OrganizationalUnitDetail) As ResponseArguments
            Const Title As String = "Create organizational unit"
            If OU Is Nothing OrElse String.IsNullOrWhiteSpace(OU.OrganizationName) Then Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The organization name is missing.", False)
            Dim companyId As Integer
            Using customer As SqlDataReader = DBCore.General.ReadRowById(Nothing, "HB_tblCustomers", "CustomerId", OU.CustomerId)
                If Not customer.Read() Then Return New ResponseArguments(Title, ResponseCodes.InvalidInput, "There is no customer " & OU.CustomerId & ".", False)
                companyId = CInt(customer("CompanyId"))
            End Using
            Dim domainId As Integer = If(OU.ADDomainId > 0, OU.ADDomainId, DBCore.ActiveDirectory.GetFirstADDomainId(Nothing))
            If domainId = 0 Then Return New ResponseArguments(Title, ResponseCodes.NoActiveServerFound, "No hosted Active Directory domain.", False)
            Dim domain As New DBCore.Exchange2007.Standalone.ADDomain(CStr(domainId))
            Dim suffix As String = If(String.IsNullOrWhiteSpace(OU.UPNSuffix), domain.DomainName, OU.UPNSuffix).Trim().ToLowerInvariant()
            If Not Regex.IsMatch(suffix, "^[a-z0-9-]+(\.[a-z0-9-]+)+$") Then Return New ResponseArguments(Title, ResponseCodes.InvalidInput, """" & OU.UPNSuffix & """ is not a valid domain name.", False)

            Dim baseName As String = Regex.Replace(OU.OrganizationName.ToLowerInvariant(), "[^a-z0-9]", String.Empty)
            If baseName.Length = 0 Then baseName = "org"
            Dim internalName As String = baseName & OU.CustomerId
            Dim counter As Integer = 1
            While DBCore.ActiveDirectory.HostedOrgNameExists(Nothing, domainId, internalName)
                counter += 1
                internalName = baseName & OU.CustomerId & "-" & counter
            End While
            Dim path As String = "LDAP://OU=" & internalName & ",DC=" & String.Join(",DC=", domain.DomainName.Split("."c))

            Dim directory As New RemoteServer.ActiveDirectory.HostedDirectory(domain)
            directory.SaveOrganizationalUnit(path, New JObject(
                New JProperty("name", internalName), New JProperty("displayName", OU.OrganizationName.Trim()), New JProperty("upnSuffix", suffix),
                New JProperty("customerId", OU.CustomerId)))
            Dim hostedOrgId As Integer = DBCore.ActiveDirectory.InsertHostedOrg(Nothing, OU.CustomerId, companyId, OU.SubscriptionId, OU.PlanId, OU.ServiceTypeId,
                                                                                domainId, OU.OrganizationName.Trim(), internalName, suffix, path)
            Return New ResponseArguments(Title, ResponseCodes.Success, "Organizational unit " & internalName & " created successfully.", True, CStr(hostedOrgId))
        End Function

        ''' <summary>
        ''' Changes the name of a hosted organisation (OU.OrganizationId) and its users' logon domain
        ''' (OU.UPNSuffix; empty: unchanged).
        ''' </summary>
        Public Shared Function UpdateOrganizationalUnit(ByVal OU As OrganizationalUnitDetail) As ResponseArguments
            Const Title As String = "Update organizational unit"
            If OU Is Nothing OrElse String.IsNullOrWhiteSpace(OU.OrganizationName) Then Return New ResponseArguments(Title, ResponseCodes.RequiredField, "The organization name is missing.", False)
            Dim current As OrganizationalUnitDetail = Read(OU.OrganizationId)
            If current Is Nothing Then Return New ResponseArguments(Title, ResponseCodes.Record_Not_Found, "There is no hosted organization " & OU.OrganizationId & ".", False)
            Dim suffix As String = If(String.IsNullOrWhiteSpace(OU.UPNSuffix), current.UPNSuffix, OU.UPNSuffix.Trim().ToLowerInvariant())
            If Not Regex.IsMatch(suffix, "^[a-z0-9-]+(\.[a-z0-9-]+)+$") Then Return New ResponseArguments(Title, ResponseCodes.InvalidInput, """" & OU.UPNSuffix & """ is not a valid domain name.", False)
            Dim directory As New RemoteServer.ActiveDirectory.HostedDirectory(New DBCore.Exchange2007.Standalone.ADDomain(CStr(current.ADDomainId)))
            directory.SaveOrganizationalUnit(current.OULDAPURL, New JObject(New JProperty("displayName", OU.OrganizationName.Trim()), New JProperty("upnSuffix", suffix)))
            DBCore.ActiveDirectory.UpdateHostedOrg(Nothing, current.OrganizationId, OU.OrganizationName.Trim(), suffix)
            Return New ResponseArguments(Title, ResponseCodes.Success, "Organizational unit " & current.OUInternalName & " updated successfully.", True)
        End Function

        ''' <summary>
        ''' Removes a hosted organisation that has no directory user and no Exchange organisation any more.
        ''' </summary>
        Public Shared Function RemoveOrganizationalUnit(ByVal HostedOrganizationId As Integer) As ResponseArguments
            Const Title As String = "Remove organizational unit"
            Dim current As OrganizationalUnitDetail = Read(HostedOrganizationId)
            If current Is Nothing Then Return New ResponseArguments(Title, ResponseCodes.Record_Not_Found, "There is no hosted organization " & HostedOrganizationId & ".", False)
            If DBCore.ActiveDirectory.CountHostedOrgContents(Nothing, HostedOrganizationId) > 0 Then
                Return New ResponseArguments(Title, ResponseCodes.OperationNotAllowed, "The organizational unit " & current.OUInternalName & " still has users or Exchange organizations.", False)
            End If
            Dim directory As New RemoteServer.ActiveDirectory.HostedDirectory(New DBCore.Exchange2007.Standalone.ADDomain(CStr(current.ADDomainId)))
            directory.RemoveOrganizationalUnit(current.OULDAPURL)
            DBCore.ActiveDirectory.DeleteHostedOrg(Nothing, HostedOrganizationId)
            Return New ResponseArguments(Title, ResponseCodes.Success, "Organizational unit " & current.OUInternalName & " removed successfully.", True)
        End Function

        ''' <summary>
        ''' A hosted organisation, or Nothing when there is none.
        ''' </summary>
        Friend Shared Function Read(ByVal HostedOrgId As Integer) As OrganizationalUnitDetail
            Dim table As New DataTable()
            Using dr As SqlDataReader = DBCore.ActiveDirectory.GetHostedOrg(HostedOrgId)
                table.Load(dr)
            End Using
            If table.Rows.Count = 0 Then Return Nothing
            Dim unit As New OrganizationalUnitDetail()
            unit.Fill(table.Rows(0))
            Return unit
        End Function

#End Region

    End Class

End Namespace
