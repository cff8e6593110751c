Imports System.Runtime.Serialization

''' <summary>
''' Writes MelvaRen.resx with blank placeholders for what MelvaRen's designer reads: ImageList.ImageStream
''' (one 48x48 image per KPKeyStatus value) and the Kill_Cmd1..10 / Note_Cmd1..10 button images.
''' Mono's ResXResourceWriter cannot serialize an ImageListStreamer, so its "MSFt" stream is built here:
''' "MSFt", then (count, byte) run-length pairs of: "IL", version, image count, max, grow, cx, cy,
''' background colour, flags, 4 overlay indices, the image strip BMP and the 1-bpp mask BMP.
''' </summary>
Module MakeMelvaRenResx
    ''' <summary>KPKeyStatus values 0 to 17, one image each.</summary>
    Private Const IMAGE_COUNT As Integer = 18
    Private Const IMAGE_SIZE As Integer = 48
    Private Const STRIP_COLUMNS As Integer = 4

    ''' <summary>Stands in for ImageListStreamer when serializing: same type name, same "Data" member.</summary>
    <Serializable()> Private Class ImageStreamData
        Implements ISerializable
        Private mData As Byte()
        Public Sub New(ByVal Data As Byte())
            mData = Data
        End Sub
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            info.SetType(GetType(System.Windows.Forms.ImageListStreamer))
            info.AddValue("Data", mData)
        End Sub
    End Class

    Sub Main(ByVal Args() As String)
        Dim oWriter As New System.Resources.ResXResourceWriter(Args(0))
        Dim oButton As New System.Drawing.Bitmap(16, 16)
        Dim i As Integer
        For i = 1 To 10
            oWriter.AddResource("Kill_Cmd" & i & ".Image", oButton)
        Next
        For i = 1 To 10
            oWriter.AddResource("Note_Cmd" & i & ".Image", oButton)
        Next
        oWriter.AddResource("ImageList.ImageStream", New ImageStreamData(GetImageStream()))
        oWriter.Close()
    End Sub

    Private Function GetImageStream() As Byte()
        Dim nRows As Integer = (IMAGE_COUNT + STRIP_COLUMNS - 1) \ STRIP_COLUMNS
        Dim oPlain As New MemoryStream
        Dim oHeader As New BinaryWriter(oPlain)
        oHeader.Write(New Byte() {Asc("I"), Asc("L")})
        oHeader.Write(CUShort(&H101))                    'version
        oHeader.Write(CUShort(IMAGE_COUNT))
        oHeader.Write(CUShort(IMAGE_COUNT))              'max
        oHeader.Write(CUShort(STRIP_COLUMNS))            'grow
        oHeader.Write(CUShort(IMAGE_SIZE))
        oHeader.Write(CUShort(IMAGE_SIZE))
        oHeader.Write(&HFFFFFFFFUI)                      'no background colour
        oHeader.Write(CUShort(&H18))                     'flags: 24-bit colour
        For i As Integer = 1 To 4
            oHeader.Write(CShort(-1))                    'no overlays
        Next
        oHeader.Write(GetBlankBmp(STRIP_COLUMNS * IMAGE_SIZE, nRows * IMAGE_SIZE, 24))
        oHeader.Write(GetBlankBmp(STRIP_COLUMNS * IMAGE_SIZE, nRows * IMAGE_SIZE, 1))
        oHeader.Flush()

        ' Run-length pairs (count, byte), as the reader decodes them.
        Dim aPlain As Byte() = oPlain.ToArray()
        Dim oPacked As New MemoryStream
        oPacked.Write(New Byte() {Asc("M"), Asc("S"), Asc("F"), Asc("t")}, 0, 4)
        Dim nPos As Integer = 0
        While nPos < aPlain.Length
            Dim nRun As Integer = 1
            While nPos + nRun < aPlain.Length AndAlso nRun < 255 AndAlso aPlain(nPos + nRun) = aPlain(nPos)
                nRun += 1
            End While
            oPacked.WriteByte(CByte(nRun))
            oPacked.WriteByte(aPlain(nPos))
            nPos += nRun
        End While
        Return oPacked.ToArray()
    End Function

    ''' <summary>A bottom-up BMP of zero bits (black; for the 1-bpp mask, all opaque), its size field as an image list writes it.</summary>
    Private Function GetBlankBmp(ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal nBits As Integer) As Byte()
        Dim nStride As Integer = ((nWidth * nBits + 31) \ 32) * 4
        Dim nPalette As Integer = If(nBits = 1, 8, 0)
        Dim nOffset As Integer = 14 + 40 + nPalette
        Dim oBmp As New MemoryStream
        Dim oOut As New BinaryWriter(oBmp)
        oOut.Write(New Byte() {Asc("B"), Asc("M")})
        oOut.Write(nOffset)                               'file size field: headers only, the reader adds biSizeImage
        oOut.Write(0)
        oOut.Write(nOffset)
        oOut.Write(40)
        oOut.Write(nWidth)
        oOut.Write(nHeight)
        oOut.Write(CShort(1))
        oOut.Write(CShort(nBits))
        oOut.Write(0)                                     'BI_RGB
        oOut.Write(nStride * nHeight)
        oOut.Write(0)
        oOut.Write(0)
        oOut.Write(0)
        oOut.Write(0)
        If nBits = 1 Then
            oOut.Write(0)                                 'black
            oOut.Write(&HFFFFFF)                          'white
        End If
        oOut.Write(New Byte(nStride * nHeight - 1) {})
        oOut.Flush()
        Return oBmp.ToArray()
    End Function
End Module
