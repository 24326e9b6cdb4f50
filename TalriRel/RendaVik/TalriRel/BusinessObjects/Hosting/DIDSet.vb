Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' One line of the DID (direct inward dialling) specification of a Skype4B subscription or sold add-on:
    ''' how many phone numbers of a country, area and number type it includes.
    ''' </summary>
    <Serializable()>
    Public Class DIDSet

#Region "Properties"

        ''' <summary>
        ''' The set's id (0 in a set a caller sends).
        ''' </summary>
        Public Property DIDSetId As Integer

        ''' <summary>
        ''' The country of the numbers (HB_tblCountries).
        ''' </summary>
        Public Property CountryId As Integer

        ''' <summary>
        ''' The area (city or region code) of the numbers; blank for any.
        ''' </summary>
        Public Property Area As String = String.Empty

        ''' <summary>
        ''' The kind of numbers, e.g. Geographic, TollFree, Mobile; blank for any.
        ''' </summary>
        Public Property NumberType As String = String.Empty

        ''' <summary>
        ''' How many numbers (at least 1).
        ''' </summary>
        Public Property Quantity As Integer

#End Region

    End Class

End Namespace
