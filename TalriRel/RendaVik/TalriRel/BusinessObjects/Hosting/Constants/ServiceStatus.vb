Namespace RendaVik.TalriRel.BusinessObjects.Hosting.Constants

    ''' <summary>
    ''' The status of a subscription or sold add-on, as stored in the Status column its advanced
    ''' status reads return. The status pickers list every member, showing the name with "_" as a
    ''' space. A purchase cancelled or flagged as fraud by the provider counts as gone.
    ''' </summary>
    Public Enum ServiceStatus
        Active = 1
        CancelByProvider = 2
        FraudByProvider = 3
    End Enum

End Namespace
