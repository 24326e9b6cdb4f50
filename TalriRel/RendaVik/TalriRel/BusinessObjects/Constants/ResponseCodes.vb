Namespace RendaVik.TalriRel.BusinessObjects.Constants

    ''' <summary>
    ''' The outcome codes carried by <see cref="ResponseArguments"/> and written, by name, into
    ''' audit entries, SOAP faults and API answers. Callers compare codes and print their names
    ''' (ToString), never their numbers, so every name has a value of its own: an alias would print
    ''' as the other name.
    ''' OperationSuccess is the only code with the value 0 (some callers test "ResponseCode &lt;&gt; 0"
    ''' for a failure), and Failure has the value 8, which callers pass as CType(8, ResponseCodes).
    ''' The numbers are grouped: 0-99 general outcomes, 100-199 authentication and authorisation,
    ''' 200-299 invalid or missing input, 300-399 data, 400-499 operations that cannot be done,
    ''' 500-599 exceptions and server errors, 600-699 Office 365 / CSP, 700-799 WHMCS.
    ''' </summary>
    Public Enum ResponseCodes

#Region "General outcomes"
        OperationSuccess = 0
        Success = 1
        SuccessCode = 2
        OK = 3
        No_Error = 4
        ChangesApliedSuccessful = 5
        ServiceAddedSuccessfully = 6
        ServiceDeletedSuccessfully = 7
        Failure = 8
        GeneralFailure = 9
        GenericError = 10
        DefaultError = 11
        OperationFailed = 12
        ServiceAlreadyAdded = 13
        NoChangesToApply = 14
        ChangeNotSaved = 15
        Disable = 16
#End Region

#Region "Authentication and authorisation"
        AuthenticationError = 100
        AuthenticationFail = 101
        AuthenticationFailed = 102
        AuthenticationFailure = 103
        AuthenticationDenied = 104
        Authorization_Failure = 105
        NoAuthentication = 106
        InvalidAuth = 107
        InvalidAuthentication = 108
        InvalidCredentials = 109
        APIAuthenticate = 110
        APIInvalidCredentials = 111
        API_Credentials_Invalid = 112
        API_Error_InvalidAuthenticationHeader = 113
        InvalidAPICredentials = 114
        INVALID_API_CREDENTIALS = 115
        Invalid_API_Credentials_Or_IP = 116
        InvalidAPICredentialsOrIPorDisabledAPI = 117
        InvalidAPIStatus = 118
        AccessDeniedError = 119
        NoAccess = 120
        Unauthorized = 121
        ValidateError = 122
#End Region

#Region "Invalid or missing input"
        InvalidRequest = 200
        InvalidInput = 201
        InvalidData = 202
        InvalidValue = 203
        InvalidArgumentValue = 204
        InvalidParameter = 205
        InvalidRequiredParameters = 206
        InvalidProperty = 207
        EmptyProperty = 208
        RequiredField = 209
        MissingArgument = 210
        MissingArguments = 211
        MissingParam = 212
        MissingParameter = 213
        CrucialParameterMissing = 214
        Input_Parameters_Missing = 215
        Invalid_Format_Input_Parameters = 216
        IncompleteData = 217
        DataMissing = 218
        FIELD_MISMATCHED = 219
        Invalid = 220
        InvalidLogic = 221
        Incorrect_Id = 222
        InvalidGroupId = 223
        InvalidServiceId = 224
        InvalidPackage = 225
        InvalidCycle = 226
        InvalidZipCode = 227
        OutOfRange = 228
        PayLoad = 229
        CustomerIdsNotValid = 230
#End Region

#Region "Data"
        DataNotFound = 300
        Record_Not_Found = 301
        Error_NotFound = 302
        Product_not_found = 303
        DomainNameNotFound = 304
        TalriRelAccountNotFound = 305
        ErrorInReadingData = 306
        DuplicateEntry = 307
        Database_Error = 308
        Failure_DBError = 309
        NoRecordAddonQtyReduction = 310
        UpdateOperationError = 311
#End Region

#Region "Operations that cannot be done"
        OperationNotAllowed = 400
        OperationNotSupported = 401
        InvalidOperationRequest = 402
        Functionality_Not_Supported = 403
        GetAllReseller_Functionalitly_Not_Supported_For_Reseller_Account = 404
        CancelReseller_Functionalitly_Not_Supported_For_Reseller_Account = 405
        TalriRelAddonSubscriptionFailed = 406
        CALError = 407
        OrganizationQuotaReached = 408
        FailedToDeleteResource = 409
        FailedToUpdateResource = 410
        NoActiveServerFound = 411
        ServerNameNotAvailable = 412
        UserDomainNameNotAvailable = 413
        DefaultDomainNotSet = 414
        UnableToFindCompanyId = 415
#End Region

#Region "Exceptions and server errors"
        Exception = 500
        ExceptionOccured = 501
        GeneralException = 502
        CustomExceptionError = 503
        UnhandledException = 504
        NullErrorOccured = 505
        InternalServerError = 506
        ServerError = 507
        SystemError = 508
        TechnicalError = 509
        Plugin_Error = 510
#End Region

#Region "Office 365 / CSP"
        O365DomainAlreadyExists = 600
        O365DomainHasReservedWord = 601
        O365DomainNotFound = 602
        O365OrganizationNotFound = 603
        O365SignUpFailed = 604
        O365UserPrincipalNameNotAvailable = 605
        O365VerificationFailed = 606
        PartnerCodeNotAvailable = 607
        ProviderDomainNotAuthorized = 608
        ProviderDomainRequired = 609
        LicenceDataNotComitted = 610
        UsagesNotComitted = 611
        CSPItemNotAdded = 612
#End Region

#Region "WHMCS"
        whmcs_account_not_found_in_mp = 700
        whmcs_error_in_contact_search = 701
        whmcs_error_in_talrirel_account_addition = 702
        whmcs_error_in_talrirel_product_search = 703
        whmcs_invalid_credentials = 704
        whmcs_package_switch_error_in_talrirel = 705
#End Region

    End Enum

End Namespace
