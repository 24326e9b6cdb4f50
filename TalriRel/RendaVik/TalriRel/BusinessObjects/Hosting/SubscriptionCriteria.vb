Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' What a list of subscriptions is narrowed to (SubscriptionInfo.GetAllSubscriptions). Empty text and 0
    ''' mean "any"; a new criteria lists every subscription of the company, newest first.
    ''' </summary>
    <Serializable()>
    Public Class SubscriptionCriteria

        Public Property CustomerId As Integer
        ''' <summary>Part of the customer's first or last name.</summary>
        Public Property CustomerName As String = String.Empty
        ''' <summary>Part of the customer's company name.</summary>
        Public Property CompanyName As String = String.Empty
        ''' <summary>Part of the customer's e-mail address.</summary>
        Public Property CustomerEmail As String = String.Empty
        ''' <summary>Part of the subscription's name.</summary>
        Public Property SubscriptionName As String = String.Empty
        ''' <summary>Part of the subscription, customer or company name or the e-mail address.</summary>
        Public Property SearchText As String = String.Empty
        ''' <summary>One service type (Constants.ServiceTypes value).</summary>
        Public Property ServiceTypeId As Integer
        Public Property PackageId As Integer
        ''' <summary>Created on or after / on or before (Nothing: no limit).</summary>
        Public Property FromDate As Date?
        Public Property ToDate As Date?
        ''' <summary>The subscriptions in each state to list.</summary>
        Public Property IncludeActive As Boolean = True
        Public Property IncludeSuspended As Boolean = True
        Public Property IncludePending As Boolean = True
        Public Property IncludeCancelled As Boolean = True
        ''' <summary>Id, SubscriptionName, CreatedDate, CustomerName, PackageName or Status.</summary>
        Public Property SortColumn As String = "Id"
        ''' <summary>ASC or DESC.</summary>
        Public Property SortDirection As String = "DESC"
        ''' <summary>The page (from 1) of PageSize rows; PageSize 0 lists every row.</summary>
        Public Property PageIndex As Integer = 1
        Public Property PageSize As Integer

    End Class

End Namespace
