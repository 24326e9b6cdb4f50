Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports RendaVik.TalriRel.DataModels.OCS
Imports General = RendaVik.TalriRel.DBCore.General

Namespace RendaVik.TalriRel.BusinessObjects.Hosting.ServiceMangement

    ''' <summary>
    ''' A company's group of Skype for Business telephone numbers (HB_tblLyncPhoneGroups), taken from
    ''' the provider's pool of numbers (HB_tblLyncPhoneNumbers; a number of no group is available).
    ''' </summary>
    <Serializable()>
    Public Class PhoneGroup

        Public Property PhoneGroupId As Integer
        Public Property CompanyId As Integer
        Public Property GroupName As String = String.Empty

        ''' <summary>
        ''' The numbers of the group.
        ''' </summary>
        Public Property PhoneNumbers As New List(Of OCSPhoneNumber)

        ''' <summary>
        ''' International form: "+" and 8 to 15 digits.
        ''' </summary>
        Private Shared ReadOnly NumberPattern As New Regex("^\+[1-9][0-9]{7,14}$")

        ''' <summary>
        ''' Adds the group to the company with its numbers, which leave the available pool. A group
        ''' without a name throws ArgumentNullException; a number that is not available in the pool
        ''' ArgumentException.
        ''' </summary>
        Public Sub AddPhoneGroup(ByVal Group As PhoneGroup, ByVal CompanyId As Integer)
            If Group Is Nothing OrElse String.IsNullOrWhiteSpace(Group.GroupName) Then Throw New ArgumentNullException(NameOf(GroupName), "The phone group needs a name.")
            Dim numbers As List(Of String) = Normalized(Group.PhoneNumbers)
            General.InTransaction(
                Sub(cmd)
                    Dim groupId As Integer = General.ExecuteInsert(cmd, "INSERT INTO HB_tblLyncPhoneGroups (CompanyId, GroupName) VALUES (@CompanyId, @GroupName)",
                                                               General.Param("@CompanyId", CompanyId), General.Param("@GroupName", Group.GroupName.Trim()))
                    For Each number As String In numbers
                        If General.ExecuteNonQuery(cmd, "UPDATE HB_tblLyncPhoneNumbers SET PhoneGroupId = @GroupId WHERE PhoneNumber = @Number AND PhoneGroupId = 0",
                                                   General.Param("@GroupId", groupId), General.Param("@Number", number)) = 0 Then
                            Throw New ArgumentException(number & " is not an available number of the pool.")
                        End If
                    Next
                    Group.PhoneGroupId = groupId
                    Group.CompanyId = CompanyId
                End Sub)
        End Sub

        ''' <summary>
        ''' Adds numbers to the provider's available pool. An empty list throws ArgumentNullException,
        ''' a number not in international form or already in the pool ArgumentException.
        ''' </summary>
        Public Sub AddPhoneNumbersToAvailablePool(ByVal Numbers As List(Of OCSPhoneNumber))
            Dim list As List(Of String) = Normalized(Numbers)
            General.InTransaction(
                Sub(cmd)
                    For Each number As String In list
                        If General.ExecuteScalar(cmd, "SELECT Id FROM HB_tblLyncPhoneNumbers WHERE PhoneNumber = @Number", General.Param("@Number", number)) IsNot Nothing Then
                            Throw New ArgumentException(number & " is in the pool already.")
                        End If
                        General.ExecuteNonQuery(cmd, "INSERT INTO HB_tblLyncPhoneNumbers (PhoneNumber, PhoneGroupId) VALUES (@Number, 0)", General.Param("@Number", number))
                    Next
                End Sub)
        End Sub

        ''' <summary>
        ''' Removes available numbers from the provider's pool. A number that is not in the pool throws
        ''' ArgumentOutOfRangeException, one that belongs to a phone group ArgumentException.
        ''' </summary>
        Public Sub DeletePhoneNumbersFromAvailablePool(ByVal Numbers As List(Of OCSPhoneNumber))
            Dim list As List(Of String) = Normalized(Numbers)
            General.InTransaction(
                Sub(cmd)
                    For Each number As String In list
                        Dim group As Object = General.ExecuteScalar(cmd, "SELECT PhoneGroupId FROM HB_tblLyncPhoneNumbers WHERE PhoneNumber = @Number", General.Param("@Number", number))
                        If group Is Nothing Then Throw New ArgumentOutOfRangeException(NameOf(Numbers), number & " is not in the pool.")
                        If CInt(group) <> 0 Then Throw New ArgumentException(number & " belongs to a phone group.")
                        General.ExecuteNonQuery(cmd, "DELETE FROM HB_tblLyncPhoneNumbers WHERE PhoneNumber = @Number", General.Param("@Number", number))
                    Next
                End Sub)
        End Sub

        ''' <summary>
        ''' The numbers without spaces, dashes, dots and brackets, each checked for international form.
        ''' </summary>
        Private Shared Function Normalized(ByVal Numbers As List(Of OCSPhoneNumber)) As List(Of String)
            If Numbers Is Nothing OrElse Numbers.Count = 0 Then Throw New ArgumentNullException(NameOf(Numbers), "No phone numbers were given.")
            Dim list As New List(Of String)
            For Each item As OCSPhoneNumber In Numbers
                Dim number As String = Regex.Replace(If(item?.PhoneNumber, String.Empty), "[\s\-\.\(\)]", String.Empty)
                If Not NumberPattern.IsMatch(number) Then Throw New ArgumentException("'" & item?.PhoneNumber & "' is not a number in international form (+ and 8 to 15 digits).")
                If Not list.Contains(number) Then list.Add(number)
            Next
            Return list
        End Function

    End Class

End Namespace
