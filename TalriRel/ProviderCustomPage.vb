''' <summary>
''' Adds no members; all its behaviour comes from the inherited CustomPage class.
''' </summary>
Public Class ProviderCustomPage
    Inherits CustomPage
End Class
