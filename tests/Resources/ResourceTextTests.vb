Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DBCore
Imports Xunit

''' <summary>
''' The resource texts reach the web methods' results (Resources.Content from its resource data, Resources/Content.resx).
''' </summary>
<Collection(PanelFixture.Collection)>
Public Class ResourceTextTests
    Implements IClassFixture(Of ApiFixture)

    Private ReadOnly _db As ApiFixture

    Public Sub New(db As ApiFixture)
        _db = db
    End Sub

    ''' <summary>
    ''' The login is a parameter so the two calls below create customers with different logins.
    ''' </summary>
    Private Shared Function NewCustomer(login As String) As Customer
        Return New Customer With {.FirstName = "Res", .LastName = "Text", .PassportLogin = login, .PassportPassword = "Pw-" & login,
                                  .Country = New CountryInfo With {.CountryISOCode = "NL"}}
    End Function

    <Fact>
    Public Sub AWebMethodAnswersWithTheResourceText()
        ' The first creation must succeed under the default limit. The second service is built
        ' with clientLimit set to Clients.NClients(), and its refusal message is compared word for
        ' word with the resource text.
        Assert.True(_db.Service().CreateCustomer(NewCustomer("first@example.test")).ResponseStatus)
        Dim refused = _db.Service(clientLimit:=Clients.NClients()).CreateCustomer(NewCustomer("second@example.test"))
        Assert.Equal("The maximum number of customers allowed for your account has been reached.", refused.ResponseMessage)
    End Sub
End Class
