Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    Partial Public Class OCS

#Region "Phone groups"

        Private Const PhoneGroupColumns As String =
            "g.PhoneGroupId, g.CompanyId, g.CustomerId, g.GroupName, g.Description, " &
            "(SELECT COUNT(*) FROM HB_tblOCSPhoneNumbers n WHERE n.PhoneGroupId = g.PhoneGroupId) AS NumberCount FROM HB_tblOCSPhoneGroups g "

        ''' <summary>
        ''' A phone group: PhoneGroupId, CompanyId, CustomerId, GroupName, Description and NumberCount (its numbers).
        ''' No row when it does not exist.
        ''' </summary>
        Public Shared Function GetPhoneGroup(ByVal Cmd As SqlCommand, ByVal PhoneGroupId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd, "SELECT " & PhoneGroupColumns & "WHERE g.PhoneGroupId = @PhoneGroupId",
                General.Param("@PhoneGroupId", General.ToInt(PhoneGroupId)))
        End Function

        ''' <summary>
        ''' The phone groups of a company's customers (columns of GetPhoneGroup), or of one customer when
        ''' CustomerId is above 0.
        ''' </summary>
        Public Shared Function GetPhoneGroups(ByVal Cmd As SqlCommand, ByVal CompanyId As Object, ByVal CustomerId As Object) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                "SELECT " & PhoneGroupColumns & "WHERE g.CompanyId = @CompanyId AND (@CustomerId = 0 OR g.CustomerId = @CustomerId) ORDER BY g.PhoneGroupId",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)))
        End Function

        ''' <summary>
        ''' Records a customer's phone group and returns its PhoneGroupId.
        ''' </summary>
        Public Shared Function InsertPhoneGroup(ByVal Cmd As SqlCommand, ByVal CompanyId As Object, ByVal CustomerId As Object, ByVal GroupName As String, ByVal Description As String) As Integer
            Return General.ExecuteInsert(Cmd,
                "INSERT INTO HB_tblOCSPhoneGroups (CompanyId, CustomerId, GroupName, Description, CreatedDate) VALUES (@CompanyId, @CustomerId, @GroupName, @Description, GETDATE())",
                General.Param("@CompanyId", General.ToInt(CompanyId)),
                General.Param("@CustomerId", General.ToInt(CustomerId)),
                General.Param("@GroupName", If(GroupName, String.Empty)),
                General.Param("@Description", If(Description, String.Empty)))
        End Function

        ''' <summary>
        ''' Removes a phone group; its numbers go back to the provider's pool.
        ''' </summary>
        Public Shared Sub DeletePhoneGroup(ByVal Cmd As SqlCommand, ByVal PhoneGroupId As Object)
            Dim id As Integer = General.ToInt(PhoneGroupId)
            General.ExecuteNonQuery(Cmd, "UPDATE HB_tblOCSPhoneNumbers SET PhoneGroupId = 0, LyncUserId = 0 WHERE PhoneGroupId = @PhoneGroupId", General.Param("@PhoneGroupId", id))
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblOCSPhoneGroups WHERE PhoneGroupId = @PhoneGroupId", General.Param("@PhoneGroupId", id))
        End Sub

#End Region

