Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The kind of account a home page belongs to: a staff member (employee) of a company, a
    ''' customer, or a contact of a customer.
    ''' </summary>
    Public Enum ENM_LoginTypes
        Employee = 1
        Customer = 2
        Contact = 3
    End Enum

    ''' <summary>
    ''' Identifies the account whose home page is shown: the account id (employee, customer or
    ''' contact id) and its kind (an <see cref="ENM_LoginTypes"/> value).
    ''' </summary>
    <Serializable()>
    Public Class HB_tblAccountsHomePage

        ''' <summary>
        ''' The employee, customer or contact id, according to <see cref="LoginTypeId"/>.
        ''' </summary>
        Public Property AccountId As Integer

        ''' <summary>
        ''' The <see cref="ENM_LoginTypes"/> value of the account.
        ''' </summary>
        Public Property LoginTypeId As Integer

    End Class

End Namespace
