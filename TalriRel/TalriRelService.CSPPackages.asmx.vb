' Three web methods on the partial TalriRelService class, all following the same gate: check the
' caller through MPHeader and Validate, write an audit entry, then either return data or throw
' AuthenticationException. Errors raised while writing audit entries are caught and ignored, so a
' failed audit insert never changes the response. The CSP package method builds its own header
' from credential parameters. It turns country, locale and payment group inputs (ids or codes)
' into database ids, looks up the currency, then writes a JSON array of plans and their offers
' straight to the HTTP response. The two domain methods read the SOAP header and return billing
' cycles or payment groups for a TLD, scoped to the header's company.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Web
Imports System.Web.Script.Services
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml.Serialization
Imports System.Web.Services.Description
Imports System.Text.RegularExpressions
Imports System.Web.UI

Imports System.Drawing
Imports System.Drawing.Imaging
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Constants
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports System.Net.Mail
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Web.Compilation
Imports RendaVik.O365.DataModels
Imports RendaVik.TalriRel.BusinessObjects.O365.CSP
Imports System.Transactions
Imports BusinessObjects.O365.DNS
Imports RendaVik.O365.DataModels.Entities.DNS
Imports System.Security.Cryptography

Partial Class TalriRelService
    Inherits System.Web.Services.WebService

