' Remote agent stand-in: this program stands in for the remote servers the panel commands, which can't be had on this machine.

Imports System.IO
Imports System.Text.Json
Imports System.Text.Json.Nodes

''' <summary>
''' The agent's objects, by kind ("vm", "nic", "file", "job", "mailbox", "aduser", …) and, within a kind, by id
''' (ids compare without regard to case, as on the Windows servers the agent stands in for). Every object is a
''' JSON object that carries its own "kind" and "id". The store is written to its JSON file after every change,
''' so a restarted agent keeps what it was told.
''' </summary>
''' <remarks>Not thread-safe: the agent serialises requests (Program.Handle holds a lock).</remarks>
Public Class ObjectStore

    Private ReadOnly _path As String
    Private ReadOnly _kinds As New SortedDictionary(Of String, OrderedDictionary(Of String, JsonObject))(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Opens the store kept in the given file; a missing file is an empty store.
    ''' </summary>
    Public Sub New(path As String)
        _path = path
        If Not File.Exists(path) Then Return
        Dim root = TryCast(JsonNode.Parse(File.ReadAllText(path)), JsonObject)
        If root Is Nothing Then Throw New InvalidDataException($"{path} does not hold a JSON object.")
        For Each entry In root
            For Each item In entry.Value.AsArray()
                Dim obj = item.AsObject()
                Objects(entry.Key).Add(obj("id").GetValue(Of String)(), CType(obj.DeepClone(), JsonObject))
            Next
        Next
    End Sub

    ''' <summary>
    ''' The objects of a kind, in the order they were created (an empty collection is made on first use).
    ''' </summary>
    Private Function Objects(kind As String) As OrderedDictionary(Of String, JsonObject)
        Dim found As OrderedDictionary(Of String, JsonObject) = Nothing
        If Not _kinds.TryGetValue(kind, found) Then
            found = New OrderedDictionary(Of String, JsonObject)(StringComparer.OrdinalIgnoreCase)
            _kinds(kind) = found
        End If
        Return found
    End Function

    ''' <summary>
    ''' The object of a kind with an id, or Nothing.
    ''' </summary>
    Public Function Find(kind As String, id As String) As JsonObject
        Dim found As JsonObject = Nothing
        If id IsNot Nothing AndAlso Objects(kind).TryGetValue(id, found) Then Return found
        Return Nothing
    End Function

    ''' <summary>
    ''' The objects of a kind whose fields equal every field of the filter (Nothing: all of them).
    ''' </summary>
    Public Function List(kind As String, where As JsonObject) As List(Of JsonObject)
        Dim result As New List(Of JsonObject)
        For Each obj In Objects(kind).Values
            If Matches(obj, where) Then result.Add(obj)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Adds an object; its "kind" and "id" fields are set from the arguments.
    ''' </summary>
    Public Sub Add(kind As String, id As String, obj As JsonObject)
        obj("kind") = kind
        obj("id") = id
        Objects(kind).Add(id, obj)
    End Sub

    ''' <summary>
    ''' Takes an object out of the store.
    ''' </summary>
    Public Sub Remove(kind As String, id As String)
        Objects(kind).Remove(id)
    End Sub

    ''' <summary>
    ''' How many objects each kind holds (kinds with none are left out).
    ''' </summary>
    Public Function Counts() As JsonObject
        Dim result As New JsonObject
        For Each entry In _kinds
            If entry.Value.Count > 0 Then result(entry.Key) = entry.Value.Count
        Next
        Return result
    End Function

    ''' <summary>
    ''' Writes the store to its file (through a temporary file, so a crash leaves the old or the new store).
    ''' </summary>
    Public Sub Save()
        Dim root As New JsonObject
        For Each entry In _kinds
            If entry.Value.Count = 0 Then Continue For
            Dim items As New JsonArray
            For Each obj In entry.Value.Values
                items.Add(obj.DeepClone())
            Next
            root(entry.Key) = items
        Next
        Dim folder = Path.GetDirectoryName(Path.GetFullPath(_path))
        Directory.CreateDirectory(folder)
        Dim temporary = _path & ".tmp"
        File.WriteAllText(temporary, root.ToJsonString(New JsonSerializerOptions With {.WriteIndented = True}))
        File.Move(temporary, _path, True)
    End Sub

    ''' <summary>
    ''' True when every field of the filter equals the object's field of that name.
    ''' </summary>
    Private Shared Function Matches(obj As JsonObject, where As JsonObject) As Boolean
        If where Is Nothing Then Return True
        For Each condition In where
            If Not SameValue(FieldOf(obj, condition.Key), condition.Value) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' An object's field by name, the name compared without regard to case; Nothing when absent.
    ''' </summary>
    Public Shared Function FieldOf(obj As JsonObject, name As String) As JsonNode
        For Each field In obj
            If String.Equals(field.Key, name, StringComparison.OrdinalIgnoreCase) Then Return field.Value
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Two JSON values are the same when their text is (text without regard to case); a missing field equals
    ''' null and "".
    ''' </summary>
    Public Shared Function SameValue(a As JsonNode, b As JsonNode) As Boolean
        Return String.Equals(Text(a), Text(b), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The text of a JSON value: a string's own text, other values as JSON, null and missing as "".
    ''' </summary>
    Public Shared Function Text(value As JsonNode) As String
        If value Is Nothing Then Return String.Empty
        If value.GetValueKind() = JsonValueKind.String Then Return value.GetValue(Of String)()
        Return value.ToJsonString()
    End Function

End Class
