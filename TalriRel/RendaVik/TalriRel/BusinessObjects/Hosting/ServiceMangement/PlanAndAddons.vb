Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' What a new Skype for Business user can be given: the subscription's plan (its sold package) or one of
    ''' its sold add-ons, with how many users it allows and how many more it can take.
    ''' </summary>
    <Serializable()>
    Public Class PlanAndAddons

#Region "Properties"

        ''' <summary>
        ''' The sold package (plan) or the sold add-on's id (LyncUser.SoldAddonIds).
        ''' </summary>
        Public Property Id As Integer

        ''' <summary>
        ''' The package's or add-on type's name.
        ''' </summary>
        Public Property Name As String = String.Empty

        ''' <summary>
        ''' True for a sold add-on, False for the plan.
        ''' </summary>
        Public Property IsAddon As Boolean

        ''' <summary>
        ''' The users it allows (-1: unlimited).
        ''' </summary>
        Public Property Quantity As Integer

        ''' <summary>
        ''' The users it has.
        ''' </summary>
        Public Property Assigned As Integer

        ''' <summary>
        ''' How many more users it can take (-1: unlimited).
        ''' </summary>
        Public Property Available As Integer

#End Region

    End Class

End Namespace
