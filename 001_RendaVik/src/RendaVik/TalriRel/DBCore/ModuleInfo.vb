Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' The optional features a company has switched on, read from its settings row
    ''' (HB_tblCompanySettings). Pages keep one per company in the session.
    ''' </summary>
    <Serializable>
    Public Class ModuleInfo

        ''' <summary>The company the switches belong to.</summary>
        Public ReadOnly Property CompanyId As String

        ''' <summary>Advanced billing (AdvancedBillingEnabled).</summary>
        Public ReadOnly Property IsAdvancedBillingEnabled As Boolean

        ''' <summary>The company's own custom pages (CaldavikCustomPagesEnabled).</summary>
        Public ReadOnly Property IsCaldavikCustomPagesEnabled As Boolean

        ''' <summary>
        ''' Reads the company's switches. Throws when the company has no settings row.
        ''' </summary>
        Public Sub New(ByVal CompanyId As String)
            Me.CompanyId = CompanyId
            Dim settings As DataRow = SystemSettings.GetCompanySettingsRow(CompanyId)
            IsAdvancedBillingEnabled = Flag(settings, "AdvancedBillingEnabled")
            IsCaldavikCustomPagesEnabled = Flag(settings, "CaldavikCustomPagesEnabled")
        End Sub

        Private Shared Function Flag(ByVal Row As DataRow, ByVal Column As String) As Boolean
            Dim value As Object = Row(Column)
            Return Not IsDBNull(value) AndAlso CBool(value)
        End Function

    End Class

End Namespace
