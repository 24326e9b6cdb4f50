Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' A company's MimeCast (e-mail security) API: its settings (HB_tblMimeCastAPISettings: the API address, access key
    ''' and secret key) and the calls the panel makes to the API with them. The address is the settings' APIUrl or,
    ''' when that is empty, the appSetting "MimeCastAPIURL".
    ''' </summary>
    Public Class MimeCast

        ''' <summary>
        ''' The appSetting holding the API's address when the company's settings give none.
        ''' </summary>
        Public Const APIUrlSetting As String = "MimeCastAPIURL"

        ''' <summary>
        ''' The company whose settings the calls use.
        ''' </summary>
        Public ReadOnly Property CompanyId As Integer

        Public Sub New(ByVal CompanyId As Object)
            Me.CompanyId = General.ToInt(CompanyId)
        End Sub

#Region "Settings"

        ''' <summary>
        ''' The company's MimeCast API settings row: CompanyId, APIUrl, AccessKey, SecretKey (encrypted). Throws an
        ''' exception whose message contains "No record found" when the company has none.
        ''' </summary>
        Public Function GetMimeCastAPISettings(ByVal CompanyId As Object) As SqlDataReader
            Return General.ExecuteRequiredReader(Nothing, "MimeCast API settings of company " & General.ToText(CompanyId),
                "SELECT CompanyId, APIUrl, AccessKey, SecretKey FROM HB_tblMimeCastAPISettings WHERE CompanyId = @CompanyId",
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

#End Region

#Region "API calls"

        ''' <summary>
        ''' The MimeCast products accounts can be given, as the API's JSON text: data[0].products maps each product
        ''' id to its name.
        ''' </summary>
        Public Function GetProducts() As String
            Return CallAPI("/api/products/get-products", New JObject())
        End Function

        ''' <summary>
        ''' POSTs a request ({"data": [Item]}) to the company's MimeCast API and returns its JSON answer. A refusal
        ''' throws InvalidOperationException with the API's code and description; missing settings throw the
        ''' settings' "No record found" exception.
        ''' </summary>
        Friend Function CallAPI(ByVal Path As String, ByVal Item As JObject) As String
            Dim baseUrl As String, accessKey As String, secretKey As String
            Using settings As SqlDataReader = GetMimeCastAPISettings(CompanyId)
                settings.Read()
                baseUrl = General.ToText(settings("APIUrl")).Trim()
                accessKey = General.ToText(settings("AccessKey"))
                secretKey = Utility.Utility.Decrypt(General.ToText(settings("SecretKey")))
            End Using
            If baseUrl.Length = 0 Then baseUrl = If(ConfigurationManager.AppSettings(APIUrlSetting), String.Empty).Trim()
            If baseUrl.Length = 0 Then
                Throw New ConfigurationErrorsException("The MimeCast API's address is neither in the company's settings nor in appSetting """ & APIUrlSetting & """.")
            End If
            Dim body As New JObject(New JProperty("data", New JArray(Item)))
            Try
                Return JsonHttp.Post(baseUrl.TrimEnd("/"c) & Path, body, "MC " & accessKey & ":" & secretKey)
            Catch ex As JsonHttp.RefusedException
                Dim reason As String = ex.Body
                Try
                    Dim answer As JObject = JObject.Parse(ex.Body)
                    reason = CStr(answer("code")) & ": " & CStr(answer("description"))
                Catch parseError As Newtonsoft.Json.JsonException
                End Try
                Throw New InvalidOperationException("MimeCast refused " & Path & " (" & ex.StatusCode & "): " & reason, ex)
            End Try
        End Function

#End Region

    End Class

End Namespace
