Imports System.Data.SqlClient
Imports System.Net.Mail
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.Sales

    ''' <summary>
    ''' A sales lead of a company (HB_tblLeads): someone who filled in a public web form of the
    ''' company's website, with the kind of lead, the contact details and the message. A lead can be
    ''' marked as having paid for the Enterprise or the Cloud PBX offer, and its address can be taken
    ''' off bulk mail.
    ''' </summary>
    <Serializable()>
    Public Class Lead

#Region "Properties"
        Public Property LeadId As Integer
        Public Property CompanyId As Integer

        ''' <summary>
        ''' The kind of lead (LeadType); 0 when the form named no known kind.
        ''' </summary>
        Public Property LeadTypeId As Integer
        Public Property LeadSubject As String = String.Empty
        Public Property LeadFirstName As String = String.Empty
        Public Property LeadLastName As String = String.Empty
        Public Property LeadEmail As String = String.Empty
        Public Property LeadBusinessPhone As String = String.Empty
        Public Property LeadMobilePhone As String = String.Empty
        Public Property LeadCompanyName As String = String.Empty
        Public Property LeadAddress1 As String = String.Empty
        Public Property LeadAddress2 As String = String.Empty
        Public Property LeadCity As String = String.Empty
        Public Property LeadZIPPostalCode As String = String.Empty
        Public Property LeadWebsite As String = String.Empty
        Public Property LeadDescription As String = String.Empty
        Public Property IsEnterprisePaid As Boolean
        Public Property IsCloudPBXPaid As Boolean
        Public Property LeadDateCreated As Date
#End Region

        ''' <summary>
        ''' Stores the lead as a new lead of its company and returns its id. The lead needs a company
        ''' and a valid e-mail address; one without a subject is named after its kind ("Web form lead"
        ''' when it has none).
        ''' </summary>
        Public Function SaveLead(ByVal Lead As Lead) As Integer
            If Lead.CompanyId <= 0 Then Throw New ArgumentException("The lead has no company.", NameOf(Lead))
            Dim email As String = If(Lead.LeadEmail, String.Empty).Trim()
            Try
                If New MailAddress(email).Address <> email Then Throw New FormatException()
            Catch ex As FormatException
                Throw New ArgumentException("'" & email & "' is not an e-mail address.", NameOf(Lead))
            End Try
            If String.IsNullOrWhiteSpace(Lead.LeadSubject) Then
                Lead.LeadSubject = If(General.ToText(General.ExecuteScalar(Nothing, "SELECT LeadTypeName FROM HB_tblLeadTypes WHERE LeadTypeId = @LeadTypeId",
                                                                       General.Param("@LeadTypeId", Lead.LeadTypeId))), String.Empty)
                If Lead.LeadSubject.Length = 0 Then Lead.LeadSubject = "Web form lead"
            End If
            Lead.LeadEmail = email
            Lead.LeadId = General.ExecuteInsert(Nothing,
                "INSERT INTO HB_tblLeads (CompanyId, LeadTypeId, LeadSubject, LeadFirstName, LeadLastName, LeadEmail, LeadBusinessPhone, LeadMobilePhone, " &
                "LeadCompanyName, LeadAddress1, LeadAddress2, LeadCity, LeadZIPPostalCode, LeadWebsite, LeadDescription, LeadDateCreated) " &
                "VALUES (@CompanyId, @LeadTypeId, @LeadSubject, @LeadFirstName, @LeadLastName, @LeadEmail, @LeadBusinessPhone, @LeadMobilePhone, " &
                "@LeadCompanyName, @LeadAddress1, @LeadAddress2, @LeadCity, @LeadZIPPostalCode, @LeadWebsite, @LeadDescription, GETDATE())",
                General.Param("@CompanyId", Lead.CompanyId), General.Param("@LeadTypeId", Lead.LeadTypeId),
                General.Param("@LeadSubject", Lead.LeadSubject.Trim()),
                General.Param("@LeadFirstName", Text(Lead.LeadFirstName)), General.Param("@LeadLastName", Text(Lead.LeadLastName)),
                General.Param("@LeadEmail", email),
                General.Param("@LeadBusinessPhone", Text(Lead.LeadBusinessPhone)), General.Param("@LeadMobilePhone", Text(Lead.LeadMobilePhone)),
                General.Param("@LeadCompanyName", Text(Lead.LeadCompanyName)),
                General.Param("@LeadAddress1", Text(Lead.LeadAddress1)), General.Param("@LeadAddress2", Text(Lead.LeadAddress2)),
                General.Param("@LeadCity", Text(Lead.LeadCity)), General.Param("@LeadZIPPostalCode", Text(Lead.LeadZIPPostalCode)),
                General.Param("@LeadWebsite", Text(Lead.LeadWebsite)), General.Param("@LeadDescription", If(Lead.LeadDescription, String.Empty)))
            Return Lead.LeadId
        End Function

        ''' <summary>
        ''' The lead with this id, or Nothing.
        ''' </summary>
        Public Function GetLead(ByVal LeadId As Integer) As Lead
            Return ReadLead("LeadId = @LeadId", General.Param("@LeadId", LeadId))
        End Function

        ''' <summary>
        ''' The newest lead with this e-mail address and kind, or Nothing: among the leads of this
        ''' lead's company when it has one (CompanyId), else among all leads.
        ''' </summary>
        Public Function GetLead(ByVal Email As String, ByVal LeadTypeId As Integer) As Lead
            Return ReadLead("LeadEmail = @LeadEmail AND LeadTypeId = @LeadTypeId AND (@CompanyId = 0 OR CompanyId = @CompanyId) ORDER BY LeadId DESC",
                            General.Param("@LeadEmail", If(Email, String.Empty).Trim()), General.Param("@LeadTypeId", LeadTypeId),
                            General.Param("@CompanyId", CompanyId))
        End Function

        ''' <summary>
        ''' Marks the lead as having paid for the Enterprise offer.
        ''' </summary>
        Public Sub UpdateLeadForEntPaid(ByVal LeadId As Integer)
            SetFlag(LeadId, "IsEnterprisePaid")
        End Sub

        ''' <summary>
        ''' Marks the lead as having paid for the Cloud PBX offer.
        ''' </summary>
        Public Sub UpdateLeadForCloudPBXPaid(ByVal LeadId As Integer)
            SetFlag(LeadId, "IsCloudPBXPaid")
        End Sub

        ''' <summary>
        ''' Lets every lead with the e-mail address receive bulk mail (Enabled True) or takes the
        ''' address off it. Throws "Update failure in query: no records found" when no lead has the
        ''' address.
        ''' </summary>
        Public Sub UpdateLeadForBulkEmailEnabled(ByVal Email As String, ByVal Enabled As Boolean)
            Dim changed As Integer = General.ExecuteNonQuery(Nothing,
                "UPDATE HB_tblLeads SET IsBulkEmailEnabled = @Enabled WHERE LeadEmail = @LeadEmail",
                General.Param("@Enabled", Enabled), General.Param("@LeadEmail", If(Email, String.Empty).Trim()))
            If changed = 0 Then Throw New DataException("Update failure in query: no records found for '" & Email & "'.")
        End Sub

        ''' <summary>
        ''' Sets one of the lead's paid flags (a constant column name of this class).
        ''' </summary>
        Private Shared Sub SetFlag(ByVal LeadId As Integer, ByVal Column As String)
            Dim changed As Integer = General.ExecuteNonQuery(Nothing, "UPDATE HB_tblLeads SET " & Column & " = 1 WHERE LeadId = @LeadId",
                                                             General.Param("@LeadId", LeadId))
            If changed = 0 Then Throw New DataException("No records found: lead " & LeadId & ".")
        End Sub

        Private Shared Function Text(ByVal Value As String) As String
            Return If(Value, String.Empty).Trim()
        End Function

        Private Shared Function ReadLead(ByVal Condition As String, ByVal ParamArray Parameters() As SqlParameter) As Lead
            Using reader As SqlDataReader = General.ExecuteReader(Nothing, "SELECT TOP 1 * FROM HB_tblLeads WHERE " & Condition, Parameters)
                If Not reader.Read() Then Return Nothing
                Return New Lead With {
                    .LeadId = CInt(reader("LeadId")), .CompanyId = CInt(reader("CompanyId")), .LeadTypeId = CInt(reader("LeadTypeId")),
                    .LeadSubject = reader("LeadSubject").ToString(), .LeadFirstName = reader("LeadFirstName").ToString(),
                    .LeadLastName = reader("LeadLastName").ToString(), .LeadEmail = reader("LeadEmail").ToString(),
                    .LeadBusinessPhone = reader("LeadBusinessPhone").ToString(), .LeadMobilePhone = reader("LeadMobilePhone").ToString(),
                    .LeadCompanyName = reader("LeadCompanyName").ToString(), .LeadAddress1 = reader("LeadAddress1").ToString(),
                    .LeadAddress2 = reader("LeadAddress2").ToString(), .LeadCity = reader("LeadCity").ToString(),
                    .LeadZIPPostalCode = reader("LeadZIPPostalCode").ToString(), .LeadWebsite = reader("LeadWebsite").ToString(),
                    .LeadDescription = reader("LeadDescription").ToString(), .IsEnterprisePaid = CBool(reader("IsEnterprisePaid")),
                    .IsCloudPBXPaid = CBool(reader("IsCloudPBXPaid")), .LeadDateCreated = CDate(reader("LeadDateCreated"))}
            End Using
        End Function

    End Class

End Namespace
