Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A resource (quota) of a subscription or of a sold add-on: how much of it is allowed and how much is
    ''' in use. For a sold add-on Quantity is per unit sold.
    ''' </summary>
    <Serializable()>
    Public Class ResourceInfo

#Region "Properties"

        ''' <summary>
        ''' The resource's id (HB_tblResources), e.g. 800 Skype for Business users.
        ''' </summary>
        Public Property ResourceId As Integer

        ''' <summary>
        ''' The resource's name.
        ''' </summary>
        Public Property ResourceName As String = String.Empty

        ''' <summary>
        ''' How much is allowed; -1 is unlimited.
        ''' </summary>
        Public Property Quantity As Integer

        ''' <summary>
        ''' How much is in use (read only: set values are ignored).
        ''' </summary>
        Public Property Used As Integer

#End Region

    End Class

End Namespace
