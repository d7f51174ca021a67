' Keeps a raster page as a BMP image inside its own memory stream, and lets callers draw lines,
' text, filled rectangles and other images on it in logical units of 1/96 inch that are scaled to
' the page resolution. The bitmap and a Graphics for it are built lazily from the stream's bytes.
' Commit flushes and disposes them, writes the bitmap back as BMP, and rereads size and resolution
' from it. So the stream always holds the latest page after Commit, and anything that reads the
' bytes or the pixels should call Commit first. Printing converts the committed page to a 1 bit
' per pixel copy and sends it to the named printer as a single page, rotating the paper
' orientation to match the page's shape.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Runtime.InteropServices

''' <summary>
''' A custom implementation of <see cref="System.IO.MemoryStream" /> that provides an in-memory image used to draw text, lines, rectangles, etc.
''' </summary>
Public Class ImageDocumentStream
    Inherits System.IO.MemoryStream

    ''' <summary>
    ''' Opaque black and opaque white as ARGB values.
    ''' </summary>
    Private Const ARGB_COLOR_BLACK As Integer = &HFF000000
    ''' <summary>
    ''' Used together with ARGB_COLOR_BLACK as the default foreground and background of
    ''' ApplyMonochromeFilter.
    ''' </summary>
    Private Const ARGB_COLOR_WHITE As Integer = &HFFFFFFFF

#Region "Default Settings "

    ''' <summary>
    ''' Logical coordinates use 96 units per inch, so a resolution divided by this gives the pixels
    ''' per logical unit. For example, 300 dpi gives a scale of 3.125.
    ''' </summary>
    Private Const DpiNeutral As Double = 96

    ''' <summary>
    ''' These rendering settings are applied to both the page's own Graphics and the printer
    ''' Graphics in OnPrintPage, so drawing and printing render the same way.
    ''' </summary>
    Private Const DefaultCompositingMode = Drawing2D.CompositingMode.SourceOver
    Private Const DefaultCompositingQuality = Drawing2D.CompositingQuality.HighQuality
    Private Const DefaultInterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
    Private Const DefaultTextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

    ''' <summary>
    ''' Created on first use by PrivateFontCollection and disposed in Close, before the font memory
    ''' it refers to is freed.
    ''' </summary>
    Private m_PrivateFontCollection As PrivateFontCollection

    ''' <summary>
    ''' Font data added to the collection stays allocated until Close.
    ''' </summary>
    Private ReadOnly m_FontMemory As New List(Of IntPtr)

    ''' <summary>
    ''' Lazily creates the collection that receives fonts loaded from embedded resources.
    ''' </summary>
    Private ReadOnly Property PrivateFontCollection As PrivateFontCollection
        Get
            If m_PrivateFontCollection Is Nothing Then
                m_PrivateFontCollection = New PrivateFontCollection()
            End If
            Return m_PrivateFontCollection
        End Get
    End Property

    ''' <summary>
    ''' Caches loaded embedded families by lowercased resource name, so each resource is copied into
    ''' unmanaged memory only once per instance.
    ''' </summary>
    Private m_FontFamilyLookup As Dictionary(Of String, FontFamily)
    Private ReadOnly Property FontFamilyLookup As Dictionary(Of String, FontFamily)
        Get
            If m_FontFamilyLookup Is Nothing Then
                m_FontFamilyLookup = New Dictionary(Of String, FontFamily)
            End If
            Return m_FontFamilyLookup
        End Get
    End Property

#End Region

