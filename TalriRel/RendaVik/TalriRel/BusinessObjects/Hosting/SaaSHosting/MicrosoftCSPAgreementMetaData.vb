Namespace RendaVik.TalriRel.BusinessObjects.Hosting.SaaSHosting

    ''' <summary>
    ''' The Microsoft agreement a customer accepts before a Microsoft 365 (CSP) order, as the API hands it out:
    ''' the template to accept it by (O365Hosting.MSAgreementTemplateId), its kind and where its text is.
    ''' </summary>
    <Serializable()>
    Public Class MicrosoftCSPAgreementMetaData

        Public Property TemplateId As String = String.Empty

        Public Property AgreementType As String = String.Empty

        Public Property AgreementLink As String = String.Empty

    End Class

End Namespace
