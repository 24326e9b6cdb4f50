Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' A kind of payment card customers may store (HB_tblCreditCardTypes), with the pattern its numbers
    ''' start with.
    ''' </summary>
    <Serializable()>
    Public Class CreditCardTypes

        Public Property CardTypeId As Integer
        Public Property CardTypeName As String = String.Empty

        ''' <summary>
        ''' The regular expression the type's card numbers start with.
        ''' </summary>
        Public Property NumberPattern As String = String.Empty

        ''' <summary>
        ''' The card types the company's customers may store cards of, by name.
        ''' </summary>
        Public Shared Function GetList(ByVal CompanyId As Object) As List(Of CreditCardTypes)
            Dim types As New List(Of CreditCardTypes)
            For Each row As DataRow In DBCore.Billing.GetCreditCardTypes(CompanyId).Rows
                types.Add(New CreditCardTypes With {
                    .CardTypeId = CInt(row("CardTypeId")),
                    .CardTypeName = row("CardTypeName").ToString(),
                    .NumberPattern = row("NumberPattern").ToString()})
            Next
            Return types
        End Function

    End Class

End Namespace
