Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' A resource (quota) of a subscription or a sold add-on with its use: how much is allocated (-1
    ''' unlimited), how much is used and how much is left.
    ''' </summary>
    <Serializable()>
    Public Class ResourceDetailedInfo

        ''' <summary>
        ''' The resource's id (HB_tblResources), e.g. 285 user mailboxes.
        ''' </summary>
        Public Property ResourceId As Integer

        Public Property ResourceName As String = String.Empty

        ''' <summary>
        ''' How much is allocated; -1 is unlimited.
        ''' </summary>
        Public Property Allocated As Integer

        ''' <summary>
        ''' How much is in use; -1 when the panel does not count this resource.
        ''' </summary>
        Public Property Used As Integer

        ''' <summary>
        ''' How much is left: -1 when unlimited or not counted.
        ''' </summary>
        Public ReadOnly Property Available As Integer
            Get
                If Allocated = -1 OrElse Used = -1 Then Return -1
                Return Math.Max(0, Allocated - Used)
            End Get
        End Property

    End Class

End Namespace
