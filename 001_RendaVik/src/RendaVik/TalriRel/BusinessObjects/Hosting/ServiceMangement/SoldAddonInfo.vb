Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' An add-on sold on a Skype for Business subscription.
    ''' </summary>
    <Serializable()>
    Public Class SoldAddonInfo

#Region "Properties"

        Public Property SoldAddonId As Integer

        Public Property AddonTypeId As Integer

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
