Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' The result of an operation of the business layer and of the web methods that return it over
    ''' SOAP and JSON: a title naming the operation, an outcome code, a message for the caller, a
    ''' success flag and, where the operation created or queued something, the key of that thing
    ''' (the new customer id, the service-queue task id, a status text...).
    ''' Plain public read/write properties and a parameterless constructor, so the XML and JSON
    ''' serialisers of the web services can write and read it.
    ''' </summary>
    <Serializable()>
    Public Class ResponseArguments

#Region "Properties"
        ''' <summary>
        ''' The operation this response belongs to, e.g. "Add Skype4B User".
        ''' </summary>
        Public Property ResponseTitle As String

        ''' <summary>
        ''' The outcome code. Callers compare it with <see cref="Constants.ResponseCodes"/> values and
        ''' print its name.
        ''' </summary>
        Public Property ResponseCode As Constants.ResponseCodes

        ''' <summary>
        ''' The text for the caller: the success message or the reason of the failure.
        ''' </summary>
        Public Property ResponseMessage As String

        ''' <summary>
        ''' True when the operation succeeded.
        ''' </summary>
        Public Property ResponseStatus As Boolean

        ''' <summary>
        ''' The key of what the operation created or queued (an id, a task id, a status text), or an
        ''' empty string when there is none.
        ''' </summary>
        Public Property AssociatedKey As String = String.Empty
#End Region

#Region "Constructors"
        ''' <summary>
        ''' An empty response, for the serialisers.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' A failed response: every caller that gives no status reports an error, so the status is
        ''' False.
        ''' </summary>
        Public Sub New(ByVal Title As String, ByVal Code As Constants.ResponseCodes, ByVal Message As String)
            Me.New(Title, Code, Message, False, String.Empty)
        End Sub

        Public Sub New(ByVal Title As String, ByVal Code As Constants.ResponseCodes, ByVal Message As String, ByVal Status As Boolean)
            Me.New(Title, Code, Message, Status, String.Empty)
        End Sub

        ''' <summary>
        ''' A response that also carries the key of what the operation created or queued.
        ''' </summary>
        Public Sub New(ByVal Title As String, ByVal Code As Constants.ResponseCodes, ByVal Message As String, ByVal Status As Boolean, ByVal Key As String)
            ResponseTitle = Title
            ResponseCode = Code
            ResponseMessage = Message
            ResponseStatus = Status
            AssociatedKey = If(Key, String.Empty)
        End Sub
#End Region

    End Class

End Namespace