#Region "Phone numbers"

        Private Const PhoneNumberColumns As String =
            "SELECT PhoneNumberId, PhoneNumber, CountryId, Area, NumberType, PhoneGroupId, LyncUserId FROM HB_tblOCSPhoneNumbers "

        ''' <summary>
        ''' A phone number by its text: PhoneNumberId, PhoneNumber, CountryId, Area, NumberType, PhoneGroupId (0: in
        ''' the provider's pool) and LyncUserId (0: no user's line). No row when the number is not known.
        ''' </summary>
        Public Shared Function GetPhoneNumber(ByVal Cmd As SqlCommand, ByVal PhoneNumber As String) As SqlDataReader
            Return General.ExecuteReader(Cmd, PhoneNumberColumns & "WHERE PhoneNumber = @PhoneNumber",
                General.Param("@PhoneNumber", If(PhoneNumber, String.Empty)))
        End Function

        ''' <summary>
        ''' The numbers of a phone group (columns of GetPhoneNumber) by number; with FreeOnly those that are no
        ''' user's line.
        ''' </summary>
        Public Shared Function GetPhoneGroupNumbers(ByVal Cmd As SqlCommand, ByVal PhoneGroupId As Object, ByVal FreeOnly As Boolean) As SqlDataReader
            Return General.ExecuteReader(Cmd,
                PhoneNumberColumns & "WHERE PhoneGroupId = @PhoneGroupId AND (@FreeOnly = 0 OR LyncUserId = 0) ORDER BY PhoneNumber",
                General.Param("@PhoneGroupId", General.ToInt(PhoneGroupId)),
                General.Param("@FreeOnly", If(FreeOnly, 1, 0)))
        End Function

        ''' <summary>
        ''' The numbers of the provider's pool (in no phone group), by number, of a country (0: any), an area and a
        ''' number type (blank: any; any case).
        ''' </summary>
        Public Shared Function GetFreePhoneNumbers(ByVal CountryId As Object, ByVal Area As String, ByVal NumberType As String) As SqlDataReader
            Return General.ExecuteReader(Nothing,
                PhoneNumberColumns & "WHERE PhoneGroupId = 0 AND (@CountryId = 0 OR CountryId = @CountryId) " &
                "AND (@Area = N'' OR LOWER(Area) = LOWER(@Area)) AND (@NumberType = N'' OR LOWER(NumberType) = LOWER(@NumberType)) ORDER BY PhoneNumber",
                General.Param("@CountryId", General.ToInt(CountryId)),
                General.Param("@Area", If(Area, String.Empty).Trim()),
                General.Param("@NumberType", If(NumberType, String.Empty).Trim()))
        End Function

        ''' <summary>
        ''' Adds a number to the provider's pool.
        ''' </summary>
        Public Shared Sub InsertPhoneNumber(ByVal Cmd As SqlCommand, ByVal PhoneNumber As String, ByVal CountryId As Integer, ByVal Area As String, ByVal NumberType As String)
            General.ExecuteNonQuery(Cmd,
                "INSERT INTO HB_tblOCSPhoneNumbers (PhoneNumber, CountryId, Area, NumberType, PhoneGroupId, LyncUserId, CreatedDate) " &
                "VALUES (@PhoneNumber, @CountryId, @Area, @NumberType, 0, 0, GETDATE())",
                General.Param("@PhoneNumber", PhoneNumber),
                General.Param("@CountryId", CountryId),
                General.Param("@Area", If(Area, String.Empty)),
                General.Param("@NumberType", If(NumberType, String.Empty)))
        End Sub

        ''' <summary>
        ''' Removes a number altogether.
        ''' </summary>
        Public Shared Sub DeletePhoneNumber(ByVal Cmd As SqlCommand, ByVal PhoneNumberId As Integer)
            General.ExecuteNonQuery(Cmd, "DELETE FROM HB_tblOCSPhoneNumbers WHERE PhoneNumberId = @PhoneNumberId", General.Param("@PhoneNumberId", PhoneNumberId))
        End Sub

        ''' <summary>
        ''' Gives a number to a phone group (0: back to the provider's pool); it is then no user's line.
        ''' </summary>
        Public Shared Sub SetPhoneNumberGroup(ByVal Cmd As SqlCommand, ByVal PhoneNumberId As Integer, ByVal PhoneGroupId As Integer)
            General.ExecuteNonQuery(Cmd, "UPDATE HB_tblOCSPhoneNumbers SET PhoneGroupId = @PhoneGroupId, LyncUserId = 0 WHERE PhoneNumberId = @PhoneNumberId",
                General.Param("@PhoneGroupId", PhoneGroupId),
                General.Param("@PhoneNumberId", PhoneNumberId))
        End Sub

        ''' <summary>
        ''' Makes a number a user's line, or no one's (LyncUserId 0).
        ''' </summary>
        Public Shared Sub SetPhoneNumberUser(ByVal Cmd As SqlCommand, ByVal PhoneNumberId As Integer, ByVal LyncUserId As Integer)
            General.ExecuteNonQuery(Cmd, "UPDATE HB_tblOCSPhoneNumbers SET LyncUserId = @LyncUserId WHERE PhoneNumberId = @PhoneNumberId",
                General.Param("@LyncUserId", LyncUserId),
                General.Param("@PhoneNumberId", PhoneNumberId))
        End Sub

#End Region

    End Class

End Namespace
