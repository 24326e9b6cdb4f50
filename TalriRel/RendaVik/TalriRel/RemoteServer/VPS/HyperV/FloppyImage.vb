Namespace RendaVik.TalriRel.RemoteServer.VPS.HyperV

    ''' <summary>
    ''' A 1.44 MB floppy disk image (.vfd) with a FAT12 file system, the disk a generation 1 virtual machine's
    ''' floppy drive reads: the guest finds its settings script on it (A:\CONFIG.BAT, or CONFIG.SH on a Linux
    ''' guest).
    ''' </summary>
    ''' <remarks>
    ''' Layout of a standard 3.5" high-density disk: 2880 sectors of 512 bytes; the boot sector, two copies of
    ''' the file allocation table (9 sectors each), a root folder of 224 entries (14 sectors), then the data
    ''' area in clusters of one sector, numbered from 2. Each file lies in consecutive clusters.
    ''' </remarks>
    Friend NotInheritable Class FloppyImage

        Private Const SectorSize As Integer = 512
        Private Const TotalSectors As Integer = 2880
        Private Const SectorsPerFAT As Integer = 9
        Private Const RootEntries As Integer = 224
        Private Const FirstFATSector As Integer = 1
        Private Const RootSector As Integer = FirstFATSector + 2 * SectorsPerFAT
        Private Const DataSector As Integer = RootSector + RootEntries * 32 \ SectorSize
        Private Const EndOfChain As Integer = &HFFF

        Private Sub New()
        End Sub

#Region "Image"

        ''' <summary>
        ''' The image, labelled VolumeLabel, holding the given files in its root folder. A name must be a DOS
        ''' 8.3 name (CONFIG.BAT); files that do not fit on the disk throw.
        ''' </summary>
        Friend Shared Function Build(ByVal VolumeLabel As String, ByVal Files As IList(Of KeyValuePair(Of String, Byte()))) As Byte()
            If Files.Count >= RootEntries Then Throw New ArgumentException("A floppy image's root folder holds at most " & (RootEntries - 1) & " files.")
            Dim image(TotalSectors * SectorSize - 1) As Byte
            WriteBootSector(image, VolumeLabel)

            Dim fat(SectorsPerFAT * SectorSize - 1) As Byte
            SetCluster(fat, 0, &HFF0)
            SetCluster(fat, 1, EndOfChain)

            Dim stamp As Date = Date.Now
            Dim entry As Integer = RootSector * SectorSize
            WriteEntry(image, entry, ShortName(VolumeLabel, True), &H8, 0, 0, stamp)
            Dim cluster As Integer = 2
            Dim lastCluster As Integer = TotalSectors - DataSector + 1
            For Each file As KeyValuePair(Of String, Byte()) In Files
                Dim content As Byte() = If(file.Value, New Byte() {})
                Dim clusters As Integer = (content.Length + SectorSize - 1) \ SectorSize
                If cluster + clusters - 1 > lastCluster Then Throw New InvalidOperationException("The files do not fit on a 1.44 MB floppy image.")
                entry += 32
                WriteEntry(image, entry, ShortName(file.Key, False), &H20, If(clusters = 0, 0, cluster), content.Length, stamp)
                Array.Copy(content, 0, image, (DataSector + cluster - 2) * SectorSize, content.Length)
                For i As Integer = 0 To clusters - 1
                    SetCluster(fat, cluster + i, If(i = clusters - 1, EndOfChain, cluster + i + 1))
                Next
                cluster += clusters
            Next

            Array.Copy(fat, 0, image, FirstFATSector * SectorSize, fat.Length)
            Array.Copy(fat, 0, image, (FirstFATSector + SectorsPerFAT) * SectorSize, fat.Length)
            Return image
        End Function

#End Region

