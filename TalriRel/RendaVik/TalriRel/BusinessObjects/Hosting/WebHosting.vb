Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An order of shared web hosting (service type 1) for a domain.
    ''' </summary>
    <Serializable()>
    Public Class WebHosting
        Inherits ServiceHostingBase

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.WebHosting), "Web Hosting", False)
        End Sub

        ''' <summary>
        ''' A web site is hosted for a domain.
        ''' </summary>
        Protected Overrides Sub CheckOrder(ByVal Price As OrderPrice)
            RequireDomainName()
        End Sub

    End Class

End Namespace
