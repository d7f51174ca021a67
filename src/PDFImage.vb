' Holds raw image bytes in memory and turns them into an iTextSharp image through an implicit
' conversion. The constructors copy the bytes in through WriteContent, and ToImage decodes them
' once with System.Drawing and caches the result in mImage. TIFF content is re-encoded with
' ConvertImageStream, which defaults to JPEG, and the stream's own bytes are replaced with the
' result. The decoded image is then saved again into a temporary stream whose bytes iText reads.
' Rewriting the content always disposes and clears the cached image, so the next conversion
' decodes the new bytes.
Imports System.Drawing
Imports System.IO
Imports System.Drawing.Imaging
Imports System.Text

Public Class PDFImage
	Inherits MemoryStream


	''' <summary>
	''' Decoded form of the stream's bytes, filled lazily by ToImage; it must be cleared whenever
	''' the bytes change, because it can still read from this stream.
	''' </summary>
	Private mImage As Image


	Private Sub New()
		MyBase.New()
	End Sub
	''' <summary>
	''' A null or empty array leaves the stream empty; ToImage later rewinds to 0, so the position
	''' left after Write does not matter.
	''' </summary>
	Public Sub New(content() As Byte)
		MyBase.New()
		If content IsNot Nothing AndAlso content.Length > 0 Then
			Me.Write(content, 0, content.Length)
		End If
	End Sub
	Public Sub New(content As Stream)
		MyBase.New()
		WriteContent(content)
	End Sub


	''' <summary>
	''' Replaces the whole content with the source's bytes. A seekable source is copied from its
	''' start whatever its current position, and that position is restored in Finally even if a read
	''' fails. A non-seekable source is copied from wherever it currently is.
	''' </summary>
	Private Sub WriteContent(content As Stream)
		If mImage IsNot Nothing Then
			mImage.Dispose()
			mImage = Nothing
		End If
		' Truncating first keeps old bytes from trailing after shorter new content.
		Me.SetLength(0)
		If content IsNot Nothing Then
			Dim CanSeek = content.CanSeek
			Dim Position As Long = 0
			Try
				If CanSeek Then
					Position = content.Position
					content.Seek(0, SeekOrigin.Begin)
				End If
				Dim NumRead = 0
				Dim Contents(4095) As Byte
				' The last pass reads 0 bytes and writes nothing before the loop ends.
				Do
					NumRead = content.Read(Contents, 0, Contents.Length)
					Me.Write(Contents, 0, NumRead)
				Loop While NumRead > 0
			Finally
				If CanSeek Then
					content.Seek(Position, SeekOrigin.Begin)
				End If
			End Try
		End If
	End Sub
	Private Function ToImage() As iTextSharp.text.Image
		If mImage Is Nothing Then
			Me.Seek(0, SeekOrigin.Begin)
			' Image.FromStream reads from this stream, which is why mImage is disposed before any
			' rewrite of the content.
			mImage = Image.FromStream(Me)
			If mImage.RawFormat.Equals(ImageFormat.Tiff) Then
				mImage.Dispose()
				mImage = Nothing
				' ConvertImageStream rewinds this stream, writes JPEG into ms, and WriteContent
				' copies ms back over this stream's bytes; the image is then decoded again from
				' the new content.
				Using ms As New MemoryStream()
					PDFImage.ConvertImageStream(Me, ms, Nothing)
					WriteContent(ms)
					Me.Seek(0, SeekOrigin.Begin)
					mImage = Image.FromStream(Me)
				End Using
			End If
		End If
		If mImage IsNot Nothing Then
			' MemoryBmp is mapped to Bmp, the same as in ConvertImageStream. The image is saved in
			' that format and iText reads the bytes.
			Using ms As New MemoryStream()
				mImage.Save(ms, If(mImage.RawFormat.Equals(ImageFormat.MemoryBmp), ImageFormat.Bmp, mImage.RawFormat))
				Return iTextSharp.text.Image.GetInstance(ms.ToArray())
			End Using
		End If
		Return Nothing
	End Function

	Public Shared Widening Operator CType(content As PDFImage) As iTextSharp.text.Image
		Return content.ToImage()
	End Operator

	''' <summary>
	''' Re-encodes an image into oOutputFormat, which defaults to JPEG when omitted; MemoryBmp is
	''' treated as BMP on both sides. When the decoded format already matches, the image is saved
	''' with that format directly. Otherwise an encoder is found by matching its FormatID to the
	''' format Guid, and it is saved at quality 100. For example, a PNG input with no format gives a
	''' JPEG output. When no encoder matches, NotSupportedException is thrown, and the decoded image
	''' is disposed in Finally on every path.
	''' </summary>
	Public Shared Sub ConvertImageStream(inStream As Stream, outStream As Stream, Optional oOutputFormat As ImageFormat = Nothing)
		Dim EncoderInfo() As ImageCodecInfo = Nothing
		Dim OutputEncoder As ImageCodecInfo = Nothing
		Dim WorkingImage As Image = Nothing
		Dim OutputFormat As ImageFormat = Nothing
		Try
			'Determine output format
			If oOutputFormat Is Nothing Then
				oOutputFormat = ImageFormat.Jpeg
			ElseIf oOutputFormat.Equals(ImageFormat.MemoryBmp) Then
				oOutputFormat = ImageFormat.Bmp
			End If

			' A seekable input is read from its start, so leftover positions from earlier reads do
			' not matter.
			If inStream.CanSeek Then inStream.Position = 0I

			WorkingImage = Image.FromStream(inStream)
			OutputFormat = If(WorkingImage.RawFormat.Equals(ImageFormat.MemoryBmp), ImageFormat.Bmp, WorkingImage.RawFormat)
            If OutputFormat.Equals(oOutputFormat) Then
                If inStream.CanSeek Then inStream.Position = 0I
                WorkingImage.Save(outStream, OutputFormat)
            Else
                EncoderInfo = ImageCodecInfo.GetImageEncoders()
                For Each ici In EncoderInfo
                    If ici.FormatID.Equals(oOutputFormat.Guid) Then
                        OutputEncoder = ici
                        Exit For
                    End If
                Next

                If OutputEncoder IsNot Nothing Then
                    Using EncoderParams As New EncoderParameters(1)
                        EncoderParams.Param(0) = New EncoderParameter(System.Drawing.Imaging.Encoder.Quality, CLng(100))

                        If inStream.CanSeek Then inStream.Position = 0I

                        WorkingImage.Save(outStream, OutputEncoder, EncoderParams)
                    End Using
                Else
                    Throw New NotSupportedException("Unable to convert image to " & oOutputFormat.ToString() & " format.")
                End If
            End If
        Catch ex As Exception
            Throw
        Finally
            If EncoderInfo IsNot Nothing Then
                EncoderInfo = Nothing
                EncoderInfo = Nothing
            End If
            If OutputFormat IsNot Nothing Then OutputFormat = Nothing
            If WorkingImage IsNot Nothing Then
                WorkingImage.Dispose()
                WorkingImage = Nothing
            End If
        End Try
    End Sub

End Class
