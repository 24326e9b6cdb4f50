Namespace RendaVik.TalriRel.DBCore.Constants

    ''' <summary>
    ''' The state of a reseller commission (HB_tblResellerCommissions.StatusId).
    ''' </summary>
    Public Enum CommissionStatus
        ''' <summary>Recorded; becomes Active once its invoice is paid (Billing.ProcessResellerCommmission).</summary>
        Pending = 0
        ''' <summary>Earned and payable to the reseller.</summary>
        Active = 1
        ''' <summary>Paid out to the reseller.</summary>
        Paid = 2
        ''' <summary>Withdrawn, e.g. with its invoice.</summary>
        Cancelled = 3
    End Enum

End Namespace