#Region "Methods"


    ''' <summary>
    ''' Takes credentials as ordinary parameters instead of a SOAP header and is a Sub, so its only
    ''' output is the JSON text written to Context.Response. An invalid login ends in a thrown
    ''' AuthenticationException. A lookup failure that both the first attempt and its fallback
    ''' cannot handle escapes as an unhandled exception, with no audit entry written.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web method to get CSP packages by store country, locale, payemnt group and list of offers")>
    <ScriptMethod(ResponseFormat:=ResponseFormat.Json, UseHttpGet:=False, XmlSerializeString:=False)>
    Public Sub GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers(StoreId As String, Country As String, Locale As String, PaymentGroup As String, BillingCycleId As String, Offers As String, ServiceUserName As String, ServicePassword As String)
        ' MPHeader is assigned from this object so Validate and the later MPHeader.CompanyId,
        ' EmployeeId and UserName reads all see the supplied credentials.
        Dim mpAuth = New MPAuthenticationHeader With {
            .UserName = ServiceUserName,
            .UserPassword = ServicePassword
                }
        MPHeader = mpAuth
        Dim IsDebug = False
        ' Logs the raw inputs joined with no separator before any validation, so StoreId "5" and
        ' Country "US" appear as "5US..." in the request log.
        RendaVik.TalriRel.Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers", Nothing, Nothing, $"{StoreId}{Country}{Locale}{PaymentGroup}{BillingCycleId}{Offers}", IsDebug)
        ' MPHeader was just assigned a new object, so it is never Nothing here and the branch
        ' depends only on Validate.
        If MPHeader IsNot Nothing AndAlso Validate() Then

            Dim countryId As Integer
            Dim localeId As Integer
            Dim pgId As Integer
            Dim pgCurrencyId As Integer
            ' Stays empty unless the payment group fallback below stores the caller's currency
            ' symbol in it, which the currency lookup then keeps.
            Dim pgCurrencySymbol As String = String.Empty
            Dim pgCurrencyISOSymbol As String = String.Empty
            'if Always on Live server is enabled on secondary server, it can be a problem to fit the default string datatype(max Length 8000 charachters)
            'So the data binary at server side is filled that is more than the expected length of binary which in turn is causing Fillerror(0) SqlClient Error
            'The solution to this problem is to convert the whole implementation to run using SQLDataReader instead of the existing ToDataTable method 
            'ToDataTable is caching all the row data until query is completely executed and this was supposed to cause the problem
            'yet query execution is completing successfully fot the given LIST of parameters
            Try
                ' Country is first treated as a numeric id. A non-numeric value such as "US" makes
                ' CInt throw, and an id with no row makes dr("CountryId") throw after Read returns
                ' False. Either way the Catch retries it as an ISO code. On success Country is
                ' overwritten with the country name, which the JSON and audit text then use.
                Using dr = SystemSettings.GetCountry(CInt(Country))
                    dr.Read()
                    countryId = CInt(dr("CountryId"))
                    Country = dr("CountryName")
                    dr.Close()
                End Using
            Catch
                ' Fallback for non-numeric or unknown country ids; if this lookup also finds no
                ' row, the exception leaves the method.
                Using dr = SystemSettings.GetCountryByISOCode(Country)
                    dr.Read()
                    countryId = CInt(dr("CountryId"))
                    Country = dr("CountryName")
                    dr.Close()
                End Using
            End Try
            RendaVik.TalriRel.Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers", Nothing, Nothing, $"{countryId}{Country}", IsDebug)

            Try
                ' Same two-step resolution as country: by the locale value first, then by culture
                ' name on any failure. Locale is replaced with the stored Culture value either
                ' way.
                Using dr = SystemSettings.GetLocale(Locale)
                    dr.Read()
                    localeId = CInt(dr("LocaleId"))
                    Locale = dr("Culture")
                    dr.Close()
                End Using
            Catch
                Using dr = SystemSettings.GetLocaleByCulture(Locale)
                    dr.Read()
                    localeId = CInt(dr("LocaleId"))
                    Locale = dr("Culture")
                    dr.Close()
                End Using
            End Try
            RendaVik.TalriRel.Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers", Nothing, Nothing, $"{localeId}{Locale}", IsDebug)

            Try
                ' A numeric PaymentGroup is looked up as a payment group id. Otherwise the input
                ' is treated as a currency symbol within the caller's company. PaymentGroup ends
                ' up holding the group name and pgCurrencyId the group's currency.
                Using dr = SystemSettings.GetPaymentGroup(CInt(PaymentGroup))
                    dr.Read()
                    pgId = CInt(dr("PGID"))
                    pgCurrencyId = CInt(dr("CurrencyID"))
                    PaymentGroup = CStr(dr("PGName"))
                    dr.Close()
                End Using
            Catch
                ' Remembering the caller's symbol here means the IIf below keeps it rather than
                ' replacing it with the database symbol.
                pgCurrencySymbol = PaymentGroup
                Using dr = SystemSettings.GetPaymentGroupByCurrencySymbol(Me.MPHeader.CompanyId, PaymentGroup)
                    dr.Read()
                    pgId = CInt(dr("PGID"))
                    pgCurrencyId = CInt(dr("CurrencyID"))
                    PaymentGroup = CStr(dr("PGName"))
                    dr.Close()
                End Using
            End Try
            RendaVik.TalriRel.Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers", Nothing, Nothing, $"{pgId}{pgCurrencyId}{PaymentGroup}", IsDebug)

            ' BillingCycleId is used as a string here but converted with CInt for the plan and
            ' offer queries, so a non-numeric value fails further down.
            Dim billingCycle As String = Billing.GetBillingCycleNameById(BillingCycleId)

            ' Reads the payment group's currency. For example, if the fallback set
            ' pgCurrencySymbol to the caller's "X", IIf keeps "X". If it is still empty,
            ' CurrencySymbol from this row is used. ISOSymbol always comes from the row. Both IIf
            ' branches are evaluated, which is harmless here because the row is already read.
            Using dr = SystemSettings.GetCurrencyByCurrencyId(CStr(pgCurrencyId))
                dr.Read()
                pgCurrencySymbol = IIf(String.IsNullOrEmpty(pgCurrencySymbol), dr("CurrencySymbol"), pgCurrencySymbol)
                pgCurrencyISOSymbol = dr("ISOSymbol")
                dr.Close()
            End Using
            RendaVik.TalriRel.Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers", Nothing, Nothing, $"{pgCurrencySymbol}{pgCurrencyISOSymbol}", IsDebug)

            Dim resultPacksList = New List(Of JObject)
            ' Plans are filtered by the resolved ids; pgId is passed as a string and Offers is
            ' passed through unchanged. ToArray runs the query once so its Length can be logged
            ' and the loop below reuses the same results.
            Dim tempCSPPackages = BusinessObjects.Hosting.HostingPlan.GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers(Me.MPHeader.CompanyId, CType(StoreId, Integer), countryId, localeId, CStr(pgId), CInt(BillingCycleId), Offers).ToArray()
            RendaVik.TalriRel.Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers", Nothing, Nothing, CStr(tempCSPPackages.Length), IsDebug)

            ' Each plan becomes one JSON object carrying the resolved country name and culture,
            ' plus a PackageOffers array built from that plan's offers.
            Dim finalPackageList = New JArray
            For Each pk In tempCSPPackages
                Dim ePackage As New JObject
                ePackage("PackageId") = pk.PlanId
                ePackage("PackageName") = pk.PlanName
                ePackage("PackageCountry") = Country
                ePackage("PackageLocale") = Locale

                Dim ePackageOffersList As New JArray
                ' Offers are loaded per plan for the resolved payment group and billing cycle.
                ' Each is then fetched through CSPOperations.GETCSPOffer only to get its MSOfferId
                ' for the filter below.
                For Each offer In BusinessObjects.Hosting.CSPPlanOffers.GetAll(Me.MPHeader.CompanyId, pk.PlanId, pgId, CInt(BillingCycleId))
                    Dim csO = CSPOperations.GETCSPOffer(offer.OfferId, Nothing)

                    ' This is a case-insensitive exact match against the ids listed in the Offers
                    ' string, split on common separators. Only an MSOfferId equal to one listed id
                    ' passes, and an empty MSOfferId never passes.
                    If String.IsNullOrEmpty(csO.MSOfferId) OrElse Not Offers.Split(New Char() {","c, ";"c, "|"c, " "c, """"c, "["c, "]"c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).Any(Function(o) String.Equals(o.Trim(), csO.MSOfferId, StringComparison.OrdinalIgnoreCase)) Then
                        ' Worked case: with Offers = ["A", "b"], the quotes, brackets, comma and
                        ' space all act as separators, leaving A and b. An offer whose MSOfferId
                        ' is "B" is kept, while one with "AB" or an empty id is logged here by its
                        ' internal OfferId and skipped.
                        RendaVik.TalriRel.Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers", Nothing, Nothing, $"MSOffer: {csO.OfferId}not exists, continuing", IsDebug)
                        Continue For
                    End If

                    ' Price comes from the plan offer's UnitPrice. Payment group, currency and
                    ' billing cycle fields are the same for every offer in one request.
                    ' BillingCycleId is emitted as the caller's original string.
                    Dim eOffer As New JObject
                    RendaVik.TalriRel.Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers", Nothing, Nothing, $"Processing Offer: {offer.OfferId}", IsDebug)
                    eOffer("OfferId") = offer.OfferId
                    eOffer("MSOfferId") = csO.MSOfferId
                    eOffer("OfferName") = offer.OfferName
                    eOffer("OfferPrice") = offer.UnitPrice
                    eOffer("PaymentGroup") = PaymentGroup
                    eOffer("PaymentGroupId") = pgId
                    eOffer("CurrencySymbol") = pgCurrencySymbol
                    eOffer("CurrencyISOSymbol") = pgCurrencyISOSymbol
                    eOffer("BillingCycle") = billingCycle
                    eOffer("BillingCycleId") = BillingCycleId

                    ePackageOffersList.Add(eOffer)
                    RendaVik.TalriRel.Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers", Nothing, Nothing, $"Processed Offer: {offer.OfferId}", IsDebug)
                Next

                ' A plan is added even when every offer was filtered out, giving an object with an
                ' empty PackageOffers array.
                ePackage("PackageOffers") = ePackageOffersList
                finalPackageList.Add(ePackage)
            Next
            RendaVik.TalriRel.Utility.Utility.LogEvent("C:\Program Files\RendaVik\TalriRel Control Server\logs\svcrequest.txt", "1", "0", "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers", Nothing, Nothing, CStr(finalPackageList.Count), IsDebug)

            ' The success audit runs before the response is written; the empty Catch stops an
            ' audit failure from losing the result.
            Try
                Dim eventDesc = "GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers: List of CSP plans for given store, country locale and payment group were fetched successfully."
                Dim eventResource = $"GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers: List of CSP plans for given store, country locale and payment group were fetched successfully. Parameters: Store Id= {StoreId}, Country= {Country}, Locale = {Locale}, " &
                                     $" PaymentGroup={PaymentGroup}, Offers=[{Offers}], CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIService, EventItem.GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers, eventDesc, eventResource, ResponseType.Success, AuditAccount, Nothing)
            Catch
            End Try
            ' Writes the array's indented JSON text as the whole response body.
            Context.Response.Write(finalPackageList.ToString())
        Else
            ' Invalid credentials: the error audit records the request parameters but not the
            ' header's company or employee. It is attempted and any failure is ignored, then the
            ' exception below reports InvalidCredentials to the caller.
            Try
                Dim eventDesc = $"GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers: Error in getting List of CSP plans for given store, country locale and payment group. Parameters: Store Id= {StoreId}, Country= {Country}, Locale = {Locale}, " &
                                         $" PaymentGroup={PaymentGroup}, Offers=[{Offers}], Reason={ResponseCodes.InvalidCredentials.ToString()} Invalid API credentials or client IP or API status is disabled."
                Dim eventResource = $"GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers: Error in getting List of CSP plans for given store, country locale and payment group. Parameters: Store Id= {StoreId}, Country= {Country}, Locale = {Locale}, " &
                                         $" PaymentGroup={PaymentGroup}, Offers=[{Offers}], Reason={ResponseCodes.InvalidCredentials.ToString()} Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIService, EventItem.GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers, eventDesc, eventResource, ResponseType.Error, AuditAccount, Nothing)
            Catch
            End Try
            Throw New AuthenticationException($"{ResponseCodes.InvalidCredentials.ToString()}, Invalid API credentials or client IP or API status is disabled.")
        End If

    End Sub


    ''' <summary>
    ''' Unlike the CSP method, credentials arrive in the SOAP header bound to MPHeader, so MPHeader
    ''' is Nothing when the client sends no header and the Else branch throws.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of Billing Cycles for given TLD and payment group")>
    <SoapHeader("MPHeader")>
    Public Function GetDomainCycles(TLDId As Integer, PaymentGroupId As Integer) As BusinessObjects.Hosting.BillingCycle()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' Cycles are scoped to the company from the validated header. ToArray materializes
            ' them before the audit entry is written.
            Dim billingCycles As BusinessObjects.Hosting.BillingCycle() = BusinessObjects.Hosting.BillingCycle.GetDomainCycles(TLDId, PaymentGroupId, Me.MPHeader.CompanyId).ToArray()
            Try
                Dim eventDesc = "GetDomainCycles: List of Billing Cycles for given TLD and payment group fetched successfully."
                Dim eventResource = $"GetDomainCycles: List of Billing Cycles for given TLD and payment group fetched successfully. Parameters: PaymentGroupId={PaymentGroupId}, TLDId={TLDId}, CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                ' The audit entry is recorded under the CSP package event item, with this method's
                ' name in the description text.
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIService, EventItem.GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers, eventDesc, eventResource, ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return billingCycles
        Else
            ' Failure path mirrors the CSP method: a best-effort error audit, then
            ' AuthenticationException.
            Try
                Dim eventDesc = $"GetDomainCycles: Error in getting List of Billing Cycles for given TLD and payment group. Parameters: Reason={ResponseCodes.InvalidCredentials.ToString()} Invalid API credentials or client IP or API status is disabled."
                Dim eventResource = $"GetDomainCycles: Error in getting List of Billing Cycles for given TLD and payment group. Parameters: Reason={ResponseCodes.InvalidCredentials.ToString()} Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIService, EventItem.GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers, eventDesc, eventResource, ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException($"{ResponseCodes.InvalidCredentials.ToString()}, Invalid API credentials or client IP or API status is disabled.")
        End If

    End Function

    ''' <summary>
    ''' Same header gate and audit pattern as GetDomainCycles, returning the payment groups
    ''' available for the TLD.
    ''' </summary>
    <WebMethod(EnableSession:=True, Description:="Web Method to get list of payemnt groups for given TLD and Company")>
    <SoapHeader("MPHeader")>
    Public Function GetDomainPaymentGroups(TLDId As Integer, CompanyId As Integer) As BusinessObjects.PaymentGroup()
        If MPHeader IsNot Nothing AndAlso Validate() Then
            ' The lookup takes the company id from MPHeader, so results are scoped to the
            ' authenticated company.
            Dim paymentGroups As BusinessObjects.PaymentGroup() = BusinessObjects.Hosting.TLDInfo.GetPaymentGroupsOfTLD(TLDId, Me.MPHeader.CompanyId).ToArray()
            Try
                Dim eventDesc = "GetDomainPaymentGroups: List of payment groups for given TLD fetched successfully."
                Dim eventResource = $"GetDomainPaymentGroups: List of payment groups for given TLD fetched successfully. Parameters: TLDId={TLDId}, CompanyId={MPHeader.CompanyId}, EmployeeId={MPHeader.EmployeeId}, APIUserName={MPHeader.UserName}"
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIService, EventItem.GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers, eventDesc, eventResource, ResponseType.Success, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Return paymentGroups
        Else
            ' Best-effort error audit before the AuthenticationException below; audit failures are
            ' ignored.
            Try
                Dim eventDesc = $"GetDomainPaymentGroups: Error in getting List of payment groups for given TLD. Parameters: Reason={ResponseCodes.InvalidCredentials.ToString()} Invalid API credentials or client IP or API status is disabled."
                Dim eventResource = $"GetDomainPaymentGroups: Error in getting List of payment groups for given TLD. Parameters: Reason={ResponseCodes.InvalidCredentials.ToString()} Invalid API credentials or client IP or API status is disabled."
                SystemSettings.InsertAuditLog(DateTime.Now, EventGroup.APIService, EventItem.GetCSPPackagesByStoreCountryLocalePaymentGroupAndOffers, eventDesc, eventResource, ResponseType.Error, AuditAccount, Nothing)
            Catch ex As Exception

            End Try
            Throw New AuthenticationException($"{ResponseCodes.InvalidCredentials.ToString()}, Invalid API credentials or client IP or API status is disabled.")
        End If

    End Function

#End Region

End Class
