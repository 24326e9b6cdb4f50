Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A time zone a company or a customer can be set to (HB_tblTimeZones).
    ''' </summary>
    <Serializable()>
    Public Class TalriRelTimeZone

#Region "Properties"
        ''' <summary>
        ''' The Windows time-zone id, the value a company's or customer's TimeZone holds
        ''' (e.g. "W. Europe Standard Time").
        ''' </summary>
        Public Property TimeZoneId As String = String.Empty

        ''' <summary>
        ''' E.g. "(UTC+01:00) Amsterdam, Berlin, Bern, Rome, Stockholm, Vienna".
        ''' </summary>
        Public Property DisplayName As String = String.Empty

        Public Property UTCOffsetMinutes As Integer
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The time zones, by UTC offset.
        ''' </summary>
        Public Shared Function GetAvailableTimeZones() As List(Of TalriRelTimeZone)
            Dim zones As DataTable = DBCore.SystemSettings.GetTimeZoneUTC(New DataSet(), "TimeZones").Tables("TimeZones")
            Return zones.Rows.Cast(Of DataRow)().Select(Function(row) New TalriRelTimeZone With {
                .TimeZoneId = DBCore.General.ToText(row("Value")),
                .DisplayName = DBCore.General.ToText(row("Text")),
                .UTCOffsetMinutes = CInt(row("UTCOffsetMinutes"))}).ToList()
        End Function
#End Region

    End Class

End Namespace
