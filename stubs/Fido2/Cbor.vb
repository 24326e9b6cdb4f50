' FIDO2 stand-in: this program stands in for the passwordless sign-in service, which can't be had on this machine.

Imports System.IO

''' <summary>
''' Reads the CBOR (RFC 8949) an authenticator writes: unsigned and negative integers, byte and text strings, arrays,
''' maps and the simple values false, true and null. Integers come back as Long, byte strings as Byte(), text as
''' String, arrays as List(Of Object) and maps as Dictionary(Of Object, Object).
''' </summary>
Public Class Cbor

    Private ReadOnly _data As Byte()

    ''' <summary>Where the next item starts.</summary>
    Public Property Position As Integer

    Public Sub New(data As Byte(), Optional start As Integer = 0)
        _data = data
        Position = start
    End Sub

    ''' <summary>The next item.</summary>
    Public Function Read() As Object
        Dim initial = Take(1)(0)
        Dim major = initial >> 5, info = initial And &H1F
        If major = 7 Then
            Select Case info
                Case 20 : Return False
                Case 21 : Return True
                Case 22 : Return Nothing
                Case Else : Throw New InvalidDataException($"unsupported CBOR simple value {info}")
            End Select
        End If
        Dim argument = ReadArgument(info)
        Select Case major
            Case 0 : Return CLng(argument)
            Case 1 : Return -1L - CLng(argument)
            Case 2 : Return Take(CInt(argument))
            Case 3 : Return Text.Encoding.UTF8.GetString(Take(CInt(argument)))
            Case 4
                Dim items As New List(Of Object)
                For i = 1 To CInt(argument)
                    items.Add(Read())
                Next
                Return items
            Case 5
                Dim map As New Dictionary(Of Object, Object)
                For i = 1 To CInt(argument)
                    Dim key = Read()
                    map(key) = Read()
                Next
                Return map
            Case Else
                Throw New InvalidDataException($"unsupported CBOR major type {major}")
        End Select
    End Function

    Private Function ReadArgument(info As Integer) As ULong
        If info < 24 Then Return CULng(info)
        Dim size = ArgumentLength(info)
        Dim value As ULong = 0
        For Each b In Take(size)
            value = (value << 8) Or b
        Next
        Return value
    End Function

    Private Shared Function ArgumentLength(info As Integer) As Integer
        Select Case info
            Case 24 : Return 1
            Case 25 : Return 2
            Case 26 : Return 4
            Case 27 : Return 8
            Case Else : Throw New InvalidDataException("indefinite-length CBOR is not supported")
        End Select
    End Function

    Private Function Take(count As Integer) As Byte()
        If count < 0 OrElse Position + count > _data.Length Then Throw New InvalidDataException("CBOR data ends early")
        Dim bytes = _data.Skip(Position).Take(count).ToArray()
        Position += count
        Return bytes
    End Function

End Class
