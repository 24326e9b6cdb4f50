Imports System.Reflection

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' The Skype for Business policies given to users: those of a subscription, and those of a sold add-on,
    ''' which replace the subscription's for the users assigned to it. Each property holds the name of a
    ''' policy of its kind on the Skype4B server; blank is the server's global policy.
    ''' </summary>
    <Serializable()>
    Public Class Policies

#Region "Properties"

        ''' <summary>
        ''' The client policy (Skype4B client features).
        ''' </summary>
        Public Property ClientPolicy As String = String.Empty

        ''' <summary>
        ''' The conferencing policy (meetings the user may hold).
        ''' </summary>
        Public Property ConferencingPolicy As String = String.Empty

        ''' <summary>
        ''' The external access policy (federation, public IM, remote users).
        ''' </summary>
        Public Property ExternalAccessPolicy As String = String.Empty

        ''' <summary>
        ''' The mobility policy (mobile clients).
        ''' </summary>
        Public Property MobilityPolicy As String = String.Empty

        ''' <summary>
        ''' The voice policy (Enterprise Voice calling features).
        ''' </summary>
        Public Property VoicePolicy As String = String.Empty

        ''' <summary>
        ''' The archiving policy (IM and conference archiving).
        ''' </summary>
        Public Property ArchivingPolicy As String = String.Empty

        ''' <summary>
        ''' The PIN policy (dial-in conferencing PINs).
        ''' </summary>
        Public Property PinPolicy As String = String.Empty

#End Region

#Region "Kinds"

        ''' <summary>
        ''' The policies by kind (the property names), blank ones included, trimmed.
        ''' </summary>
        Friend Function ToDictionary() As Dictionary(Of String, String)
            Dim result As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each member As PropertyInfo In GetType(Policies).GetProperties()
                result(member.Name) = If(CStr(member.GetValue(Me, Nothing)), String.Empty).Trim()
            Next
            Return result
        End Function

        ''' <summary>
        ''' Sets the policy of a kind (a property name); an unknown kind is ignored.
        ''' </summary>
        Friend Sub SetPolicy(ByVal Kind As String, ByVal Name As String)
            Dim member As PropertyInfo = GetType(Policies).GetProperty(Kind, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If member IsNot Nothing Then member.SetValue(Me, If(Name, String.Empty), Nothing)
        End Sub

#End Region

    End Class

End Namespace
