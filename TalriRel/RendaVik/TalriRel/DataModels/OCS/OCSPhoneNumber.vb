Namespace RendaVik.TalriRel.DataModels.OCS

    ''' <summary>
    ''' A telephone number for Skype for Business (Enterprise Voice) lines: in the provider's pool, given to
    ''' a customer's phone group, and possibly the line of one of the customer's Skype4B users. Plain
    ''' public properties and a parameterless constructor, so the web services can send and receive it.
    ''' </summary>
    <Serializable()>
    Public Class OCSPhoneNumber

#Region "Properties"

        ''' <summary>
        ''' The number's id (0 for a number a caller sends in, which is found by its text).
        ''' </summary>
        Public Property PhoneNumberId As Integer

        ''' <summary>
        ''' The number: digits, with a leading "+" for the international form; spaces, dashes, dots and
        ''' brackets a caller writes are dropped.
        ''' </summary>
        Public Property PhoneNumber As String = String.Empty

        ''' <summary>
        ''' The country of the number (HB_tblCountries).
        ''' </summary>
        Public Property CountryId As Integer

        ''' <summary>
        ''' The area (city or region code) of the number.
        ''' </summary>
        Public Property Area As String = String.Empty

        ''' <summary>
        ''' The kind of number, e.g. Geographic, TollFree, Mobile.
        ''' </summary>
        Public Property NumberType As String = String.Empty

        ''' <summary>
        ''' The phone group that has the number; 0 while it is in the provider's pool.
        ''' </summary>
        Public Property PhoneGroupId As Integer

        ''' <summary>
        ''' The Skype4B user whose line the number is; 0 when it is free.
        ''' </summary>
        Public Property LyncUserId As Integer

#End Region

    End Class

End Namespace
