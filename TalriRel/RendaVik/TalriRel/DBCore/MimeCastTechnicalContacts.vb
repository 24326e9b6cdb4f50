Imports System.Data.SqlClient

Namespace RendaVik.TalriRel.DBCore

    ''' <summary>
    ''' A technical contact the provider gives MimeCast for the accounts it creates (HB_tblMimeCastTechnicalContacts);
    ''' the one marked default goes with accounts made for WHMCS orders.
    ''' </summary>
    Public Class MimeCastTechnicalContacts

        Public Property ContactId As Integer
        Public Property ContactName As String = String.Empty
        Public Property ContactEmail As String = String.Empty
        Public Property IsDefault As Boolean

        ''' <summary>
        ''' The contact marked default (the lowest ContactId if several are), or a contact with ContactId 0 when
        ''' none is.
        ''' </summary>
        Public Function GETDefaultMimeCastTechnicalContacts() As MimeCastTechnicalContacts
            Dim contact As New MimeCastTechnicalContacts()
            Using reader As SqlDataReader = General.ExecuteReader(Nothing,
                    "SELECT TOP 1 ContactId, ContactName, ContactEmail, IsDefault FROM HB_tblMimeCastTechnicalContacts WHERE IsDefault = 1 ORDER BY ContactId")
                If reader.Read() Then
                    contact.ContactId = CInt(reader("ContactId"))
                    contact.ContactName = General.ToText(reader("ContactName"))
                    contact.ContactEmail = General.ToText(reader("ContactEmail"))
                    contact.IsDefault = CBool(reader("IsDefault"))
                End If
            End Using
            Return contact
        End Function

    End Class

End Namespace
