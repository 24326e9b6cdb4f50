Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' An add-on sold on a Skype for Business subscription.
    ''' </summary>
    <Serializable()>
    Public Class SoldAddonInfo

#Region "Properties"

        ''' <summary>
        ''' The sold add-on's id.
        ''' </summary>
        Public Property SoldAddonId As Integer

        ''' <summary>
        ''' Its add-on type.
        ''' </summary>
        Public Property AddonTypeId As Integer

        ''' <summary>
        ''' The add-on type's name.
        ''' </summary>
        Public Property AddonName As String = String.Empty

        ''' <summary>
        ''' The units sold.
        ''' </summary>
        Public Property Quantity As Integer

        ''' <summary>
        ''' BusinessObjects.Hosting.Constants.ServiceStatus of the sold add-on.
        ''' </summary>
        Public Property Status As Integer

        ''' <summary>
        ''' The users assigned to it.
        ''' </summary>
        Public Property AssignedUsers As Integer

#End Region

    End Class

End Namespace