#Region "Constructors and Members"

    ''' <summary>
    ''' Width and Height are in 1/96 inch units. No bitmap is created here; the first access to
    ''' Image builds a blank one at ScaleWidth by ScaleHeight pixels. For example, 384 by 576 at 300
    ''' dpi gives 1200 by 1800 pixels.
    ''' </summary>
    Public Sub New(ByVal Width As Double, ByVal Height As Double, ByVal HorizontalResolution As Double, ByVal VerticalResolution As Double)
        MyBase.New()

        m_Width = Width
        m_Height = Height
        m_HorizontalResolution = HorizontalResolution
        m_VerticalResolution = VerticalResolution

    End Sub

    ''' <summary>
    ''' Print does nothing and returns False unless this printer name is non-empty.
    ''' </summary>
    Public Sub New(ByVal PrinterName As String, ByVal Width As Double, ByVal Height As Double, ByVal HorizontalResolution As Double, ByVal VerticalResolution As Double)
        Me.New(Width, Height, HorizontalResolution, VerticalResolution)

        m_PrinterName = PrinterName

    End Sub

    ''' <summary>
    ''' Set only by the second constructor; it stays Nothing when the first constructor is used.
    ''' </summary>
    Public ReadOnly Property PrinterName As String
        Get
            Return m_PrinterName
        End Get
    End Property
    Private m_PrinterName As String

    ''' <summary>
    ''' In 1/96 inch units. Reassigned from the bitmap's pixel width by ReadProperties whenever the
    ''' image is loaded or committed.
    ''' </summary>
    Public ReadOnly Property Width As Double
        Get
            Return m_Width
        End Get
    End Property
    Private m_Width As Double

    Public ReadOnly Property Height As Double
        Get
            Return m_Height
        End Get
    End Property
    Private m_Height As Double

    ''' <summary>
    ''' Replaced by the bitmap's resolution, rounded up, each time ReadProperties runs.
    ''' </summary>
    Public ReadOnly Property HorizontalResolution As Double
        Get
            Return m_HorizontalResolution
        End Get
    End Property
    Private m_HorizontalResolution As Double

    Public ReadOnly Property VerticalResolution As Double
        Get
            Return m_VerticalResolution
        End Get
    End Property
    Private m_VerticalResolution As Double

    ''' <summary>
    ''' Pixels per logical unit along X. Every drawing call multiplies its coordinates by this
    ''' value.
    ''' </summary>
    Public ReadOnly Property ScaleX As Double
        Get
            Return (Me.HorizontalResolution / DpiNeutral)
        End Get
    End Property

    Public ReadOnly Property ScaleY As Double
        Get
            Return (Me.VerticalResolution / DpiNeutral)
        End Get
    End Property

    ''' <summary>
    ''' Page width in pixels, rounded to the nearest whole pixel by ConvertToScale.
    ''' </summary>
    Public ReadOnly Property ScaleWidth As Double
        Get
            Return ConvertToScale(Me.Width, Me.ScaleX)
        End Get
    End Property

    Public ReadOnly Property ScaleHeight As Double
        Get
            Return ConvertToScale(Me.Height, Me.ScaleY)
        End Get
    End Property

#End Region

#Region "Image and Graphics"

    ''' <summary>
    ''' Loads the bitmap lazily from the stream's own bytes. An empty stream is first seeded with a
    ''' blank 32bpp ARGB page at the current size and resolution. Bitmap.FromStream needs its stream
    ''' to stay open while the bitmap lives, which holds because the stream is this object.
    ''' </summary>
    Private ReadOnly Property Image As System.Drawing.Bitmap
        Get
            If m_Image Is Nothing Then
                If (Me.Length < 1) Then
                    'Create a blank in-memory image resource.
                    Using blankBitmap As New Bitmap(CInt(Me.ScaleWidth), CInt(Me.ScaleHeight), PixelFormat.Format32bppArgb)
                        ' The resolution is stamped on the blank bitmap so the saved BMP carries
                        ' it, and ReadProperties later restores the same scale from it.
                        blankBitmap.SetResolution(CSng(Me.HorizontalResolution), CSng(Me.VerticalResolution))
                        'Save blank image to the memory stream.
                        Me.CommitImage(blankBitmap)
                    End Using
                End If

                'Retrieve the bitmap from the memory stream and read
                'properties in case it was changed.
                Me.Seek(0, IO.SeekOrigin.Begin)
                ' The position is rewound before this read and again after it, so later stream
                ' users start at offset 0.
                m_Image = DirectCast(System.Drawing.Bitmap.FromStream(Me), Bitmap)
                ' The loaded file may have a different size or resolution than the constructor
                ' values, for example when the caller wrote other image bytes into the stream.
                ' Width, Height and the resolutions are refreshed from the bitmap.
                Me.ReadProperties(Me.m_Image)
                Me.Seek(0, IO.SeekOrigin.Begin)
            End If
            Return m_Image
        End Get
    End Property
    Private m_Image As System.Drawing.Bitmap

    ''' <summary>
    ''' Builds a 1 bpp copy of the page for printing, cached until the next Commit.
    ''' </summary>
    Private ReadOnly Property PrintImage As System.Drawing.Bitmap
        Get
            If (m_PrintImage Is Nothing) Then
                ' The new 1 bpp bitmap is created at the same pixel size and resolution as the
                ' page.
                m_PrintImage = New Bitmap(Me.Image.Width, Me.Image.Height, PixelFormat.Format1bppIndexed)
                m_PrintImage.SetResolution(CSng(Me.HorizontalResolution), CSng(Me.VerticalResolution))
                ' Locking the 32bpp page with the 1bpp format makes GDI+ hand back pixels already
                ' converted to that format. The raw rows can then be copied byte for byte into the
                ' 1 bpp bitmap, which has the same size and format.
                Dim bmData = Me.Image.LockBits(New System.Drawing.Rectangle(0, 0, m_PrintImage.Width, m_PrintImage.Height), ImageLockMode.ReadOnly, m_PrintImage.PixelFormat)
                Dim bmSize As Integer = (bmData.Stride * bmData.Height)
                Dim bmBuffer As Byte() = New Byte(bmSize - 1) {}

                Try
                    Try
                        System.Runtime.InteropServices.Marshal.Copy(bmData.Scan0, bmBuffer, 0, bmSize)
                    Finally
                        ' The source is unlocked in a Finally block, so the page bitmap is
                        ' released even if the copy throws.
                        Me.Image.UnlockBits(bmData)

                    End Try

                    ' The destination is locked in the same format and at the same size as the
                    ' converted source, so the two buffers match in size.
                    Dim bmData2 = m_PrintImage.LockBits(New System.Drawing.Rectangle(0, 0, m_PrintImage.Width, m_PrintImage.Height), ImageLockMode.ReadWrite, m_PrintImage.PixelFormat)
                    Dim bmSize2 As Integer = (bmData2.Stride * bmData2.Height)

                    Try
                        System.Runtime.InteropServices.Marshal.Copy(bmBuffer, 0, bmData2.Scan0, bmSize2)

                    Finally
                        m_PrintImage.UnlockBits(bmData2)

                    End Try

                Finally
                    If (bmBuffer IsNot Nothing) AndAlso (bmBuffer.Length > 0) Then
                        bmBuffer = Nothing
                        bmBuffer = Nothing

                    End If

                End Try

            End If
            Return m_PrintImage
        End Get
    End Property
    Private m_PrintImage As System.Drawing.Bitmap

    ''' <summary>
    ''' Creates the drawing surface on first use over the current Image, with the shared default
    ''' rendering settings. Commit disposes it, and the next draw call creates a fresh one,
    ''' reloading the image if needed.
    ''' </summary>
    Private ReadOnly Property Graphics As Graphics
        Get
            If (m_Graphics Is Nothing) Then
                m_Graphics = System.Drawing.Graphics.FromImage(Me.Image)
                Me.m_Graphics.CompositingMode = DefaultCompositingMode
                Me.m_Graphics.CompositingQuality = DefaultCompositingQuality
                Me.m_Graphics.InterpolationMode = DefaultInterpolationMode
                Me.m_Graphics.TextRenderingHint = DefaultTextRenderingHint

            End If
            Return m_Graphics
        End Get
    End Property
    Private m_Graphics As System.Drawing.Graphics

