Imports System.Web
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web.Script.Serialization
Imports System.Net.Mail
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml.Schema
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.Utility
Imports System.Web.UI
Imports RendaVik.TalriRel.Utility.Constants
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports RendaVik.TalriRel.DBCore
Imports Newtonsoft.Json

Partial Public Class TalriRelService
    Inherits System.Web.Services.WebService

    'Create Delegate for email
    Public Delegate Sub LeadEmailHandler(LeadDateCreated As String, LeadSubject As String, LeadDescription As String, DetailLink As String, LeadFirstName As String, LeadLastName As String, LeadEmail As String, LeadMobilePhone As String, LeadCompanyName As String, LeadAddress1 As String, LeadAddress2 As String, LeadCity As String, LeadZIPPostalCode As String, LeadWebsite As String, VAT As String, ChamberOfCommerce As String, IPCountry As String)

End Class
