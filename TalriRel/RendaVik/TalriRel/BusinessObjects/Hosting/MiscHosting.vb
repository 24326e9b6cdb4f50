Imports ResponseCodes = RendaVik.TalriRel.BusinessObjects.Constants.ResponseCodes

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' An order of a miscellaneous (non-hosting) product: Quantity units of a package of service type 2.
    ''' </summary>
    <Serializable()>
    Public Class MiscHosting
        Inherits ServiceHostingBase

        ''' <summary>
        ''' The units ordered (at least 1).
        ''' </summary>
        Public Property Quantity As Integer = 1

        Public Sub New()
            MyBase.New(CInt(Utility.Constants.PackageTypes.MiscHosting), "Miscellaneous product", False)
        End Sub

        Protected Overrides ReadOnly Property OrderedUnits As Integer
            Get
                Return Quantity
            End Get
        End Property

        Protected Overrides Sub CheckOrder(ByVal Price As OrderPrice)
            If Quantity < 1 Then Throw New OrderRefusedException(ResponseCodes.OutOfRange, "At least one unit of the product is ordered.")
        End Sub

    End Class

End Namespace