#End Region

#Region "Fonts "

    ''' <summary>
    ''' Returns the embedded family name when one is set, otherwise the installed family name.
    ''' SetFont and SetEmbeddedFont each clear the other name, so only one of them is in use at a
    ''' time.
    ''' </summary>
    Public ReadOnly Property FontFamily As String
        Get
            If Not Me.m_EmbeddedFontFamily Is Nothing AndAlso Me.m_EmbeddedFontFamily.Length > 0 Then
                Return Me.m_EmbeddedFontFamily

            Else
                Return Me.m_FontFamily

            End If
        End Get
    End Property
    Private m_EmbeddedFontFamily As String
    Private m_FontFamily As String

    Public ReadOnly Property FontSize As Double
        Get
            Return m_FontSize
        End Get
    End Property
    Private m_FontSize As Double

    Public ReadOnly Property FontIsBold As Boolean
        Get
            Return m_FontIsBold
        End Get
    End Property
    Private m_FontIsBold As Boolean

    ''' <summary>
    ''' Selects a font from an embedded resource. The name is matched as a case-insensitive suffix
    ''' of a manifest resource name when text is drawn or measured.
    ''' </summary>
    Public Sub SetEmbeddedFont(ByVal EmbeddedFontFamily As String, ByVal FontSize As Double, Optional ByVal FontIsBold As Boolean = False)
        Me.m_EmbeddedFontFamily = EmbeddedFontFamily
        Me.m_FontFamily = Nothing

        Me.m_FontSize = FontSize
        Me.m_FontIsBold = FontIsBold

    End Sub

    ''' <summary>
    ''' Selects an installed font family by name and clears any embedded font choice.
    ''' </summary>
    Public Sub SetFont(ByVal FontFamily As String, ByVal FontSize As Double, Optional ByVal FontIsBold As Boolean = False)
        Me.m_EmbeddedFontFamily = Nothing
        Me.m_FontFamily = FontFamily

        Me.m_FontSize = FontSize
        Me.m_FontIsBold = FontIsBold

    End Sub

#End Region

#Region "Conversion Methods"

    ''' <summary>
    ''' Turns logical units into whole pixels. For example, 10 units at a scale of 3.125 gives
    ''' 31.25, which rounds to 31. Math.Round rounds halves to the even neighbour, so 2.5 becomes 2.
    ''' </summary>
    Private Function ConvertToScale(ByVal Value As Double, ByVal ScaleFactor As Double) As Double
        Return System.Math.Round(Value * ScaleFactor)

    End Function

    ''' <summary>
    ''' Turns pixels back into logical units. A scale of zero or less gives 0 instead of dividing,
    ''' which happens when a resolution is 0.
    ''' </summary>
    Private Function ConvertFromScale(ByVal Value As Double, ByVal ScaleFactor As Double) As Double
        If (ScaleFactor > 0) Then
            Return (Value / ScaleFactor)
        Else
            Return (0)
        End If
    End Function

    ''' <summary>
    ''' Makes a rectangle that runs from the point to the page's bottom-right corner. For example,
    ''' point (100, 50) on a 384 by 576 page gives width 284 and height 526.
    ''' </summary>
    Private Function ConvertToRectangle(ByVal Value As System.Windows.Point) As System.Windows.Rect
        Dim x = Value.X
        Dim y = Value.Y
        Dim width = (Me.Width - x)
        Dim height = (Me.Height - y)

        Return New System.Windows.Rect(x, y, width, height)

    End Function

    Private Function ConvertToRectangleF(ByVal Value As System.Windows.Point) As System.Drawing.RectangleF
        Return ConvertToRectangleF(ConvertToRectangle(Value))

    End Function

    ''' <summary>
    ''' Scales each edge to pixels on its own. Because each value is rounded separately, x plus
    ''' width in pixels can differ by one from the rounded right edge.
    ''' </summary>
    Private Function ConvertToRectangleF(ByVal Value As System.Windows.Rect) As System.Drawing.RectangleF
        Dim x = ConvertToScale(Value.X, Me.ScaleX)
        Dim y = ConvertToScale(Value.Y, Me.ScaleY)
        Dim width = ConvertToScale(Value.Width, Me.ScaleX)
        Dim height = ConvertToScale(Value.Height, Me.ScaleY)

        Return New System.Drawing.RectangleF(CSng(x), CSng(y), CSng(width), CSng(height))

    End Function


#End Region

