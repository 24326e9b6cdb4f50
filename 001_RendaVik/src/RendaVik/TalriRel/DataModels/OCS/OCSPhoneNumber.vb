Namespace RendaVik.TalriRel.DataModels.OCS

    ''' <summary>
    ''' A telephone number for Skype for Business users, in international form ("+31201234567").
    ''' </summary>
    <Serializable()>
    Public Class OCSPhoneNumber

        Public Property PhoneNumber As String = String.Empty

    End Class

End Namespace
