''' <summary>
''' Declares an empty class with no members, state or behavior.
''' </summary>
Public Class Voice

End Class