#Region "Draw Methods"

    ''' <summary>
    ''' An ARGB value of 0 is fully transparent black. Here it is taken to mean opaque black, so
    ''' passing 0 always draws visibly. Any other value is used exactly as given, including its
    ''' alpha.
    ''' </summary>
    Private Function GetBrush(ByVal Color As Integer) As System.Drawing.Brush
        If (Color = 0) Then
            Return New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(ARGB_COLOR_BLACK))
        Else
            Return New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(Color))
        End If

    End Function

    ''' <summary>
    ''' Finds a font resource by suffix, loads it into the private collection and caches the
    ''' resulting family. It returns Nothing for an empty name or when no assembly has a matching
    ''' resource.
    ''' </summary>
    Private Function GetEmbeddedFontFamily(ByVal FontFamilyResourceName As String) As FontFamily
        If FontFamilyResourceName Is Nothing OrElse FontFamilyResourceName.Length < 1 Then

            Return Nothing

        Else

            FontFamilyResourceName = FontFamilyResourceName.ToLower

            If Me.FontFamilyLookup.ContainsKey(FontFamilyResourceName) Then
                Return Me.FontFamilyLookup(FontFamilyResourceName)

            Else
                Dim Assemblies = New List(Of System.Reflection.Assembly)(System.AppDomain.CurrentDomain.GetAssemblies())
                ' Each insert at index 0 pushes the earlier ones back, so the search order is
                ' executing, entry, calling, then every loaded assembly. An assembly can appear
                ' more than once in this list.
                Assemblies.Insert(0, System.Reflection.Assembly.GetCallingAssembly)
                Assemblies.Insert(0, System.Reflection.Assembly.GetEntryAssembly)
                Assemblies.Insert(0, System.Reflection.Assembly.GetExecutingAssembly)

                Dim SourceAssembly As System.Reflection.Assembly = Nothing
                Dim SourceResourceName As String = Nothing

                For Each Assem In Assemblies
                    ' Dynamic assemblies are skipped before their resource names are read.
                    If Not Assem.IsDynamic Then
                        Dim ManifestResourceNames = Assem.GetManifestResourceNames()
                        For Each ResNam In ManifestResourceNames
                            ' The first resource name whose lowercased form ends with the
                            ' lowercased key wins. For example, a key "arial.ttf" would match
                            ' "MyApp.Fonts.Arial.ttf".
                            If ResNam.ToLower.EndsWith(FontFamilyResourceName) Then
                                SourceAssembly = Assem
                                SourceResourceName = ResNam
                                Exit For
                            End If
                        Next
                        If SourceAssembly IsNot Nothing Then
                            Exit For
                        End If
                    End If
                Next

                If SourceAssembly IsNot Nothing Then
                    Using EmbeddedFontStream = New System.IO.MemoryStream()
                        Using MyFontStream = SourceAssembly.GetManifestResourceStream(SourceResourceName)
                            MyFontStream.CopyTo(EmbeddedFontStream)

                        End Using

                        EmbeddedFontStream.Seek(0, System.IO.SeekOrigin.Begin)
                        Dim bytes = EmbeddedFontStream.ToArray()

                        ' AddMemoryFont reads the font from unmanaged memory, which has to stay
                        ' allocated as long as the collection uses it. The pointer is therefore
                        ' kept in m_FontMemory and freed only in Close.
                        Dim ptr = Marshal.AllocHGlobal(bytes.Length)

                        Try
                            Marshal.Copy(bytes, 0, ptr, bytes.Length)
                            ' The family names are taken before the add, so the newly added family
                            ' can be found as the one whose name was not there before.
                            Dim knownFamilies = Me.PrivateFontCollection.Families.Select(Function(f) f.Name).ToList()
                            Me.PrivateFontCollection.AddMemoryFont(ptr, bytes.Length)
                            Me.m_FontMemory.Add(ptr)

                            Dim addedFamily = Me.PrivateFontCollection.Families.FirstOrDefault(Function(f) Not knownFamilies.Contains(f.Name))
                            If addedFamily Is Nothing Then
                                ' If the new font shares a family name that was already loaded, no
                                ' new name appears, and the last family in the collection is used
                                ' instead.
                                addedFamily = Me.PrivateFontCollection.Families(Me.PrivateFontCollection.Families.Length - 1)
                            End If

                            ' The key was checked as absent above, so Add cannot meet a duplicate
                            ' key here.
                            Me.FontFamilyLookup.Add(FontFamilyResourceName, addedFamily)

                            Return addedFamily

                        Finally
                            ' The pointer is recorded only after AddMemoryFont succeeds. If it
                            ' failed, the memory is not in the list and is freed here; on success
                            ' it is left for Close.
                            If (ptr <> IntPtr.Zero) AndAlso Not Me.m_FontMemory.Contains(ptr) Then
                                Marshal.FreeHGlobal(ptr)

                            End If

                            If (bytes IsNot Nothing) Then
                                bytes = Nothing
                                bytes = Nothing

                            End If

                        End Try

                    End Using
                End If

                Return Nothing

            End If

        End If

    End Function

    ''' <summary>
    ''' Each call returns a new Font, and every caller disposes it with Using. Bold or Regular is
    ''' the only style choice.
    ''' </summary>
    Private Function GetFont() As System.Drawing.Font
        If Me.m_EmbeddedFontFamily IsNot Nothing AndAlso Me.m_EmbeddedFontFamily.Length > 0 Then
            Dim fontFam = Me.GetEmbeddedFontFamily(Me.m_EmbeddedFontFamily)
            Return New System.Drawing.Font(fontFam, CSng(Me.FontSize), If(Me.FontIsBold, System.Drawing.FontStyle.Bold, System.Drawing.FontStyle.Regular))

        Else
            Return New System.Drawing.Font(Me.FontFamily, CSng(Me.FontSize), If(Me.FontIsBold, System.Drawing.FontStyle.Bold, System.Drawing.FontStyle.Regular))

        End If
    End Function

    ''' <summary>
    ''' These overloads filter with opaque black as the foreground and opaque white as the
    ''' background. A Size is turned into a rectangle starting at the origin.
    ''' </summary>
    Public Sub ApplyMonochromeFilter(ByVal layoutArea As System.Windows.Size, ByVal BackgroundThreshold As Double)
        Me.ApplyMonochromeFilter(New System.Windows.Rect(layoutArea), BackgroundThreshold, ARGB_COLOR_BLACK, ARGB_COLOR_WHITE)
    End Sub

    Public Sub ApplyMonochromeFilter(ByVal layoutArea As System.Windows.Rect, ByVal BackgroundThreshold As Double)
        Me.ApplyMonochromeFilter(layoutArea, BackgroundThreshold, ARGB_COLOR_BLACK, ARGB_COLOR_WHITE)
    End Sub

    Public Sub ApplyMonochromeFilter(ByVal layoutArea As System.Windows.Size, ByVal BackgroundThreshold As Double, ByVal ForegroundColor As Int32, ByVal BackgroundColor As Int32)
        Me.ApplyMonochromeFilter(New System.Windows.Rect(layoutArea), BackgroundThreshold, ForegroundColor, BackgroundColor)
    End Sub

    ''' <summary>
    ''' Commit first flushes any pending Graphics drawing into the stream and drops the bitmap.
    ''' LockBits then reloads it through Image, so the filter sees every earlier draw.
    ''' </summary>
    Public Sub ApplyMonochromeFilter(ByVal layoutArea As System.Windows.Rect, ByVal BackgroundThreshold As Double, ByVal ForegroundColor As Int32, ByVal BackgroundColor As Int32)
        Me.Commit()

        ' Each pixel of the locked area becomes either BackgroundColor or ForegroundColor, based
        ' on its average brightness against the threshold.
        Dim bmData = Me.LockBits(layoutArea)

        Try
            ' The threshold is a fraction of full brightness. It is clamped to the range 0 to 1
            ' and then compared against the 0 to 255 channel average.
            Dim BgThreshold As Single = BackgroundThreshold
            If BgThreshold < 0F Then BgThreshold = 0F
            If BgThreshold > 1.0F Then BgThreshold = 1.0F

            Dim bgColor = System.Drawing.Color.FromArgb(BackgroundColor)
            Dim fgColor = System.Drawing.Color.FromArgb(ForegroundColor)

            Dim bmBits(bmData.Stride * bmData.Height - 1) As Byte
            System.Runtime.InteropServices.Marshal.Copy(bmData.Scan0, bmBits, 0, bmBits.Length)

            ' This is for Format32bppArgb only
            For i As Integer = 0 To bmBits.Length - 1 Step 4
                ' In the locked 32bpp ARGB buffer, each pixel is stored as blue, green, red,
                ' alpha, which is why the loop steps by 4.
                Dim b As Single = bmBits(i)
                Dim g As Single = bmBits(i + 1)
                Dim r As Single = bmBits(i + 2)
                ' For example, a pixel with blue 200, green 100 and red 60 averages 120 (already
                ' whole after Math.Ceiling). With a threshold of 0.5 the limit is 127.5, so it
                ' gets the foreground color. Alpha does not affect the decision.
                Dim pixelThreshold As Single = ((b + g + r) / 3.0F)

                pixelThreshold = Math.Ceiling(pixelThreshold)

                If pixelThreshold >= BgThreshold * 255.0F Then
                    bmBits(i) = bgColor.B ' blue
                    bmBits(i + 1) = bgColor.G ' green
                    bmBits(i + 2) = bgColor.R  ' red
                    bmBits(i + 3) = bgColor.A ' alpha 

                Else
                    If b > 0F OrElse g > 0F OrElse r > 0F Then
                        ' ----- anti-aliased pixel or black ---
                        b = b

                    End If

                    ' ---- make the pixel black ---
                    bmBits(i) = fgColor.B 'blue
                    bmBits(i + 1) = fgColor.G 'green
                    bmBits(i + 2) = fgColor.R 'red
                    bmBits(i + 3) = fgColor.A 'alpha 

                End If

            Next i

            ' The changed bytes are written back before unlocking. Otherwise the edits would stay
            ' only in the managed copy.
            System.Runtime.InteropServices.Marshal.Copy(bmBits, 0, bmData.Scan0, bmBits.Length)

        Finally
            Me.UnlockBits(bmData)
            ' The second Commit saves the filtered pixels to the stream and drops the bitmap, so
            ' the next use reloads the filtered page.
            Me.Commit()

        End Try

    End Sub

    ''' <summary>
    ''' The destination is scaled by this page's resolution. The source is scaled by the other
    ''' image's own resolution, rounded up. For example, source x = 10 on a 300 dpi image gives a
    ''' scale of 3.125, and 31.25 rounds to pixel 31.
    ''' </summary>
    Public Sub DrawImage(ByVal Image As ImageDocumentStream, ByVal destRectangle As System.Windows.Rect, ByVal srcRectangle As System.Windows.Rect)
        ' Reading Image on the other stream loads its bitmap from its bytes, so drawing that is
        ' still pending on it without a Commit may be missing.
        Dim bitMap = Image.Image

        Dim dest As RectangleF = Me.ConvertToRectangleF(destRectangle)

        Dim srcScaleX = Math.Ceiling(bitMap.HorizontalResolution) / DpiNeutral
        Dim srcScaleY = Math.Ceiling(bitMap.VerticalResolution) / DpiNeutral

        Dim srcX As Single = Me.ConvertToScale(srcRectangle.X, srcScaleX)
        Dim srcY As Single = Me.ConvertToScale(srcRectangle.Y, srcScaleY)
        Dim srcWidth As Single = Me.ConvertToScale(srcRectangle.Width, srcScaleX)
        Dim srcHeight As Single = Me.ConvertToScale(srcRectangle.Height, srcScaleY)

        Dim src As New RectangleF(srcX, srcY, srcWidth, srcHeight)

        Me.Graphics.DrawImage(bitMap, dest, src, System.Drawing.GraphicsUnit.Pixel)

    End Sub

    ''' <param name="lineThickness">AKA pen width, defaults to 1!</param>
    Public Sub DrawLine(ByVal Color As Integer,
                        ByVal x1 As Double, ByVal y1 As Double,
                        ByVal x2 As Double, ByVal y2 As Double,
                        Optional ByVal lineThickness As Double? = Nothing)

        Dim _x1 As Single = Me.ConvertToScale(x1, Me.ScaleX)
        Dim _y1 As Single = Me.ConvertToScale(y1, Me.ScaleY)
        Dim _x2 As Single = Me.ConvertToScale(x2, Me.ScaleX)
        Dim _y2 As Single = Me.ConvertToScale(y2, Me.ScaleY)
        ' With no thickness given, the pen is exactly one pixel wide at any resolution. A given
        ' thickness is in logical units and is scaled by ScaleX only, even for vertical lines.
        Dim _lineThickness As Single = 1.0F

        If lineThickness.HasValue Then
            _lineThickness = CSng(Me.ConvertToScale(lineThickness.Value, Me.ScaleX))

        End If

        Using brush = Me.GetBrush(Color)
            Using pen = New System.Drawing.Pen(brush, _lineThickness)
                Me.Graphics.DrawLine(pen, _x1, _y1, _x2, _y2)

            End Using
        End Using

    End Sub

    ''' <param name="lineThickness">AKA pen width, defaults to 1!</param>
    Public Sub DrawLine(ByVal Color As Integer,
                        ByVal StartingPoint As System.Windows.Point,
                        ByVal EndingPoint As System.Windows.Point,
                        Optional ByVal lineThickness As Double? = Nothing)

        Me.DrawLine(Color, StartingPoint.X, StartingPoint.Y, EndingPoint.X, EndingPoint.Y, lineThickness)

    End Sub

    ''' <summary>
    ''' These shorter overloads pass a zero width and height to the rectangle-based overload,
    ''' without scaling.
    ''' </summary>
    Public Sub DrawString(ByVal Value As String, ByVal Color As Integer)
        Me.DrawString(Value, Color, 0, 0)

    End Sub

    Public Sub DrawString(ByVal Value As String, ByVal Color As Integer, ByVal x As Double, ByVal y As Double)
        Me.DrawString(Value, Color, x, y, 0, 0)

    End Sub

    ''' <summary>
    ''' Coordinates and the layout box are converted to pixels. The font size is passed to GDI+
    ''' unchanged, in points, so text keeps its physical size at any resolution.
    ''' </summary>
    Public Sub DrawString(ByVal Value As String, ByVal Color As Integer, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)

        Using font = Me.GetFont()
            Using brush = Me.GetBrush(Color)
                Dim _x As Single = Me.ConvertToScale(x, Me.ScaleX)
                Dim _y As Single = Me.ConvertToScale(y, Me.ScaleY)
                Dim _width As Single = Me.ConvertToScale(width, Me.ScaleX)
                Dim _height As Single = Me.ConvertToScale(height, Me.ScaleY)

                Me.Graphics.DrawString(Value, font, brush, New RectangleF(_x, _y, _width, _height))

            End Using
        End Using

    End Sub

    Public Sub DrawString(ByVal Value As String, ByVal Color As Integer, ByVal Location As System.Windows.Point)
        Me.DrawString(Value, Color, Location.X, Location.Y)

    End Sub

    ''' <summary>
    ''' Fills from the point to the page's bottom-right corner.
    ''' </summary>
    Public Sub FillRectangle(ByVal Color As Integer, ByVal Location As System.Windows.Point)
        Me.FillRectangle(Color, ConvertToRectangle(Location))

    End Sub

    Public Sub FillRectangle(ByVal Color As Integer, ByVal Size As System.Windows.Size)
        Me.FillRectangle(Color, New System.Windows.Rect(Size))

    End Sub

    Public Sub FillRectangle(ByVal Color As Integer, ByVal layoutArea As System.Windows.Rect)
        Me.FillRectangle(Color, layoutArea.X, layoutArea.Y, layoutArea.Width, layoutArea.Height)

    End Sub

    ''' <summary>
    ''' The rectangle is converted to page pixels with the same rounding as the other draw calls,
    ''' and the fill goes through the cached Graphics.
    ''' </summary>
    Public Sub FillRectangle(ByVal Color As Integer, ByVal x As Double, ByVal y As Double, ByVal width As Double, ByVal height As Double)

        Using brush = Me.GetBrush(Color)
            Dim _x As Single = Me.ConvertToScale(x, Me.ScaleX)
            Dim _y As Single = Me.ConvertToScale(y, Me.ScaleY)
            Dim _width As Single = Me.ConvertToScale(width, Me.ScaleX)
            Dim _height As Single = Me.ConvertToScale(height, Me.ScaleY)

            Me.Graphics.FillRectangle(brush, _x, _y, _width, _height)

        End Using

    End Sub

    ''' <summary>
    ''' End the LockBits through a call to <see cref="UnlockBits(System.Drawing.Imaging.BitmapData)" />.
    ''' </summary>
    Private Function LockBits(ByVal layoutArea As System.Windows.Rect) As System.Drawing.Imaging.BitmapData

        ' The origin is rounded down and the size rounded up, so the lock covers every pixel the
        ' logical area touches. ConvertToRectangleF already returns whole numbers, so these
        ' usually do not change anything.
        Dim r = Me.ConvertToRectangleF(layoutArea)

        Dim x As Integer = Math.Floor(r.X)
        Dim y As Integer = Math.Floor(r.Y)
        Dim width As Integer = Math.Ceiling(r.Width)
        Dim height As Integer = Math.Ceiling(r.Height)
        Dim rect As New System.Drawing.Rectangle(x, y, width, height)

        ' The lock is always in 32bpp ARGB, whatever format the loaded bitmap has.
        ' ApplyMonochromeFilter depends on this byte layout.
        Return Me.Image.LockBits(rect, ImageLockMode.ReadWrite, PixelFormat.Format32bppArgb)

    End Function

    ''' <summary>
    ''' Must get the BitmapData from LockBits, and the bitmap must not have been replaced in
    ''' between. Commit would replace it.
    ''' </summary>
    Private Sub UnlockBits(ByVal bitmapData As System.Drawing.Imaging.BitmapData)
        Me.Image.UnlockBits(bitmapData)

    End Sub

#End Region

#Region "Measure Methods"

    ''' <summary>
    ''' Measures within the full page width.
    ''' </summary>
    Public Function MeasureString(ByVal Value As String) As System.Windows.Size
        Return Me.MeasureString(Value, New System.Windows.Size(Me.Width, Me.Height))

    End Function

    Public Function MeasureString(ByVal Value As String, ByVal layoutArea As System.Windows.Rect) As System.Windows.Size
        Return Me.MeasureString(Value, New System.Windows.Size(layoutArea.Width, layoutArea.Height))

    End Function

    ''' <summary>
    ''' Only the width limits wrapping; the height of the given size is ignored. The measured pixel
    ''' size is converted back to logical units and rounded up. For example, 100 pixels at scale
    ''' 3.125 is 32 units, and 101 pixels is 32.32, which rounds up to 33.
    ''' </summary>
    Public Function MeasureString(ByVal Value As String, ByVal Size As System.Windows.Size) As System.Windows.Size

        Using Font = Me.GetFont()
            Dim _width = CInt(Me.ConvertToScale(Size.Width, Me.ScaleX))

            Dim measured = Me.Graphics.MeasureString(Value, Font, _width)

            Dim w = Math.Ceiling(Me.ConvertFromScale(measured.Width, Me.ScaleX))
            Dim h = Math.Ceiling(Me.ConvertFromScale(measured.Height, Me.ScaleY))

            Return New System.Windows.Size(w, h)

        End Using

    End Function


#End Region

#Region "Print Methods"

    ''' <summary>
    ''' The resolutions are rounded up first, because the new scale depends on them. Then the pixel
    ''' size is divided by that scale. For example, 1200 pixels at 300 dpi gives a Width of 384.
    ''' </summary>
    Private Sub ReadProperties(ByVal Image As System.Drawing.Bitmap)

        If Image IsNot Nothing Then
            Me.m_HorizontalResolution = Math.Ceiling(Image.HorizontalResolution)
            Me.m_VerticalResolution = Math.Ceiling(Image.VerticalResolution)

            Me.m_Width = Me.ConvertFromScale(Image.Width, Me.ScaleX)
            Me.m_Height = Me.ConvertFromScale(Image.Height, Me.ScaleY)

        End If

    End Sub

    ''' <summary>
    ''' The rectangle's X is used for the left and right margins and its Y for the top and bottom.
    ''' Its width and height are not used.
    ''' </summary>
    Public Overridable Function Print(ByVal layoutArea As System.Windows.Rect) As Boolean
        Return Me.Print(New System.Windows.Thickness(layoutArea.X, layoutArea.Y, layoutArea.X, layoutArea.Y))

    End Function

    ''' <summary>
    ''' Returns True only when a printer name is set and the print job ran without an exception. Any
    ''' exception, including one from Commit, is caught and reported as False.
    ''' </summary>
    Public Overridable Function Print(ByVal Margins As System.Windows.Thickness) As Boolean

        Dim success = False

        If (Not String.IsNullOrEmpty(Me.PrinterName)) Then
            Try
                ' The page is committed first, so the printed copy includes every draw made so
                ' far.
                Me.Commit()

                'Create a new document.
                Using doc As PrintDocument = New PrintDocument()
                    ' StandardPrintController prints without the progress dialog shown by the
                    ' default controller.
                    doc.PrintController = New StandardPrintController()

                    doc.DocumentName = String.Empty
                    doc.PrinterSettings.PrinterName = Me.PrinterName
                    doc.OriginAtMargins = True

                    Dim rotateImage As Boolean

                    ' If the page and the printer's default paper disagree in orientation (one
                    ' wider than tall, the other not), the Landscape setting is flipped. A square
                    ' page counts as portrait.
                    If (Me.Width > Me.Height) AndAlso (doc.DefaultPageSettings.Bounds.Width <= doc.DefaultPageSettings.Bounds.Height) Then
                        rotateImage = True

                    ElseIf (Me.Width <= Me.Height) AndAlso (doc.DefaultPageSettings.Bounds.Width > doc.DefaultPageSettings.Bounds.Height) Then
                        rotateImage = True

                    End If

                    If rotateImage Then
                        doc.DefaultPageSettings.Landscape = Not doc.DefaultPageSettings.Landscape

                    End If

                    'Set the margins for the print document.
                    Dim margin_left = CInt(Math.Ceiling(Me.ConvertToScale(Margins.Left, 100 / 96)))
                    Dim margin_right = CInt(Math.Ceiling(Me.ConvertToScale(Margins.Right, 100 / 96)))
                    Dim margin_top = CInt(Math.Ceiling(Me.ConvertToScale(Margins.Top, 100 / 96)))
                    Dim margin_bottom = CInt(Math.Ceiling(Me.ConvertToScale(Margins.Bottom, 100 / 96)))

                    Dim margin = New System.Drawing.Printing.Margins(margin_left, margin_right, margin_top, margin_bottom)

                    doc.DefaultPageSettings.Margins = margin

                    ' The handlers run during doc.Print(), which returns only after the page has
                    ' been handed to the print queue.
                    AddHandler doc.BeginPrint, New PrintEventHandler(AddressOf Me.OnBeginPrintPage)
                    AddHandler doc.PrintPage, New PrintPageEventHandler(AddressOf Me.OnPrintPage)
                    AddHandler doc.EndPrint, New PrintEventHandler(AddressOf Me.OnEndPrintPage)

                    doc.Print()


                End Using

                success = True

            Catch
                success = False

            End Try

        Else
            success = False

        End If

        Return success

    End Function

    Protected Overridable Sub OnBeginPrintPage(ByVal sender As Object, ByVal e As PrintEventArgs)

        e.Cancel = False

    End Sub

    ''' <summary>
    ''' Draws the 1 bpp copy of the page as a single page. OriginAtMargins puts (0, 0) at the
    ''' top-left margin. Any exception cancels the job.
    ''' </summary>
    Protected Overridable Sub OnPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Try
            'Scale to printer resolution
            Dim w = CSng(ConvertToScale(Me.Width, 100 / 96))
            Dim h = CSng(ConvertToScale(Me.Height, 100 / 96))

            e.Graphics.CompositingMode = DefaultCompositingMode
            e.Graphics.CompositingQuality = DefaultCompositingQuality
            e.Graphics.InterpolationMode = DefaultInterpolationMode
            e.Graphics.TextRenderingHint = DefaultTextRenderingHint

            'Print image
            e.Graphics.DrawImage(Me.PrintImage, 0, 0, w, h)

            ' The whole page is printed in one call, so no more pages are requested.
            e.HasMorePages = False

        Catch
            e.Cancel = True

        End Try

    End Sub

    Protected Overridable Sub OnEndPrintPage(ByVal sender As Object, ByVal e As PrintEventArgs)
        e.Cancel = False

    End Sub

#End Region

#Region "Memory Stream Methods"

    ''' <summary>
    ''' The Graphics is disposed before the bitmap is saved, so all drawing through it is finished
    ''' before the image is written. After this, Image and Graphics are rebuilt on next use, and the
    ''' position is back at 0.
    ''' </summary>
    Public Overridable Sub Commit()
        If (Me.m_Graphics IsNot Nothing) Then
            Me.m_Graphics.Dispose()
            Me.m_Graphics = Nothing
        End If

        If (Me.m_Image IsNot Nothing) Then
            Me.CommitImage(Me.m_Image)
            Me.m_Image.Dispose()
            Me.m_Image = Nothing
        End If

        ' The cached print copy is dropped so the next print rebuilds it from the just-committed
        ' page.
        If (Me.m_PrintImage IsNot Nothing) Then
            Me.m_PrintImage.Dispose()
            Me.m_PrintImage = Nothing
        End If

        Me.Seek(0, IO.SeekOrigin.Begin)

    End Sub

    ''' <summary>
    ''' Save the in-memory image to the memory stream's buffer.
    ''' </summary>
    Private Sub CommitImage(ByVal Image As System.Drawing.Bitmap)
        ' The stream is cleared before saving, so no bytes from a longer earlier image remain
        ' after the new BMP.
        Me.Seek(0, IO.SeekOrigin.Begin)
        Me.SetLength(0)

        If Image IsNot Nothing Then
            ' BMP format stores the pixels without loss. Saving a Nothing image leaves the stream
            ' empty, and the next Image access then creates a new blank page.
            Image.Save(Me, System.Drawing.Imaging.ImageFormat.Bmp)

            'Read changed properties.
            Me.ReadProperties(Image)

        End If

        Me.Seek(0, IO.SeekOrigin.Begin)

    End Sub

    ''' <summary>
    ''' Commits pending drawing before closing, so the final page can still be read from the buffer
    ''' by callers that keep it. The font collection is disposed before its backing memory is freed,
    ''' because freeing the memory first would leave the collection pointing at released memory.
    ''' </summary>
    Public Overrides Sub Close()
        Me.Commit()

        If (m_PrivateFontCollection IsNot Nothing) Then
            m_PrivateFontCollection.Dispose()
            m_PrivateFontCollection = Nothing

        End If

        For Each fontPtr In Me.m_FontMemory
            Marshal.FreeHGlobal(fontPtr)
        Next
        Me.m_FontMemory.Clear()

        MyBase.Close()

    End Sub

    ''' <summary>
    ''' Only passes the call to the base class. The commit and font cleanup are done by Close.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

#End Region

End Class
