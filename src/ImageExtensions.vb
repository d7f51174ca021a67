Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

''' <summary>
''' Image helpers built on GDI+. The byte-array helpers assume the little-endian GDI+ layout,
''' where each 32bpp pixel is stored as blue, green, red, alpha.
''' </summary>
Public Module ImageExtensions

	''' <summary>
	''' Standard luma weights. Red, green and blue sum to 1.0, so white (255,255,255) stays 255.
	''' Pure red 255 becomes 76.
	''' </summary>
	Private Const GrayscaleRedFactor As Single = 0.299
	Private Const GrayscaleBlueFactor As Single = 0.114
	Private Const GrayscaleGreenFactor As Single = 0.587


#Region "Create Graphics"

	' --- GRAPHICS SUPPORGT ---

	' Create a pre-configured Graphics object.
	Public Function CreateGraphics(ByVal image As Image) As Graphics
		' The caller owns the returned Graphics and must dispose it.
		Dim results As Graphics = Graphics.FromImage(image)

		' Coloured shapes won't blend with transparency, top strip colours, etc.
		results.CompositingMode = Drawing2D.CompositingMode.SourceOver

		' Compose to a maximum resolution background before resampling (poor results on many thin lines, etc).
		results.CompositingQuality = Drawing2D.CompositingQuality.HighQuality

		' High bicubic resample (sharper than HighQualityBilinear which is blurrier).
		results.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

		' ClearType requires LCD subpixel rendering, and poor contrast unless drawn on a solid background.
		results.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

		Return results
	End Function

#End Region


