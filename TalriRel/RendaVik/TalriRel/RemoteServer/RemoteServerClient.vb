Imports Newtonsoft.Json.Linq

Namespace RendaVik.TalriRel.RemoteServer

    ''' <summary>
    ''' Sends the panel's requests to the agent of a remote server (a Hyper-V host, a directory, mail or
    ''' collaboration server): each request is a JSON object POSTed to AgentURL/operation, and the answer is the
    ''' agent's JSON object. The agent keeps the server's objects by kind ("vm", "nic", "file", "job",
    ''' "mailbox", "aduser", …) and id, and carries out create, change, get, list, remove and info on them.
    ''' </summary>
    ''' <remarks>
    ''' A request the agent refuses throws RemoteServerException with the agent's own message and the HTTP
    ''' status (404: no such object; 409: the object exists already, or is not in the state a change needs);
    ''' an agent that cannot be reached throws it with status 0.
    ''' </remarks>
    Public Class RemoteServerClient

#Region "Construction"

        ''' <summary>
        ''' The agent's address, ending in "/".
        ''' </summary>
        Public ReadOnly Property Url As String

        ''' <summary>
        ''' A client for the agent at the given address (http or https). A bare host name or address is taken
        ''' as http://host/.
        ''' </summary>
        Public Sub New(ByVal Url As String)
            Dim text As String = If(Url, String.Empty).Trim()
            If text.Length = 0 Then Throw New ArgumentException("The remote server has no agent address.", NameOf(Url))
            If Not text.Contains("://") Then text = "http://" & text
            Dim parsed As Uri = Nothing
            If Not Uri.TryCreate(text, UriKind.Absolute, parsed) OrElse (parsed.Scheme <> Uri.UriSchemeHttp AndAlso parsed.Scheme <> Uri.UriSchemeHttps) Then
                Throw New ArgumentException("""" & Url & """ is not the http address of a remote server's agent.", NameOf(Url))
            End If
            Me.Url = text.TrimEnd("/"c) & "/"
        End Sub

#End Region

#Region "Requests"

        ''' <summary>
        ''' POSTs one request to the agent and returns its answer.
        ''' </summary>
        ''' <param name="Operation">create, change, get, list, remove or info.</param>
        Public Function Send(ByVal Operation As String, ByVal Request As JObject) As JObject
            Dim body As String
            Try
                body = DBCore.JsonHttp.Post(Me.Url & Operation, If(Request, New JObject()))
            Catch ex As DBCore.JsonHttp.RefusedException
                Throw New RemoteServerException(ex.StatusCode, AgentMessage(ex.Body, ex.Message), Operation, ex)
            Catch ex As InvalidOperationException
                Throw New RemoteServerException(0, "The remote server's agent at " & Me.Url & " could not be reached: " & If(ex.InnerException, ex).Message, Operation, ex)
            End Try
            Try
                Return JObject.Parse(body)
            Catch ex As Newtonsoft.Json.JsonReaderException
                Throw New RemoteServerException(200, "The remote server's agent at " & Me.Url & " gave an answer that is not JSON.", Operation, ex)
            End Try
        End Function

        ''' <summary>
        ''' Creates an object and returns the agent's answer: "object" (as stored, with its "id") and, when
        ''' WithJob is set, "job".
        ''' </summary>
        ''' <param name="Id">The object's id, or Nothing for a new GUID.</param>
        Public Function CreateObject(ByVal Kind As String, ByVal Id As String, ByVal Fields As JObject, Optional ByVal WithJob As Boolean = False) As JObject
            Dim request As New JObject(New JProperty("kind", Kind), New JProperty("fields", If(Fields, New JObject())))
            If Not String.IsNullOrEmpty(Id) Then request("id") = Id
            If WithJob Then request("job") = True
            Return Send("create", request)
        End Function

        ''' <summary>
        ''' Changes fields of an object (a field set to JValue null is removed) and returns the agent's answer:
        ''' "object" and, when WithJob is set, "job".
        ''' </summary>
        ''' <param name="When">Field values the object must have for the change (a JArray: any of them), or Nothing.</param>
        Public Function ChangeObject(ByVal Kind As String, ByVal Id As String, ByVal Fields As JObject, Optional ByVal [When] As JObject = Nothing, Optional ByVal WithJob As Boolean = False) As JObject
            Dim request As New JObject(New JProperty("kind", Kind), New JProperty("id", Id), New JProperty("fields", If(Fields, New JObject())))
            If [When] IsNot Nothing Then request("when") = [When]
            If WithJob Then request("job") = True
            Return Send("change", request)
        End Function

        ''' <summary>
        ''' Creates the object with the given id, or replaces the given fields of the one that exists.
        ''' Returns the object as stored.
        ''' </summary>
        Public Function PutObject(ByVal Kind As String, ByVal Id As String, ByVal Fields As JObject) As JObject
            If FindObject(Kind, Id) Is Nothing Then
                Return CType(CreateObject(Kind, Id, Fields)("object"), JObject)
            End If
            Return CType(ChangeObject(Kind, Id, Fields)("object"), JObject)
        End Function

        ''' <summary>
        ''' The object of a kind with an id, or Nothing when the agent has none.
        ''' </summary>
        Public Function FindObject(ByVal Kind As String, ByVal Id As String) As JObject
            If String.IsNullOrEmpty(Id) Then Return Nothing
            Try
                Return CType(Send("get", New JObject(New JProperty("kind", Kind), New JProperty("id", Id)))("object"), JObject)
            Catch ex As RemoteServerException When ex.IsNotFound
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The objects of a kind whose fields equal every field of Where (Nothing: all), in the order they were
        ''' created.
        ''' </summary>
        Public Function ListObjects(ByVal Kind As String, Optional ByVal Where As JObject = Nothing) As List(Of JObject)
            Dim request As New JObject(New JProperty("kind", Kind))
            If Where IsNot Nothing Then request("where") = Where
            Dim result As New List(Of JObject)
            For Each item As JToken In CType(Send("list", request)("objects"), JArray)
                result.Add(CType(item, JObject))
            Next
            Return result
        End Function

        ''' <summary>
        ''' Removes an object; a missing one throws (status 404).
        ''' </summary>
        Public Sub RemoveObject(ByVal Kind As String, ByVal Id As String)
            Send("remove", New JObject(New JProperty("kind", Kind), New JProperty("id", Id)))
        End Sub

#End Region

#Region "Helpers"

        ''' <summary>
        ''' The text of a field of an answer's object; a missing field or null gives "".
        ''' </summary>
        Public Shared Function TextOf(ByVal Obj As JObject, ByVal Name As String) As String
            If Obj Is Nothing Then Return String.Empty
            Dim value As JToken = Obj.GetValue(Name, StringComparison.OrdinalIgnoreCase)
            If value Is Nothing OrElse value.Type = JTokenType.Null Then Return String.Empty
            Return value.ToString()
        End Function

        ''' <summary>
        ''' The agent's message from the body of a refused request ({"error": "…"}), else the fallback.
        ''' </summary>
        Private Shared Function AgentMessage(ByVal Body As String, ByVal Fallback As String) As String
            Try
                Dim answer As JObject = JObject.Parse(Body)
                Dim message As String = TextOf(answer, "error")
                If message.Length > 0 Then Return message
            Catch ex As Newtonsoft.Json.JsonReaderException
            End Try
            Return Fallback
        End Function

#End Region

    End Class

    ''' <summary>
    ''' A request the remote server's agent refused or could not be sent. The message is the agent's own.
    ''' </summary>
    Public Class RemoteServerException
        Inherits Exception

        ''' <summary>
        ''' The agent's HTTP status (404: no such object; 409: exists already or not in the needed state), or
        ''' 0 when the agent could not be reached.
        ''' </summary>
        Public ReadOnly Property StatusCode As Integer

        ''' <summary>
        ''' The operation that was refused.
        ''' </summary>
        Public ReadOnly Property Operation As String

        Public Sub New(ByVal StatusCode As Integer, ByVal Message As String, ByVal Operation As String, ByVal Inner As Exception)
            MyBase.New(Message, Inner)
            Me.StatusCode = StatusCode
            Me.Operation = Operation
        End Sub

        ''' <summary>
        ''' True when the agent has no object of the kind and id asked for.
        ''' </summary>
        Public ReadOnly Property IsNotFound As Boolean
            Get
                Return StatusCode = 404
            End Get
        End Property

    End Class

End Namespace
