''' <summary>
''' The audit entries the web methods of the Exchange mail-contact web methods (TalriRelService.MailContacts) write through the
''' class itself.
''' </summary>
Partial Public Class TalriRelService

#Region "Audit log"

    ''' <summary>
    ''' Writes one audit entry (DBCore.SystemSettings.InsertAuditLog) with the caller's audit account.
    ''' </summary>
    Private Sub InsertAuditLog(ByVal EventDate As Date, ByVal Group As RendaVik.TalriRel.Utility.Constants.EventGroup,
                               ByVal Item As RendaVik.TalriRel.Utility.Constants.EventItem, ByVal Title As String, ByVal Data As String,
                               ByVal Outcome As RendaVik.TalriRel.Utility.Constants.ResponseType, ByVal Account As String)
        RendaVik.TalriRel.DBCore.SystemSettings.InsertAuditLog(EventDate, Group, Item, Title, Data, Outcome, Account)
    End Sub

#End Region

End Class
