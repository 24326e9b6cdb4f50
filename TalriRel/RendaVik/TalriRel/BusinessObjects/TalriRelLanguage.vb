Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A language of the panel a company offers its customers (HB_tblLanguages, HB_tblCompanyLanguages).
    ''' </summary>
    <Serializable()>
    Public Class TalriRelLanguage

#Region "Properties"
        Public Property LanguageId As Integer

        ''' <summary>
        ''' The language's culture, e.g. "en-us".
        ''' </summary>
        Public Property LanguageCode As String = String.Empty

        Public Property LanguageName As String = String.Empty
#End Region

#Region "Shared functions"
        ''' <summary>
        ''' The languages the company offers (every active language when it has chosen none), by name.
        ''' </summary>
        Public Shared Function GetCompanyLanguages(ByVal CompanyId As Integer) As List(Of TalriRelLanguage)
            Using reader As SqlDataReader = DBCore.SystemSettings.GetCompanyLanguages(CompanyId)
                Return DBCore.General.ReadList(reader, Function(row) New TalriRelLanguage With {
                    .LanguageId = CInt(row("LanguageId")),
                    .LanguageCode = DBCore.General.ToText(row("Code")),
                    .LanguageName = DBCore.General.ToText(row("Name"))})
            End Using
        End Function
#End Region

    End Class

End Namespace
