Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' Reads and writes the small entity tables of the panel: the session-log settings and entries
    ''' (Hb_tblSessionSettings, Hb_tblSessionDetails) and the bandwidth tiers of virtual network
    ''' adapters (Hb_tblVPSVNICBandWidthTiers). Every statement runs through the DBCore.General
    ''' helpers, on a connection of its own, with every value as a parameter.
    ''' </summary>
    Public Class CommonEF

#Region "Session log"
        ''' <summary>
        ''' The session-log settings, or Nothing when there are none (then no session is logged).
        ''' </summary>
        Public Shared Function GetSessionSettings() As Hb_tblSessionSettings
            Using dr As SqlDataReader = DBCore.General.ExecuteReader(Nothing, "SELECT TOP 1 Id FROM Hb_tblSessionSettings ORDER BY Id")
                If dr.Read() Then
                    Return New Hb_tblSessionSettings With {.Id = Convert.ToInt32(dr("Id"))}
                End If
            End Using
            Return Nothing
        End Function

        ''' <summary>
        ''' Saves a session-log entry: an entry with Id 0 is added and gets its new Id, any other
        ''' entry replaces the stored one with that Id.
        ''' </summary>
        Public Shared Sub SaveSessionDetail(ByVal SessionDetail As Hb_tblSessionDetails)
            If SessionDetail Is Nothing Then
                Throw New ArgumentNullException("SessionDetail")
            End If

            Dim values As New List(Of SqlParameter) From {
                DBCore.General.Param("@Account", If(SessionDetail.Account, String.Empty)),
                DBCore.General.Param("@AccountType", If(SessionDetail.AccountType, String.Empty)),
                DBCore.General.Param("@LoggedInViaADAccount", SessionDetail.LoggedInViaADAccount),
                DBCore.General.Param("@CompanyId", SessionDetail.CompanyId),
                DBCore.General.Param("@CustomerId", SessionDetail.CustomerId),
                DBCore.General.Param("@StartDateTimeUtc", SessionDetail.StartDateTimeUtc),
                DBCore.General.Param("@EndDateTimeUtc", SessionDetail.EndDateTimeUtc),
                DBCore.General.Param("@LastInteractionDateTimeUtc", SessionDetail.LastInteractionDateTimeUtc),
                DBCore.General.Param("@SessionId", If(SessionDetail.SessionId, String.Empty)),
                DBCore.General.Param("@IP", If(SessionDetail.IP, String.Empty)),
                DBCore.General.Param("@Activity", If(SessionDetail.Activity, String.Empty)),
                DBCore.General.Param("@LoginId", If(SessionDetail.LoginId, String.Empty)),
                DBCore.General.Param("@BrowserInfo", If(SessionDetail.BrowserInfo, String.Empty))}

            If SessionDetail.Id = 0 Then
                SessionDetail.Id = DBCore.General.ExecuteInsert(Nothing,
                    "INSERT INTO Hb_tblSessionDetails (Account, AccountType, LoggedInViaADAccount, CompanyId, CustomerId, " &
                    "StartDateTimeUtc, EndDateTimeUtc, LastInteractionDateTimeUtc, SessionId, IP, Activity, LoginId, BrowserInfo) " &
                    "VALUES (@Account, @AccountType, @LoggedInViaADAccount, @CompanyId, @CustomerId, " &
                    "@StartDateTimeUtc, @EndDateTimeUtc, @LastInteractionDateTimeUtc, @SessionId, @IP, @Activity, @LoginId, @BrowserInfo)",
                    values.ToArray())
            Else
                values.Add(DBCore.General.Param("@Id", SessionDetail.Id))
                DBCore.General.ExecuteNonQuery(Nothing,
                    "UPDATE Hb_tblSessionDetails SET Account = @Account, AccountType = @AccountType, LoggedInViaADAccount = @LoggedInViaADAccount, " &
                    "CompanyId = @CompanyId, CustomerId = @CustomerId, StartDateTimeUtc = @StartDateTimeUtc, EndDateTimeUtc = @EndDateTimeUtc, " &
                    "LastInteractionDateTimeUtc = @LastInteractionDateTimeUtc, SessionId = @SessionId, IP = @IP, Activity = @Activity, " &
                    "LoginId = @LoginId, BrowserInfo = @BrowserInfo WHERE Id = @Id",
                    values.ToArray())
            End If
        End Sub

        ''' <summary>
        ''' Ends, now, the latest session-log entry with this login id (the "Login" cookie value).
        ''' </summary>
        Public Shared Sub UpdateSessionEndTime(ByVal LoginId As String)
            DBCore.General.ExecuteNonQuery(Nothing,
                "UPDATE Hb_tblSessionDetails SET EndDateTimeUtc = @EndDateTimeUtc, LastInteractionDateTimeUtc = @EndDateTimeUtc " &
                "WHERE Id = (SELECT MAX(Id) FROM Hb_tblSessionDetails WHERE LoginId = @LoginId)",
                DBCore.General.Param("@EndDateTimeUtc", Date.UtcNow),
                DBCore.General.Param("@LoginId", If(LoginId, String.Empty)))
        End Sub

        ''' <summary>
        ''' Ends, at EndDateTimeUtc, the latest session-log entry of this account with this login id
        ''' (signing out).
        ''' </summary>
        Public Shared Sub UpdateSessionEndTime(ByVal Account As String, ByVal LoginId As String, ByVal EndDateTimeUtc As Date)
            DBCore.General.ExecuteNonQuery(Nothing,
                "UPDATE Hb_tblSessionDetails SET EndDateTimeUtc = @EndDateTimeUtc, LastInteractionDateTimeUtc = @EndDateTimeUtc " &
                "WHERE Id = (SELECT MAX(Id) FROM Hb_tblSessionDetails WHERE Account = @Account AND LoginId = @LoginId)",
                DBCore.General.Param("@EndDateTimeUtc", EndDateTimeUtc),
                DBCore.General.Param("@Account", If(Account, String.Empty)),
                DBCore.General.Param("@LoginId", If(LoginId, String.Empty)))
        End Sub
#End Region

#Region "VPS network adapter bandwidth tiers"
        ''' <summary>
        ''' The bandwidth tier with this id, or Nothing when there is none.
        ''' </summary>
        Public Shared Function GetTierById(ByVal TierId As Integer) As Hb_tblVPSVNICBandWidthTiers
            Using dr As SqlDataReader = DBCore.General.ExecuteReader(Nothing,
                "SELECT Id, MinMbps, MaxMbps FROM Hb_tblVPSVNICBandWidthTiers WHERE Id = @Id",
                DBCore.General.Param("@Id", TierId))
                If dr.Read() Then
                    Return New Hb_tblVPSVNICBandWidthTiers With {
                        .Id = Convert.ToInt32(dr("Id")),
                        .MinMbps = Convert.ToInt32(dr("MinMbps")),
                        .MaxMbps = Convert.ToInt32(dr("MaxMbps"))}
                End If
            End Using
            Return Nothing
        End Function
#End Region

    End Class

End Namespace
