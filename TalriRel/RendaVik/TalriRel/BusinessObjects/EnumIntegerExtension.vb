Namespace RendaVik.TalriRel.BusinessObjects

    ''' <summary>
    ''' One member of an enumeration as a name and its integer value, for the API answers that
    ''' list the members a caller may use (e.g. the service types a company may sell).
    ''' </summary>
    <Serializable()>
    Public Class EnumIntegerExtension

        Public Property Name As String = String.Empty

        Public Property Value As Integer

        ''' <summary>
        ''' An empty entry, for the serialisers.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal Name As String, ByVal Value As Integer)
            Me.Name = Name
            Me.Value = Value
        End Sub

    End Class

End Namespace
