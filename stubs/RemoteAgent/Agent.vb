' Remote agent stand-in: this program stands in for the remote servers the panel commands, which can't be had on this machine.

Imports System.IO
Imports System.Text.Json
Imports System.Text.Json.Nodes

''' <summary>
''' The agent's operations on its store: create, change, get, list, remove and info. Each takes the request's
''' JSON object and returns the answer's JSON object; a request that cannot be carried out throws AgentException
''' with the HTTP status and the message the client shows.
''' </summary>
''' <remarks>
''' Three things are behaviour rather than storage, each kept small and general:
''' a new "nic" without a "mac" gets a MAC address from the Hyper-V range 00-15-5D-xx-xx-xx;
''' an object of kind "file" is also a real file: its "content" (or the bytes of "contentBase64") is written under the files folder at the path
''' that is its id (a path of the server, e.g. D:\VMs\web1\Floppy.vfd → FILES/D/VMs/web1/Floppy.vfd), and
''' removing it deletes the file;
''' a request with "job": true also makes a "job" object that reports the operation as completed (the servers
''' report long operations through jobs the panel polls). A change can name the values some fields must have
''' ("when"); when they don't, nothing changes and the answer is an error (409).
''' </remarks>
Public Class Agent

    Private ReadOnly _store As ObjectStore
    Private ReadOnly _filesRoot As String
    Private ReadOnly _random As New Random()

    Public Sub New(store As ObjectStore, filesRoot As String)
        _store = store
        _filesRoot = Path.GetFullPath(filesRoot)
    End Sub

    ''' <summary>
    ''' Carries out one operation. The caller serialises calls.
    ''' </summary>
    Public Function Run(operation As String, request As JsonObject) As JsonObject
        Select Case operation.ToLowerInvariant()
            Case "create" : Return Create(request)
            Case "change" : Return Change(request)
            Case "get" : Return New JsonObject From {{"object", Existing(request).DeepClone()}}
            Case "list" : Return List(request)
            Case "remove" : Return Remove(request)
            Case "info" : Return Info()
            Case Else : Throw New AgentException(404, $"Unknown operation ""{operation}"": use create, change, get, list, remove or info.")
        End Select
    End Function

#Region "Operations"

    ''' <summary>
    ''' {"kind", "id"?, "fields"?, "job"?} → {"object", "job"?}. Without an id the object gets a new GUID.
    ''' </summary>
    Private Function Create(request As JsonObject) As JsonObject
        Dim kind = RequiredText(request, "kind")
        Dim id = TextOf(request, "id")
        If id.Length = 0 Then id = Guid.NewGuid().ToString("D").ToUpperInvariant()
        If _store.Find(kind, id) IsNot Nothing Then Throw New AgentException(409, $"A {kind} with id {id} exists already.")

        Dim obj As New JsonObject From {{"kind", kind}, {"id", id}}
        For Each field In FieldsOf(request)
            If String.Equals(field.Key, "kind", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(field.Key, "id", StringComparison.OrdinalIgnoreCase) Then Continue For
            If field.Value IsNot Nothing Then obj(field.Key) = field.Value.DeepClone()
        Next
        If String.Equals(kind, "nic", StringComparison.OrdinalIgnoreCase) AndAlso ObjectStore.Text(ObjectStore.FieldOf(obj, "mac")).Length = 0 Then
            obj("mac") = NewMac()
        End If
        If IsFile(kind) Then WriteFile(id, obj)
        _store.Add(kind, id, obj)
        Return Answer(obj, request, "create")
    End Function

    ''' <summary>
    ''' {"kind", "id", "fields", "when"?, "job"?} → {"object", "job"?}. A field set to null is removed.
    ''' "when" maps field names to the value (or array of values) each must have before the change.
    ''' </summary>
    Private Function Change(request As JsonObject) As JsonObject
        Dim obj = Existing(request)
        Dim kind = ObjectStore.Text(obj("kind")), id = ObjectStore.Text(obj("id"))

        Dim whenNode = ObjectStore.FieldOf(request, "when")
        If whenNode IsNot Nothing Then
            For Each condition In whenNode.AsObject()
                Dim allowed As New List(Of JsonNode)
                If condition.Value IsNot Nothing AndAlso condition.Value.GetValueKind() = JsonValueKind.Array Then
                    allowed.AddRange(condition.Value.AsArray())
                Else
                    allowed.Add(condition.Value)
                End If
                Dim actual = ObjectStore.FieldOf(obj, condition.Key)
                If Not allowed.Any(Function(a) ObjectStore.SameValue(actual, a)) Then
                    Dim shown = If(ObjectStore.Text(actual).Length = 0, "no " & condition.Key, condition.Key & " " & ObjectStore.Text(actual))
                    Throw New AgentException(409, $"The {kind} {id} has {shown}; this change needs {condition.Key} {String.Join(" or ", allowed.Select(Function(a) ObjectStore.Text(a)))}.")
                End If
            Next
        End If

        For Each field In FieldsOf(request)
            If String.Equals(field.Key, "id", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(field.Key, "kind", StringComparison.OrdinalIgnoreCase) Then
                Throw New AgentException(400, "An object's kind and id cannot be changed.")
            End If
            Dim existingName = obj.Select(Function(f) f.Key).FirstOrDefault(Function(k) String.Equals(k, field.Key, StringComparison.OrdinalIgnoreCase))
            If existingName IsNot Nothing Then obj.Remove(existingName)
            If field.Value IsNot Nothing Then obj(field.Key) = field.Value.DeepClone()
        Next
        If IsFile(kind) Then WriteFile(id, obj)
        Return Answer(obj, request, "change")
    End Function

    ''' <summary>
    ''' {"kind", "where"?} → {"objects": [...]}, in the order they were created. "where" maps field names to the
    ''' values they must equal (text compared without regard to case).
    ''' </summary>
    Private Function List(request As JsonObject) As JsonObject
        Dim kind = RequiredText(request, "kind")
        Dim where = TryCast(ObjectStore.FieldOf(request, "where"), JsonObject)
        Dim items As New JsonArray
        For Each obj In _store.List(kind, where)
            items.Add(obj.DeepClone())
        Next
        Return New JsonObject From {{"objects", items}}
    End Function

    ''' <summary>
    ''' {"kind", "id", "job"?} → {"object", "job"?}: the object as it was.
    ''' </summary>
    Private Function Remove(request As JsonObject) As JsonObject
        Dim obj = Existing(request)
        Dim kind = ObjectStore.Text(obj("kind")), id = ObjectStore.Text(obj("id"))
        If IsFile(kind) Then
            Dim local = LocalPath(id)
            If File.Exists(local) Then File.Delete(local)
        End If
        _store.Remove(kind, id)
        Return Answer(obj, request, "remove")
    End Function

    ''' <summary>
    ''' {} → {"agent", "version", "kinds"}: what the agent is, the version of the server software it reports (the
    ''' "version" field of its "agent" object "self", set with --version or a change) and its object counts.
    ''' </summary>
    Private Function Info() As JsonObject
        Dim self = _store.Find("agent", "self")
        Return New JsonObject From {
            {"agent", "TalriRel remote agent (stand-in)"},
            {"version", If(self Is Nothing, String.Empty, ObjectStore.Text(ObjectStore.FieldOf(self, "version")))},
            {"kinds", _store.Counts()}}
    End Function

#End Region

#Region "Helpers"

    ''' <summary>
    ''' The answer to a create, change or remove: the object, and the job when the request asked for one.
    ''' </summary>
    Private Function Answer(obj As JsonObject, request As JsonObject, operation As String) As JsonObject
        Dim result As New JsonObject From {{"object", obj.DeepClone()}}
        Dim jobNode = ObjectStore.FieldOf(request, "job")
        If jobNode IsNot Nothing AndAlso jobNode.GetValueKind() = JsonValueKind.True Then
            Dim now = DateTime.UtcNow.ToString("o")
            Dim jobId = Guid.NewGuid().ToString("D").ToUpperInvariant()
            Dim job As New JsonObject From {
                {"kind", "job"},
                {"id", jobId},
                {"operation", operation},
                {"target", ObjectStore.Text(obj("kind")) & "/" & ObjectStore.Text(obj("id"))},
                {"jobState", "Completed"},
                {"percentComplete", 100},
                {"errorCode", 0},
                {"errorDescription", String.Empty},
                {"started", now},
                {"finished", now}}
            _store.Add("job", jobId, job)
            result("job") = job.DeepClone()
        End If
        _store.Save()
        Return result
    End Function

    ''' <summary>
    ''' The stored object the request names by "kind" and "id"; 404 when there is none.
    ''' </summary>
    Private Function Existing(request As JsonObject) As JsonObject
        Dim kind = RequiredText(request, "kind"), id = RequiredText(request, "id")
        Dim obj = _store.Find(kind, id)
        If obj Is Nothing Then Throw New AgentException(404, $"No {kind} was found with id {id}.")
        Return obj
    End Function

    Private Shared Function FieldsOf(request As JsonObject) As JsonObject
        Dim node = ObjectStore.FieldOf(request, "fields")
        If node Is Nothing Then Return New JsonObject
        If node.GetValueKind() <> JsonValueKind.Object Then Throw New AgentException(400, """fields"" must be a JSON object.")
        Return node.AsObject()
    End Function

    Private Shared Function RequiredText(request As JsonObject, name As String) As String
        Dim value = TextOf(request, name)
        If value.Length = 0 Then Throw New AgentException(400, $"The request needs ""{name}"".")
        Return value
    End Function

    Private Shared Function TextOf(request As JsonObject, name As String) As String
        Return ObjectStore.Text(ObjectStore.FieldOf(request, name)).Trim()
    End Function

    Private Shared Function IsFile(kind As String) As Boolean
        Return String.Equals(kind, "file", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' A MAC address no stored NIC has, in the Hyper-V range, as 12 hex digits.
    ''' </summary>
    Private Function NewMac() As String
        Do
            Dim mac = "00155D" & _random.Next(0, &H1000000).ToString("X6")
            If _store.List("nic", New JsonObject From {{"mac", mac}}).Count = 0 Then Return mac
        Loop
    End Function

    ''' <summary>
    ''' Writes a file object's "content" (text) or "contentBase64" (bytes, e.g. a disk image) to its place under
    ''' the files folder and records where it is and its size. Bytes are kept in the file only, so a later change
    ''' that gives neither leaves the file as it is.
    ''' </summary>
    Private Sub WriteFile(id As String, obj As JsonObject)
        Dim local = LocalPath(id)
        Dim encodedName = obj.Select(Function(f) f.Key).FirstOrDefault(Function(k) String.Equals(k, "contentBase64", StringComparison.OrdinalIgnoreCase))
        Dim bytes As Byte()
        If encodedName IsNot Nothing Then
            Try
                bytes = Convert.FromBase64String(ObjectStore.Text(obj(encodedName)))
            Catch ex As FormatException
                Throw New AgentException(400, $"The contentBase64 of the file {id} is not Base64.")
            End Try
            obj.Remove(encodedName)
            Dim textName = obj.Select(Function(f) f.Key).FirstOrDefault(Function(k) String.Equals(k, "content", StringComparison.OrdinalIgnoreCase))
            If textName IsNot Nothing Then obj.Remove(textName)
        ElseIf ObjectStore.FieldOf(obj, "content") IsNot Nothing OrElse Not File.Exists(local) Then
            bytes = System.Text.Encoding.UTF8.GetBytes(ObjectStore.Text(ObjectStore.FieldOf(obj, "content")))
        Else
            Return
        End If
        Directory.CreateDirectory(Path.GetDirectoryName(local))
        File.WriteAllBytes(local, bytes)
        obj("localPath") = local
        obj("size") = bytes.Length
    End Sub

    ''' <summary>
    ''' Where a server path lies under the files folder: "\" and "/" both separate, a drive's colon is dropped
    ''' ("D:\VMs\a" → FILES/D/VMs/a); ".." is refused.
    ''' </summary>
    Private Function LocalPath(serverPath As String) As String
        Dim parts As New List(Of String) From {_filesRoot}
        For Each part In serverPath.Replace("\"c, "/"c).Split("/"c)
            Dim name = part.Trim().TrimEnd(":"c)
            If name.Length = 0 OrElse name = "." Then Continue For
            If name = ".." Then Throw New AgentException(400, $"The path {serverPath} leaves its folder.")
            parts.Add(name)
        Next
        If parts.Count = 1 Then Throw New AgentException(400, "A file needs a path as its id.")
        Return Path.Combine(parts.ToArray())
    End Function

#End Region

End Class

''' <summary>
''' A request the agent cannot carry out: the HTTP status and the message for the client.
''' </summary>
Public Class AgentException
    Inherits Exception

    Public ReadOnly Property Status As Integer

    Public Sub New(status As Integer, message As String)
        MyBase.New(message)
        Me.Status = status
    End Sub
End Class
