Imports System.Runtime.Serialization

Namespace RendaVik.TalriRel.BusinessObjects.Hosting

    ''' <summary>
    ''' Thrown by the web methods when a call is refused: the SOAP header is missing or its
    ''' credentials, client IP or API status do not validate, or the caller's company may not use
    ''' the service asked for. The message starts with the name of a
    ''' <see cref="Constants.ResponseCodes"/> value followed by the reason, e.g.
    ''' "InvalidCredentials, Invalid API credentials or client IP or API status is disabled.";
    ''' thrown from a web method it reaches the client as a SOAP fault carrying that text.
    ''' </summary>
    <Serializable()>
    Public Class AuthenticationException
        Inherits System.Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        ''' <summary>
        ''' Rebuilds the exception when it crosses an application-domain or remoting boundary.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

    End Class

End Namespace
