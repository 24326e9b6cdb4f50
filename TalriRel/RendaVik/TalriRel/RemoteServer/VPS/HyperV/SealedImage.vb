Namespace RendaVik.TalriRel.RemoteServer.VPS.HyperV

    ''' <summary>
    ''' A sealed (generalised) guest image VPSs are made from (table HB_tblVPSSealedImages).
    ''' </summary>
    Public Class SealedImage

        ''' <summary>
        ''' How files are copied into the guests made from this image; passed to the host with each copy.
        ''' </summary>
        Public ReadOnly Property CopyFileType As String

        ''' <summary>
        ''' Reads an image. One that does not exist throws an exception whose message contains
        ''' "No record found".
        ''' </summary>
        Public Sub New(ByVal SealedImageId As Object)
            Dim id As Integer = DBCore.General.ToInt(SealedImageId)
            Using reader As SqlClient.SqlDataReader = DBCore.General.ExecuteRequiredReader(Nothing, "sealed image " & id,
                    "SELECT CopyFileType FROM HB_tblVPSSealedImages WHERE SealedImageId = @Id", DBCore.General.Param("@Id", id))
                reader.Read()
                CopyFileType = DBCore.General.ToText(reader("CopyFileType"))
            End Using
        End Sub

    End Class

End Namespace
