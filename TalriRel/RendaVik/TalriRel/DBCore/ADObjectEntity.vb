Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' A recipient of an Exchange organisation as the permission and member pickers offer it: its row id
    ''' (EntityDBId), its kind (EntityType: mailbox, distlist, contact or mailuser), a detail of the kind
    ''' (EntityTypeDetail: the mailbox type, e.g. "Shared Mailbox", or the group's DistributionListType
    ''' number) and the text shown ("name - address (kind)").
    ''' </summary>
    Public Class ADObjectEntity

#Region "Properties"

        ''' <summary>
        ''' The recipient's row id in its table (mailbox, group or contact).
        ''' </summary>
        Public Property EntityDBId As String = String.Empty

        ''' <summary>
        ''' mailbox, distlist, contact or mailuser.
        ''' </summary>
        Public Property EntityType As String = String.Empty

        ''' <summary>
        ''' The mailbox type of a mailbox, the DistributionListType number of a group, empty for others.
        ''' </summary>
        Public Property EntityTypeDetail As String = String.Empty

        ''' <summary>
        ''' The text a picker shows for the recipient.
        ''' </summary>
        Public Property EntityText As String = String.Empty

        ''' <summary>
        ''' The recipient's primary e-mail address.
        ''' </summary>
        Public Property EntityEmail As String = String.Empty

        ''' <summary>
        ''' The value a picker item carries: "EntityDBId↝EntityType".
        ''' </summary>
        Public ReadOnly Property EntityValue As String
            Get
                Return EntityDBId & "↝" & EntityType
            End Get
        End Property

#End Region

#Region "Pickers"

        ''' <summary>
        ''' The picker items of the entities, in their order: text EntityText, value EntityValue.
        ''' </summary>
        Public Shared Function GetListItems(ByVal Entities As List(Of ADObjectEntity)) As List(Of System.Web.UI.WebControls.ListItem)
            Dim items As New List(Of System.Web.UI.WebControls.ListItem)
            For Each entity As ADObjectEntity In Entities
                items.Add(New System.Web.UI.WebControls.ListItem(entity.EntityText, entity.EntityValue))
            Next
            Return items
        End Function

        ''' <summary>
        ''' The entities whose picker value ("DBId↝type", or "DBId|type") is among the selected values.
        ''' </summary>
        Public Shared Function GetSelectedEntitiesBasedOnDBIdandEntityType(ByVal Entities As List(Of ADObjectEntity), ByVal SelectedValues As List(Of String)) As List(Of ADObjectEntity)
            Dim wanted As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each value As String In SelectedValues
                wanted.Add(value.Replace("|", "↝"))
            Next
            Return Entities.FindAll(Function(e) wanted.Contains(e.EntityValue))
        End Function

#End Region

    End Class

End Namespace