#Region "Helpers"

        ''' <summary>
        ''' The boot sector: the BIOS parameter block of a 1.44 MB disk and the boot signature (the disk does
        ''' not boot).
        ''' </summary>
        Private Shared Sub WriteBootSector(ByVal Image As Byte(), ByVal VolumeLabel As String)
            Image(0) = &HEB : Image(1) = &H3C : Image(2) = &H90
            Ascii("TALRIREL", 8).CopyTo(Image, 3)
            PutUInt16(Image, 11, SectorSize)
            Image(13) = 1                               ' sectors per cluster
            PutUInt16(Image, 14, FirstFATSector)        ' reserved sectors
            Image(16) = 2                               ' copies of the FAT
            PutUInt16(Image, 17, RootEntries)
            PutUInt16(Image, 19, TotalSectors)
            Image(21) = &HF0                            ' media: 3.5" removable
            PutUInt16(Image, 22, SectorsPerFAT)
            PutUInt16(Image, 24, 18)                    ' sectors per track
            PutUInt16(Image, 26, 2)                     ' heads
            Image(38) = &H29                            ' extended boot signature
            PutUInt16(Image, 39, CInt(Date.UtcNow.Ticks And &HFFFF))
            PutUInt16(Image, 41, CInt((Date.UtcNow.Ticks >> 16) And &HFFFF))
            ShortName(VolumeLabel, True).CopyTo(Image, 43)
            Ascii("FAT12", 8).CopyTo(Image, 54)
            Image(510) = &H55 : Image(511) = &HAA
        End Sub

        ''' <summary>
        ''' A 32-byte folder entry: name, attributes, time and date written, first cluster and size.
        ''' </summary>
        Private Shared Sub WriteEntry(ByVal Image As Byte(), ByVal Offset As Integer, ByVal Name As Byte(), ByVal Attributes As Byte, ByVal FirstCluster As Integer, ByVal Size As Integer, ByVal Stamp As Date)
            Name.CopyTo(Image, Offset)
            Image(Offset + 11) = Attributes
            PutUInt16(Image, Offset + 22, (Stamp.Hour << 11) Or (Stamp.Minute << 5) Or (Stamp.Second \ 2))
            PutUInt16(Image, Offset + 24, ((Stamp.Year - 1980) << 9) Or (Stamp.Month << 5) Or Stamp.Day)
            PutUInt16(Image, Offset + 26, FirstCluster)
            BitConverter.GetBytes(Size).CopyTo(Image, Offset + 28)
        End Sub

        ''' <summary>
        ''' Sets the 12-bit entry of a cluster in the file allocation table.
        ''' </summary>
        Private Shared Sub SetCluster(ByVal FAT As Byte(), ByVal Cluster As Integer, ByVal Value As Integer)
            Dim offset As Integer = Cluster * 3 \ 2
            If Cluster Mod 2 = 0 Then
                FAT(offset) = CByte(Value And &HFF)
                FAT(offset + 1) = CByte((FAT(offset + 1) And &HF0) Or ((Value >> 8) And &HF))
            Else
                FAT(offset) = CByte((FAT(offset) And &HF) Or ((Value And &HF) << 4))
                FAT(offset + 1) = CByte((Value >> 4) And &HFF)
            End If
        End Sub

        ''' <summary>
        ''' The 11 bytes of a DOS name: 8 for the name and 3 for the extension, upper case, padded with spaces;
        ''' a volume label is 11 characters without a dot. Other names throw.
        ''' </summary>
        Private Shared Function ShortName(ByVal Name As String, ByVal IsLabel As Boolean) As Byte()
            Dim text As String = If(Name, String.Empty).Trim().ToUpperInvariant()
            Dim allowed As Func(Of Char, Boolean) = Function(c) (c >= "A"c AndAlso c <= "Z"c) OrElse (c >= "0"c AndAlso c <= "9"c) OrElse "_-$~!#%&".IndexOf(c) >= 0 OrElse (IsLabel AndAlso c = " "c)
            If IsLabel Then
                If text.Length = 0 OrElse text.Length > 11 OrElse Not text.All(allowed) Then Throw New ArgumentException("""" & Name & """ is not a volume label (up to 11 letters and digits).")
                Return Ascii(text, 11)
            End If
            Dim dot As Integer = text.LastIndexOf("."c)
            Dim baseName As String = If(dot < 0, text, text.Substring(0, dot))
            Dim extension As String = If(dot < 0, String.Empty, text.Substring(dot + 1))
            If baseName.Length = 0 OrElse baseName.Length > 8 OrElse extension.Length > 3 OrElse Not (baseName & extension).All(allowed) Then
                Throw New ArgumentException("""" & Name & """ is not a DOS 8.3 file name.")
            End If
            Return Ascii(baseName, 8).Concat(Ascii(extension, 3)).ToArray()
        End Function

        ''' <summary>
        ''' Text as ASCII bytes, padded with spaces to Length.
        ''' </summary>
        Private Shared Function Ascii(ByVal Text As String, ByVal Length As Integer) As Byte()
            Return Text.ToCharArray().Select(Function(c) CByte(AscW(c))).Concat(Enumerable.Repeat(CByte(32), Length - Text.Length)).ToArray()
        End Function

        Private Shared Sub PutUInt16(ByVal Image As Byte(), ByVal Offset As Integer, ByVal Value As Integer)
            Image(Offset) = CByte(Value And &HFF)
            Image(Offset + 1) = CByte((Value >> 8) And &HFF)
        End Sub

#End Region

    End Class

End Namespace
