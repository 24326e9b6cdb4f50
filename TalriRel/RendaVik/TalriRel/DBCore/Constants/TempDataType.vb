Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The kinds of temporary data the web-farm nodes share through HB_tblTempData
    ''' (see LoadBalancer). The value is stored in TempDataTypeId.
    ''' </summary>
    Public Enum TempDataType
        ''' <summary>Session values saved by one node for another, keyed by the session id.</summary>
        Session = 1
        ''' <summary>A shopping cart's order document, keyed by the cart.</summary>
        ShoppingCart = 2
    End Enum

End Namespace
