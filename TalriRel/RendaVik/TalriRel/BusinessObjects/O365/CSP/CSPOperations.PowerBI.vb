Imports RendaVik.O365.DataModels.Entities.CSP

Namespace RendaVik.TalriRel.BusinessObjects.O365.CSP

    Partial Public Class CSPOperations

        ''' <summary>
        ''' The Power BI views (HB_tblCSPPowerBIViews) that match the filter: of its CSPProfileId (0: of
        ''' every profile), named ViewName and linking to ViewLink (empty: any), by name.
        ''' </summary>
        Public Shared Function GetO365CSPPowerBIViews(ByVal Filter As PowerBIView) As List(Of PowerBIView)
            ' A Nothing filter becomes a default PowerBIView, whose profile id 0 and empty name
            ' and link the query below reads as "any", so it returns every view.
            Dim criteria As PowerBIView = If(Filter, New PowerBIView())
            Dim views As New List(Of PowerBIView)
            ' Name and link are trimmed and matched exactly, not as parts. A condition drops out
            ' when its parameter is 0 or empty. Views with the same name keep ViewId order.
            Dim table As DataTable = DBCore.General.FillTable(Nothing, "PowerBIViews",
                "SELECT CSPProfileId, ViewName, ViewLink FROM HB_tblCSPPowerBIViews " &
                "WHERE (@CSPProfileId = 0 OR CSPProfileId = @CSPProfileId) AND (@ViewName = N'' OR ViewName = @ViewName) " &
                "AND (@ViewLink = N'' OR ViewLink = @ViewLink) ORDER BY ViewName, ViewId",
                DBCore.General.Param("@CSPProfileId", criteria.CSPProfileId),
                DBCore.General.Param("@ViewName", If(criteria.ViewName, String.Empty).Trim()),
                DBCore.General.Param("@ViewLink", If(criteria.ViewLink, String.Empty).Trim()))
            ' Each row becomes a new PowerBIView, so callers never hold the table's rows.
            For Each row As DataRow In table.Rows
                views.Add(New PowerBIView With {
                    .CSPProfileId = DBCore.General.ToInt(row("CSPProfileId")),
                    .ViewName = DBCore.General.ToText(row("ViewName")),
                    .ViewLink = DBCore.General.ToText(row("ViewLink"))})
            Next
            ' An empty list, not Nothing, when no view matches.
            Return views
        End Function

    End Class

End Namespace
