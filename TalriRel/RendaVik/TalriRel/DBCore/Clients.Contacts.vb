Namespace RendaVik.TalriRel.DBCore

    Partial Public Class Clients

#Region "Contacts"

        ''' <summary>
        ''' Deletes the contact, only if it belongs to the customer and the customer to the company. Returns the
        ''' number of contacts deleted (0 or 1).
        ''' </summary>
        Public Shared Function DeletCustomerContacts(ByVal ContactId As Object, ByVal CompanyId As Object, ByVal CustomerId As Object) As Integer
            Return General.ExecuteNonQuery(Nothing,
                "DELETE FROM HB_tblCustomerContacts WHERE ContactId = @ContactId AND CustomerId = @CustomerId " &
                "AND EXISTS (SELECT 1 FROM HB_tblCustomers WHERE CustomerId = @CustomerId AND CompanyId = @CompanyId)",
                General.Param("@ContactId", General.ToInt(ContactId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@CompanyId", General.ToInt(CompanyId)))
        End Function

#End Region

    End Class

End Namespace
