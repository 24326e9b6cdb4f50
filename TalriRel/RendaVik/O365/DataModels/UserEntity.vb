Namespace RendaVik.O365.DataModels

    ''' <summary>
    ''' A user of a Microsoft 365 tenant as last read from Microsoft 365 (HB_tblO365SyncedUsers).
    ''' </summary>
    <Serializable()>
    Public Class UserEntity

        ''' <summary>
        ''' The user's object id in the tenant's directory.
        ''' </summary>
        Public Property ObjectId As String

        ''' <summary>
        ''' The names of the groups the user is a member of.
        ''' </summary>
        Public Property MemberOf As New List(Of String)

    End Class

End Namespace
