Namespace RendaVik.O365.DataModels.Entities.CSP.Customer.Agreements

    ''' <summary>
    ''' An agreement a CSP partner's customer accepts, as the partner's agreements list names it: the template
    ''' to accept it by, its kind and where its text is.
    ''' </summary>
    <Serializable()>
    Public Class AgreementMetaData

        Public Property TemplateId As String = String.Empty

        Public Property AgreementType As AgreementType

        Public Property AgreementLink As Uri

    End Class

End Namespace
