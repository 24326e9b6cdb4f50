Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' A hosted organisation: a customer's organisational unit in a hosted Active Directory
    ''' domain, made for a subscription (SubscriptionId, PlanId, ServiceTypeId; 0 when none). OrganizationId
    ''' is its HostedOrgId.
    ''' </summary>
    <Serializable()>
    Public Class OrganizationalUnit

#Region "Properties"

        Public Property OrganizationId As Integer
        Public Property OrganizationName As String = String.Empty
        Public Property CustomerId As Integer
        Public Property SubscriptionId As Integer
        Public Property PlanId As Integer
        ''' <summary>The package type the unit serves (Utility.Constants.PackageTypes; 3 Active Directory).</summary>
        Public Property ServiceTypeId As Integer = CInt(Utility.Constants.PackageTypes.ActiveDirectory)
        ''' <summary>The hosted domain of the unit (0: the installation's first domain, when adding).</summary>
        Public Property ADDomainId As Integer
        ''' <summary>The unit's unique name in its domain (set when it is added).</summary>
        Public Property OUInternalName As String = String.Empty
        ''' <summary>The domain of its users' logon names (empty when adding: the hosted domain's name).</summary>
        Public Property UPNSuffix As String = String.Empty
        ''' <summary>How many directory users the unit has (filled when asked for).</summary>
        Public Property UserCount As Integer
        Public Property CreatedDate As Date

#End Region

#Region "Lists"

        ''' <summary>
        ''' The hosted organisations of a customer, by name; PlanId and ServiceTypeId narrow the list when above
        ''' 0. With IncludeUserCount each unit's UserCount is filled.
        ''' </summary>
        Public Shared Function GetOrganizationalUnits(ByVal CustomerId As Integer, ByVal PlanId As Integer, ByVal ServiceTypeId As Integer, ByVal IncludeUserCount As Boolean) As List(Of OrganizationalUnit)
            Dim result As New List(Of OrganizationalUnit)
            For Each row As DataRow In DBCore.ActiveDirectory.GetHostedOrgs(CustomerId, PlanId, ServiceTypeId).Rows
                Dim unit As New OrganizationalUnit()
                unit.Fill(row)
                If Not IncludeUserCount Then unit.UserCount = 0
                result.Add(unit)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Copies a row of the hosted-organisation queries (DBCore.ActiveDirectory) into the unit.
        ''' </summary>
        Protected Friend Overridable Sub Fill(ByVal Row As DataRow)
            OrganizationId = CInt(Row("HostedOrgId"))
            OrganizationName = Row("OrganizationName").ToString()
            CustomerId = CInt(Row("CustomerID"))
            SubscriptionId = CInt(Row("SubscriptionId"))
            PlanId = CInt(Row("PlanId"))
            ServiceTypeId = CInt(Row("ServiceTypeId"))
            ADDomainId = CInt(Row("ADDomainId"))
            OUInternalName = Row("OUInternalName").ToString()
            UPNSuffix = Row("UPNSuffix").ToString()
            UserCount = CInt(Row("UserCount"))
            CreatedDate = CDate(Row("CreatedDate"))
        End Sub

#End Region

    End Class

End Namespace