#Region "Image to Byte Conversions"

	' Generate a palette of unique colours in a 32bpp aRGB bitmap, including transparency.
	Public Function GetHashPalette(ByVal image As Image) As HashSet(Of Int32)
		Dim results As New HashSet(Of Int32)

		' Extract a palette of unique pixels.
		Dim data() As Byte = GetPixelData(image, PixelFormat.Format32bppArgb)
		Dim upperBound As Int32 = data.Length - 1
		Try
			For i As Int32 = 0 To upperBound Step 4
				' Builds the key as 0xAARRGGBB from the B,G,R,A bytes, the same packing as
				' Color.ToArgb. Any alpha of 128 or more gives a negative key.
				Dim rgb As Int32 = data(i + 3)
				rgb <<= 8
				rgb = rgb Or data(i + 2)
				rgb <<= 8
				rgb = rgb Or data(i + 1)
				rgb <<= 8
				rgb = rgb Or data(i + 0)

				If Not results.Contains(rgb) Then results.Add(rgb)
			Next
		Finally
			If data IsNot Nothing Then
				Erase data
				data = Nothing
			End If
		End Try

		Return results
	End Function

	' Extract an array of byte data from a bitmap.
	Public Function GetPixelData(ByVal image As Bitmap, ByVal pixelFormat As PixelFormat) As Byte()
		Dim bitmapData As Imaging.BitmapData = Nothing
		With image
			' LockBits converts into the requested format in the locked buffer. ReadOnly means
			' nothing is written back to the bitmap.
			bitmapData = .LockBits(New Rectangle(0, 0, .Width, .Height), Imaging.ImageLockMode.ReadOnly, pixelFormat)

			' Stride includes any row padding, so the array holds padding bytes as well as
			' pixels.
			Dim nBytes As Integer = bitmapData.Stride * bitmapData.Height
			Dim results(nBytes - 1) As Byte
			Try
				Marshal.Copy(bitmapData.Scan0, results, 0, nBytes)
			Finally
				' Unlocking in Finally keeps the bitmap usable if the copy throws.
				.UnlockBits(bitmapData)
			End Try

			Return results
		End With
	End Function

	' Extract an array of byte data from an image.
	' NOTE: Will generate garbage if image locks to disk.
	Public Function GetPixelData(ByVal image As Image, ByVal pixelFormat As PixelFormat) As Byte()
		' Copies into a new Bitmap so any Image can be read. The copy is disposed once its
		' bytes are extracted.
		Using gdiBitmap As Drawing.Bitmap = New Bitmap(image)
			Return GetPixelData(gdiBitmap, pixelFormat)
		End Using
	End Function

	' Encodes the image to the specified stream
	Public Sub CopyTo(ByVal image As Bitmap, ByVal stream As System.IO.Stream, ByVal imageFormat As ImageFormat, Optional ByVal imageQuality As Integer = 100)
		' Null arguments leave the stream untouched.
		If image Is Nothing OrElse stream Is Nothing OrElse imageFormat Is Nothing Then Return

		' Always reset stream
		stream.SetLength(0)

		' Try to get an encoder for the desired format
		Dim imageCodec As ImageCodecInfo = ImageCodecInfo.GetImageEncoders().FirstOrDefault(Function(e) e.FormatID = imageFormat.Guid)

		' If a reduced quality was requested...
		If imageCodec IsNot Nothing AndAlso 0 < imageQuality AndAlso imageQuality < 100 Then
			Try
				Dim qualityParameters = New EncoderParameters()
				' The Quality parameter takes an Int64 value, hence CLng.
				qualityParameters.Param(0) = New EncoderParameter(Imaging.Encoder.Quality, CLng(imageQuality))
				image.Save(stream, imageCodec, qualityParameters)
			Catch
				' Revert to a simple save if there was something wrong with the custom params
				image.Save(stream, imageFormat)
			End Try
		Else
			image.Save(stream, imageFormat)
		End If

		' Set the stream position to the beginning of the stream for after the save
		stream.Flush()
		' Rewound so the caller can read the encoded image from the start.
		stream.Position = 0

	End Sub

	' Set the pixel data of the bitmap with the data in the array
	Public Sub SetPixelData(ByVal image As Bitmap, ByVal pixelData As Byte())
		If pixelData Is Nothing OrElse pixelData.Length <= 0 Then Return

		Dim bitmapData As Imaging.BitmapData = Nothing
		With image
			' The data must already be in the bitmap's own pixel format and stride. Its length
			' must not exceed stride times height.
			bitmapData = image.LockBits(New Rectangle(0, 0, .Width, .Height), Imaging.ImageLockMode.WriteOnly, .PixelFormat)
			Try
				Marshal.Copy(pixelData, 0, bitmapData.Scan0, pixelData.Length)
			Finally
				.UnlockBits(bitmapData)
			End Try
		End With
	End Sub

	' Get a copy of the image in the desired pixel format(Used to SetPixelData on images without a format it
	' can set the pixels for e.g. a black border PDF would not set the pixels for)
	Public Function ToPixelFormat(ByVal image As Image, ByVal pixelFormat As Imaging.PixelFormat) As Bitmap
		' Redraws into a new bitmap instead of returning the source, so the result is
		' independent of the input image.
		If pixelFormat = image.PixelFormat Then
			' No work needed. Return a clone of the image.
			With image
				Dim results As Bitmap = New Bitmap(image.Width, image.Height, pixelFormat)
				results.SetResolution(.HorizontalResolution, .VerticalResolution)
				Using graphics As Graphics = CreateGraphics(results)
					graphics.DrawImage(image, 0, 0, .Width, .Height)
				End Using
				Return results
			End With
		Else
			' Convert to the requested pixel format.
			Using bmp As New Bitmap(image)
				' The target is created in the requested format so the buffer locked in that
				' format matches its layout byte for byte.
				Dim results As New Bitmap(image.Width, image.Height, pixelFormat)
				results.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)
				Dim data() As Byte = GetPixelData(bmp, pixelFormat)
				Try
					SetPixelData(results, data)
				Finally
					If data IsNot Nothing AndAlso data.Length > 0 Then
						Erase data
						data = Nothing
					End If
				End Try
				Return results
			End Using
		End If
	End Function

	' Convert a 32bppArgb or 24bppRgb Bitmap to grayscale (in place)
	Public Sub ToGrayscale(ByVal image As Bitmap)
		' Any other pixel format throws NotSupportedException.
		If image.PixelFormat <> PixelFormat.Format32bppArgb AndAlso
			image.PixelFormat <> PixelFormat.Format24bppRgb Then _
				Throw New NotSupportedException()

		' Get a reference to the pixel data
		Dim data() As Byte = GetPixelData(image, image.PixelFormat)

		' Replace the r,g,b, channels with a coefficient based on their ratio
		Dim upperBound As Int32 = data.Length - 1
		Try
			Select Case image.PixelFormat
				Case PixelFormat.Format32bppArgb
					' For (R,G,B) = (200,100,50): 59.8 + 58.7 + 5.7 = 124.2, which rounds to
					' 124 in all three channels. Alpha is kept.
					For i As Int32 = 0 To upperBound Step 4
						data(i) = CByte(data(i + 2) * GrayscaleRedFactor + data(i + 1) * GrayscaleGreenFactor + data(i) * GrayscaleBlueFactor)
						data(i + 1) = data(i)
						data(i + 2) = data(i)
						data(i + 3) = data(i + 3)
					Next

				Case PixelFormat.Format24bppRgb
					' Three bytes per pixel with no alpha channel; each row is padded to its stride.
					Dim stride As Int32 = data.Length \ image.Height
					For row As Int32 = 0 To upperBound Step stride
						For i As Int32 = row To row + image.Width * 3 - 1 Step 3
							data(i) = CByte(data(i + 2) * GrayscaleRedFactor + data(i + 1) * GrayscaleGreenFactor + data(i) * GrayscaleBlueFactor)
							data(i + 1) = data(i)
							data(i + 2) = data(i)
						Next
					Next
			End Select

			' Apply the changes to the pixels
			SetPixelData(image, data)
		Finally
			If data IsNot Nothing AndAlso data.Length > 0 Then
				Erase data
				data = Nothing
			End If
		End Try
	End Sub

#End Region

End Module
