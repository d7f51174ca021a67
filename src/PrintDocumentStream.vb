' Collects the bytes of a printed document in an in-memory stream and keeps the page layout that
' subclasses use to produce those bytes: margins in 1/100 inch, orientation and paper kind. A
' property setter stores a new value only when it differs, and calls OnMarginChanged or
' OnPaperKindChanged only while IsOpen reports an open document, so a subclass can react. Close,
' WriteTo and ToArray each call OnCloseDocument first while IsOpen is True, so a subclass can
' finish writing before the buffer is read or released. GetPageDimensions maps a PaperKind to a
' width and height in 1/100 inch and can scale that size into another GraphicsUnit.
Imports System.Drawing

''' <summary>Base class to create a print document.</summary>
''' <remarks>0.4</remarks>
Public MustInherit Class PrintDocumentStream
    Inherits IO.MemoryStream

    'Fields
    Private mMargin As Windows.Thickness
    ''' <summary>
    ''' Stored only: nothing in this class exchanges page width and height for it, so
    ''' GetPageDimensions returns the same size whatever this holds.
    ''' </summary>
    Private mLandscape As Boolean
    ''' <summary>
    ''' Starts at the enum's zero value, PaperKind.Custom, which GetPageDimensions rejects with
    ''' NotSupportedException, so PaperKind has to be set before page dimensions are requested.
    ''' </summary>
    Private mPaperKind As Global.System.Drawing.Printing.PaperKind

    'Protected Constructor
    Protected Sub New()
        ' Creates an empty, expandable memory buffer; subclasses write the document bytes into it
        ' through the inherited Stream methods.
        MyBase.New()
    End Sub

    'Public Properties
    ''' <summary>Gets or sets the left margin in 1/100 inch.</summary>
    ''' <value>The left margin in 1/100 inch.</value>
    ''' <remarks>0.4</remarks>
    Public Property MarginLeft() As Double
        Get
            Return mMargin.Left
        End Get
        Set(ByVal value As Double)
            ' Only a real change counts, so assigning the same value twice calls OnMarginChanged
            ' at most once; a NaN value never compares equal and therefore always counts as a
            ' change.
            If value <> mMargin.Left Then
                mMargin.Left = value
                ' The hook runs after the field is updated, so an override reads the new margin
                ' through the properties.
                If IsOpen() Then OnMarginChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>Gets or sets the right margin in 1/100 inch.</summary>
    ''' <value>The right margin in 1/100 inch.</value>
    ''' <remarks>0.4</remarks>
    Public Property MarginRight() As Double
        Get
            Return mMargin.Right
        End Get
        Set(ByVal value As Double)
            If value <> mMargin.Right Then
                mMargin.Right = value
                If IsOpen() Then OnMarginChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>Gets or sets the top margin in 1/100 inch.</summary>
    ''' <value>The top margin in 1/100 inch.</value>
    ''' <remarks>0.4</remarks>
    Public Property MarginTop() As Double
        Get
            Return mMargin.Top
        End Get
        Set(ByVal value As Double)
            If value <> mMargin.Top Then
                mMargin.Top = value
                If IsOpen() Then OnMarginChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>Gets or sets the bottom margin in 1/100 inch.</summary>
    ''' <value>The bottom margin in 1/100 inch.</value>
    ''' <remarks>0.4</remarks>
    Public Property MarginBottom() As Double
        Get
            Return mMargin.Bottom
        End Get
        Set(ByVal value As Double)
            If value <> mMargin.Bottom Then
                mMargin.Bottom = value
                If IsOpen() Then OnMarginChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>Gets or sets the margins in 1/100 inch.</summary>
    ''' <value>The margins in 1/100 inch.</value>
    ''' <remarks>0.4</remarks>
    Public Property Margin() As Windows.Thickness
        Get
            ' Thickness is a structure, so this returns a copy; altering a side of the returned
            ' value leaves the stored margins untouched, and changes go through the single-side
            ' properties or an assignment of a whole Thickness.
            Return mMargin
        End Get
        Set(ByVal value As Windows.Thickness)
            ' Compares side by side and copies all four sides before notifying, so a change to
            ' several sides calls OnMarginChanged once rather than once per side. Example: moving
            ' Left from 100 to 50 with the other sides at 100 changes one field and fires a single
            ' notification.
            If value.Left <> mMargin.Left OrElse value.Right <> mMargin.Right OrElse _
                value.Top <> mMargin.Top OrElse value.Bottom <> mMargin.Bottom Then
                mMargin.Left = value.Left
                mMargin.Right = value.Right
                mMargin.Top = value.Top
                mMargin.Bottom = value.Bottom
                ' Reached only after all four sides are stored, so the hook never sees a
                ' half-updated margin.
                If IsOpen() Then OnMarginChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>Gets or sets whether the document is in landscape format.</summary>
    ''' <value>true if the document is in landscape format else false.</value>
    ''' <remarks>0.4</remarks>
    Public Property Landscape() As Boolean
        Get
            Return mLandscape
        End Get
        Set(ByVal value As Boolean)
            ' Orientation changes reuse OnPaperKindChanged because there is no separate hook, so
            ' an override of that hook reads both Landscape and PaperKind.
            If mLandscape <> value Then
                mLandscape = value
                If IsOpen() Then OnPaperKindChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>Gets or sets the kind of paper when the document is printed.</summary>
    ''' <value>One of the System.Drawing.Printing.PaperKind values.</value>
    ''' <remarks>0.4</remarks>
    Public Property PaperKind() As Global.System.Drawing.Printing.PaperKind
        Get
            Return mPaperKind
        End Get
        Set(ByVal value As Global.System.Drawing.Printing.PaperKind)
            ' As with Landscape, an unchanged value calls no hook. The value is not checked
            ' against GetPageDimensions here, so an unlisted kind is accepted and only fails
            ' later, when its dimensions are requested.
            If mPaperKind <> value Then
                mPaperKind = value
                If IsOpen() Then OnPaperKindChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    'Public Methods
    ''' <summary>Determines if there is an open document.</summary>
    ''' <returns>true if there is an open document else false.</returns>
    ''' <remarks>0.4</remarks>
    Public Overridable Function IsOpen() As Boolean
        ' The base class keeps no open or closed state and reports True, so every hook guarded by
        ' IsOpen runs until a subclass overrides this. That includes repeated OnCloseDocument
        ' calls when WriteTo, ToArray and Close are used on the same instance.
        Return True
    End Function

    ''' <summary>Advances to a new page.</summary>
    ''' <returns>true if advance to a new page is successful else false.</returns>
    ''' <remarks>0.4</remarks>
    Public Overridable Function NewPage() As Boolean
        ' Does nothing in the base class and reports success; a subclass that paginates overrides
        ' it.
        Return True
    End Function

    'MemoryStream Overrides
    ''' <summary>Releases the resources used by the MemoryStream.</summary>
    ''' <remarks>0.4</remarks>
    Public Overrides Sub Close()
        ' The close hook runs before the base stream closes, so a subclass can still append
        ' trailing bytes to the buffer.
        If IsOpen() Then OnCloseDocument(EventArgs.Empty)
        MyBase.Close()
    End Sub

    'Protected Methods
    ''' <summary>Occurs when a new document is created.</summary>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    ''' <remarks>0.4</remarks>
    Protected Overridable Sub OnCreateDocument(ByVal e As EventArgs)
    End Sub

    ''' <summary>Occurs when the document is closed.</summary>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    ''' <remarks>0.4</remarks>
    Protected Overridable Sub OnCloseDocument(ByVal e As EventArgs)
    End Sub

    ''' <summary>Occurs when the margins have changed.</summary>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    ''' <remarks>0.4</remarks>
    Protected Overridable Sub OnMarginChanged(ByVal e As EventArgs)
    End Sub

    ''' <summary>Occurs when the paper kind has changed.</summary>
    ''' <param name="e">An EventArgs that contains the event data.</param>
    ''' <remarks>0.4</remarks>
    Protected Overridable Sub OnPaperKindChanged(ByVal e As EventArgs)
    End Sub

    'Stream Overrides
    ''' <summary>Writes a sequence of bytes from a memory stream to a given stream.</summary>
    ''' <param name="stream">The stream to write to.</param>
    ''' <exception cref="System.ArgumentNullException">The stream parameter is a null reference</exception>
    ''' <exception cref="System.ObjectDisposedException">Either the current stream or the destination stream is closed.</exception>
    ''' <remarks>0.4</remarks>
    Public Overrides Sub WriteTo(ByVal stream As IO.Stream)
        ' Finishing the document first makes the copied bytes include whatever OnCloseDocument
        ' appends.
        If IsOpen() Then OnCloseDocument(EventArgs.Empty)
        ' Starts from the first byte whatever the current position is; after the copy, the
        ' position is left at the end of the buffer.
        MyBase.Seek(0L, IO.SeekOrigin.Begin)

        ' 4096-byte chunks bound the temporary memory of the copy independently of the document
        ' size.
        Dim buffer(4095) As Byte
        Dim bytesRead As Integer = 0

        ' Do...Loop While writes before testing, so the final pass writes zero bytes once Read
        ' returns 0, which leaves the destination unchanged. Example: a 10000-byte document is
        ' copied as 4096, 4096, 1808 and then 0 bytes.
        Do
            ' Read advances this stream's position, so each pass continues where the previous one
            ' stopped.
            bytesRead = MyBase.Read(buffer, 0, buffer.Length)
            stream.Write(buffer, 0, bytesRead)
        Loop While bytesRead > 0
    End Sub

    'Protected Functions
    ''' <summary>Returns the height and width by paper kind in 1/100 inch unit.</summary>
    ''' <param name="PaperKind">One of the System.Drawing.Printing.PaperKind values.</param>
    ''' <returns>height and width in 1/100 inch unit.</returns>
    ''' <remarks>0.4</remarks>
    Protected Function GetPageDimensions(ByVal PaperKind As Global.System.Drawing.Printing.PaperKind) As Global.System.Drawing.SizeF
        ' Each result is width then height in 1/100 inch; Letter gives 850 by 1100, that is 8.5 by
        ' 11 inches. A few kinds such as Ledger list the wider side first, and the Landscape
        ' property is not consulted here.
        Select Case PaperKind
            Case Printing.PaperKind.Letter
                Return New Global.System.Drawing.SizeF(850.0F, 1100.0F)
            Case Printing.PaperKind.Legal
                Return New Global.System.Drawing.SizeF(850.0F, 1400.0F)
            Case Printing.PaperKind.A4
                ' Metric sizes are expressed in 1/100 inch, so they are not whole numbers:
                ' 826.77167 times 0.254 gives 210 mm.
                Return New Global.System.Drawing.SizeF(826.77167F, 1169.2914F)
            Case Printing.PaperKind.CSheet
                Return New Global.System.Drawing.SizeF(1700.0F, 2200.0F)
            Case Printing.PaperKind.DSheet
                Return New Global.System.Drawing.SizeF(2200.0F, 3400.0F)
            Case Printing.PaperKind.ESheet
                Return New Global.System.Drawing.SizeF(3400.0F, 4400.0F)
            Case Printing.PaperKind.LetterSmall
                ' Several kinds share a size with another entry, for example LetterSmall with
                ' Letter and A4Small with A4, because only the physical size is returned.
                Return New Global.System.Drawing.SizeF(850.0F, 1100.0F)
            Case Printing.PaperKind.Tabloid
                Return New Global.System.Drawing.SizeF(1100.0F, 1700.0F)
            Case Printing.PaperKind.Ledger
                Return New Global.System.Drawing.SizeF(1700.0F, 1100.0F)
            Case Printing.PaperKind.Statement
                Return New Global.System.Drawing.SizeF(550.0F, 850.0F)
            Case Printing.PaperKind.Executive
                Return New Global.System.Drawing.SizeF(725.0F, 1050.0F)
            Case Printing.PaperKind.A3
                Return New Global.System.Drawing.SizeF(1169.2914F, 1653.5433F)
            Case Printing.PaperKind.A4Small
                Return New Global.System.Drawing.SizeF(826.77167F, 1169.2914F)
            Case Printing.PaperKind.A5
                Return New Global.System.Drawing.SizeF(582.6772F, 826.77167F)
            Case Printing.PaperKind.B4
                Return New Global.System.Drawing.SizeF(984.25195F, 1389.7638F)
            Case Printing.PaperKind.B5
                Return New Global.System.Drawing.SizeF(692.9134F, 984.25195F)
            Case Printing.PaperKind.Folio
                Return New Global.System.Drawing.SizeF(850.0F, 1300.0F)
            Case Printing.PaperKind.Quarto
                Return New Global.System.Drawing.SizeF(846.45667F, 1082.6771F)
            Case Printing.PaperKind.Standard10x14
                Return New Global.System.Drawing.SizeF(1000.0F, 1400.0F)
            Case Printing.PaperKind.Standard11x17
                Return New Global.System.Drawing.SizeF(1100.0F, 1700.0F)
            Case Printing.PaperKind.Note
                Return New Global.System.Drawing.SizeF(850.0F, 1100.0F)
            Case Printing.PaperKind.Number9Envelope
                Return New Global.System.Drawing.SizeF(387.5F, 887.5F)
            Case Printing.PaperKind.Number10Envelope
                Return New Global.System.Drawing.SizeF(412.5F, 950.0F)
            Case Printing.PaperKind.Number11Envelope
                Return New Global.System.Drawing.SizeF(450.0F, 1037.5F)
            Case Printing.PaperKind.Number12Envelope
                Return New Global.System.Drawing.SizeF(475.0F, 1100.0F)
            Case Printing.PaperKind.Number14Envelope
                Return New Global.System.Drawing.SizeF(500.0F, 1150.0F)
            Case Printing.PaperKind.DLEnvelope
                Return New Global.System.Drawing.SizeF(433.07086F, 866.1417F)
            Case Printing.PaperKind.C5Envelope
                Return New Global.System.Drawing.SizeF(637.7953F, 901.5748F)
            Case Printing.PaperKind.C3Envelope
                Return New Global.System.Drawing.SizeF(1275.5906F, 1803.1497F)
            Case Printing.PaperKind.C4Envelope
                Return New Global.System.Drawing.SizeF(901.5748F, 1275.5906F)
            Case Printing.PaperKind.C6Envelope
                Return New Global.System.Drawing.SizeF(448.8189F, 637.7953F)
            Case Printing.PaperKind.C65Envelope
                Return New Global.System.Drawing.SizeF(448.8189F, 901.5748F)
            Case Printing.PaperKind.B4Envelope
                Return New Global.System.Drawing.SizeF(984.25195F, 1389.7638F)
            Case Printing.PaperKind.B5Envelope
                Return New Global.System.Drawing.SizeF(692.9134F, 984.25195F)
            Case Printing.PaperKind.B6Envelope
                Return New Global.System.Drawing.SizeF(692.9134F, 492.12598F)
            Case Printing.PaperKind.ItalyEnvelope
                Return New Global.System.Drawing.SizeF(433.07086F, 905.51184F)
            Case Printing.PaperKind.MonarchEnvelope
                Return New Global.System.Drawing.SizeF(387.5F, 750.0F)
            Case Printing.PaperKind.PersonalEnvelope
                Return New Global.System.Drawing.SizeF(362.5F, 650.0F)
            Case Printing.PaperKind.USStandardFanfold
                Return New Global.System.Drawing.SizeF(1487.5F, 1100.0F)
            Case Printing.PaperKind.GermanStandardFanfold
                Return New Global.System.Drawing.SizeF(850.0F, 1200.0F)
            Case Printing.PaperKind.GermanLegalFanfold
                Return New Global.System.Drawing.SizeF(850.0F, 1300.0F)
            Case Printing.PaperKind.IsoB4
                Return New Global.System.Drawing.SizeF(984.25195F, 1389.7638F)
            Case Printing.PaperKind.JapanesePostcard
                Return New Global.System.Drawing.SizeF(393.70078F, 582.6772F)
            Case Printing.PaperKind.Standard9x11
                Return New Global.System.Drawing.SizeF(900.0F, 1100.0F)
            Case Printing.PaperKind.Standard10x11
                Return New Global.System.Drawing.SizeF(1000.0F, 1100.0F)
            Case Printing.PaperKind.Standard15x11
                Return New Global.System.Drawing.SizeF(1500.0F, 1100.0F)
            Case Printing.PaperKind.InviteEnvelope
                Return New Global.System.Drawing.SizeF(866.1417F, 866.1417F)
            Case Printing.PaperKind.LetterExtra
                Return New Global.System.Drawing.SizeF(927.5F, 1200.0F)
            Case Printing.PaperKind.LegalExtra
                Return New Global.System.Drawing.SizeF(927.5F, 1500.0F)
            Case Printing.PaperKind.TabloidExtra
                Return New Global.System.Drawing.SizeF(1169.0F, 1800.0F)
            Case Printing.PaperKind.A4Extra
                Return New Global.System.Drawing.SizeF(929.13385F, 1267.7166F)
            Case Printing.PaperKind.LetterTransverse
                Return New Global.System.Drawing.SizeF(827.5F, 1100.0F)
            Case Printing.PaperKind.A4Transverse
                Return New Global.System.Drawing.SizeF(826.77167F, 1169.2914F)
            Case Printing.PaperKind.LetterExtraTransverse
                Return New Global.System.Drawing.SizeF(927.5F, 1200.0F)
            Case Printing.PaperKind.APlus
                Return New Global.System.Drawing.SizeF(893.7008F, 1401.5748F)
            Case Printing.PaperKind.BPlus
                Return New Global.System.Drawing.SizeF(1200.7874F, 1917.3229F)
            Case Printing.PaperKind.LetterPlus
                Return New Global.System.Drawing.SizeF(850.0F, 1269.0F)
            Case Printing.PaperKind.A4Plus
                Return New Global.System.Drawing.SizeF(826.77167F, 1299.2126F)
            Case Printing.PaperKind.A5Transverse
                Return New Global.System.Drawing.SizeF(582.6772F, 826.77167F)
            Case Printing.PaperKind.B5Transverse
                Return New Global.System.Drawing.SizeF(716.53546F, 1011.81104F)
            Case Printing.PaperKind.A3Extra
                Return New Global.System.Drawing.SizeF(1267.7166F, 1751.9685F)
            Case Printing.PaperKind.A5Extra
                Return New Global.System.Drawing.SizeF(685.03937F, 925.19684F)
            Case Printing.PaperKind.B5Extra
                Return New Global.System.Drawing.SizeF(791.33856F, 1086.6141F)
            Case Printing.PaperKind.A2
                Return New Global.System.Drawing.SizeF(1653.5433F, 2338.5828F)
            Case Printing.PaperKind.A3Transverse
                Return New Global.System.Drawing.SizeF(1169.2914F, 1653.5433F)
            Case Printing.PaperKind.A3ExtraTransverse
                Return New Global.System.Drawing.SizeF(1267.7166F, 1751.9685F)
            Case Printing.PaperKind.JapaneseDoublePostcard
                Return New Global.System.Drawing.SizeF(787.40155F, 582.6772F)
            Case Printing.PaperKind.A6
                Return New Global.System.Drawing.SizeF(413.38583F, 582.6772F)
            Case Printing.PaperKind.JapaneseEnvelopeKakuNumber2
                Return New Global.System.Drawing.SizeF(944.8819F, 1307.0867F)
            Case Printing.PaperKind.JapaneseEnvelopeKakuNumber3
                Return New Global.System.Drawing.SizeF(850.3937F, 1090.5511F)
            Case Printing.PaperKind.JapaneseEnvelopeChouNumber3
                Return New Global.System.Drawing.SizeF(472.44095F, 925.19684F)
            Case Printing.PaperKind.JapaneseEnvelopeChouNumber4
                Return New Global.System.Drawing.SizeF(354.33072F, 807.0866F)
            Case Printing.PaperKind.LetterRotated
                ' Rotated kinds repeat the size of their base kind with width and height
                ' exchanged; A4Rotated gives 1169.2914 by 826.77167.
                Return New Global.System.Drawing.SizeF(1100.0F, 850.0F)
            Case Printing.PaperKind.A3Rotated
                Return New Global.System.Drawing.SizeF(1653.5433F, 1169.2914F)
            Case Printing.PaperKind.A4Rotated
                Return New Global.System.Drawing.SizeF(1169.2914F, 826.77167F)
            Case Printing.PaperKind.A5Rotated
                Return New Global.System.Drawing.SizeF(826.77167F, 582.6772F)
            Case Printing.PaperKind.B4JisRotated
                Return New Global.System.Drawing.SizeF(1433.0709F, 1011.81104F)
            Case Printing.PaperKind.B5JisRotated
                Return New Global.System.Drawing.SizeF(1011.81104F, 716.53546F)
            Case Printing.PaperKind.JapanesePostcardRotated
                Return New Global.System.Drawing.SizeF(582.6772F, 393.70078F)
            Case Printing.PaperKind.JapaneseDoublePostcardRotated
                Return New Global.System.Drawing.SizeF(582.6772F, 787.40155F)
            Case Printing.PaperKind.A6Rotated
                Return New Global.System.Drawing.SizeF(582.6772F, 413.38583F)
            Case Printing.PaperKind.JapaneseEnvelopeKakuNumber2Rotated
                Return New Global.System.Drawing.SizeF(1307.0867F, 944.8819F)
            Case Printing.PaperKind.JapaneseEnvelopeKakuNumber3Rotated
                Return New Global.System.Drawing.SizeF(1090.5511F, 850.3937F)
            Case Printing.PaperKind.JapaneseEnvelopeChouNumber3Rotated
                Return New Global.System.Drawing.SizeF(925.19684F, 472.44095F)
            Case Printing.PaperKind.JapaneseEnvelopeChouNumber4Rotated
                Return New Global.System.Drawing.SizeF(807.0866F, 354.33072F)
            Case Printing.PaperKind.B6Jis
                Return New Global.System.Drawing.SizeF(503.937F, 716.53546F)
            Case Printing.PaperKind.B6JisRotated
                Return New Global.System.Drawing.SizeF(716.53546F, 503.937F)
            Case Printing.PaperKind.Standard12x11
                Return New Global.System.Drawing.SizeF(1200.0F, 1100.0F)
            Case Printing.PaperKind.JapaneseEnvelopeYouNumber4
                Return New Global.System.Drawing.SizeF(413.38583F, 925.19684F)
            Case Printing.PaperKind.JapaneseEnvelopeYouNumber4Rotated
                Return New Global.System.Drawing.SizeF(925.19684F, 413.38583F)
            Case Printing.PaperKind.Prc16K
                Return New Global.System.Drawing.SizeF(574.80316F, 846.45667F)
            Case Printing.PaperKind.Prc32K
                Return New Global.System.Drawing.SizeF(381.88977F, 594.48816F)
            Case Printing.PaperKind.Prc32KBig
                Return New Global.System.Drawing.SizeF(381.88977F, 594.48816F)
            Case Printing.PaperKind.PrcEnvelopeNumber1
                Return New Global.System.Drawing.SizeF(401.5748F, 649.6063F)
            Case Printing.PaperKind.PrcEnvelopeNumber2
                Return New Global.System.Drawing.SizeF(401.5748F, 692.9134F)
            Case Printing.PaperKind.PrcEnvelopeNumber3
                Return New Global.System.Drawing.SizeF(492.12598F, 692.9134F)
            Case Printing.PaperKind.PrcEnvelopeNumber4
                Return New Global.System.Drawing.SizeF(433.07086F, 818.89764F)
            Case Printing.PaperKind.PrcEnvelopeNumber5
                Return New Global.System.Drawing.SizeF(433.07086F, 866.1417F)
            Case Printing.PaperKind.PrcEnvelopeNumber6
                Return New Global.System.Drawing.SizeF(472.44095F, 905.51184F)
            Case Printing.PaperKind.PrcEnvelopeNumber7
                Return New Global.System.Drawing.SizeF(629.92126F, 905.51184F)
            Case Printing.PaperKind.PrcEnvelopeNumber8
                Return New Global.System.Drawing.SizeF(472.44095F, 1216.5354F)
            Case Printing.PaperKind.PrcEnvelopeNumber9
                Return New Global.System.Drawing.SizeF(901.5748F, 1275.5906F)
            Case Printing.PaperKind.PrcEnvelopeNumber10
                Return New Global.System.Drawing.SizeF(1275.5906F, 1803.1497F)
            Case Printing.PaperKind.Prc16KRotated
                Return New Global.System.Drawing.SizeF(846.45667F, 574.80316F)
            Case Printing.PaperKind.Prc32KRotated
                Return New Global.System.Drawing.SizeF(594.48816F, 381.88977F)
            Case Printing.PaperKind.Prc32KBigRotated
                Return New Global.System.Drawing.SizeF(594.48816F, 381.88977F)
            Case Printing.PaperKind.PrcEnvelopeNumber1Rotated
                Return New Global.System.Drawing.SizeF(649.6063F, 401.5748F)
            Case Printing.PaperKind.PrcEnvelopeNumber2Rotated
                Return New Global.System.Drawing.SizeF(692.9134F, 401.5748F)
            Case Printing.PaperKind.PrcEnvelopeNumber3Rotated
                Return New Global.System.Drawing.SizeF(692.9134F, 492.12598F)
            Case Printing.PaperKind.PrcEnvelopeNumber4Rotated
                Return New Global.System.Drawing.SizeF(818.89764F, 433.07086F)
            Case Printing.PaperKind.PrcEnvelopeNumber5Rotated
                Return New Global.System.Drawing.SizeF(866.1417F, 433.07086F)
            Case Printing.PaperKind.PrcEnvelopeNumber6Rotated
                Return New Global.System.Drawing.SizeF(905.51184F, 472.44095F)
            Case Printing.PaperKind.PrcEnvelopeNumber7Rotated
                Return New Global.System.Drawing.SizeF(905.51184F, 629.92126F)
            Case Printing.PaperKind.PrcEnvelopeNumber8Rotated
                Return New Global.System.Drawing.SizeF(1216.5354F, 472.44095F)
            Case Printing.PaperKind.PrcEnvelopeNumber9Rotated
                Return New Global.System.Drawing.SizeF(1275.5906F, 901.5748F)
            Case Printing.PaperKind.PrcEnvelopeNumber10Rotated
                Return New Global.System.Drawing.SizeF(1803.1497F, 1275.5906F)
            ' Any kind not listed ends here, including Custom and values outside the enum, so
            ' callers must expect NotSupportedException for such paper.
            Case Else
                Throw New NotSupportedException
        End Select
    End Function

    ''' <summary>
    ''' Converts the 1/100-inch size from the single-argument overload into the requested
    ''' GraphicsUnit by scaling both sides by the same factor.
    ''' </summary>
    Protected Function GetPageDimensions(ByVal PaperKind As Global.System.Drawing.Printing.PaperKind, ByVal Unit As Global.System.Drawing.GraphicsUnit) As Global.System.Drawing.SizeF
        ' A NotSupportedException from the lookup propagates before any unit is examined.
        Dim pageSize As Global.System.Drawing.SizeF = GetPageDimensions(PaperKind)
        Select Case Unit
            ' Document units are 1/300 inch, so 1/100-inch values triple: Letter becomes 2550 by
            ' 3300.
            Case GraphicsUnit.Document
                pageSize.Width = pageSize.Width * 3
                pageSize.Height = pageSize.Height * 3
            ' Dividing by 100 yields whole inches: Letter becomes 8.5 by 11.
            Case GraphicsUnit.Inch
                pageSize.Width = pageSize.Width / 100
                pageSize.Height = pageSize.Height / 100
            ' One hundredth of an inch is 0.254 mm: Letter becomes 215.9 by 279.4.
            Case GraphicsUnit.Millimeter
                pageSize.Width = pageSize.Width * 0.254F
                pageSize.Height = pageSize.Height * 0.254F
            ' A point is 1/72 inch, so each 1/100 inch is 0.72 point: Letter becomes 612 by 792.
            Case GraphicsUnit.Point
                pageSize.Width = pageSize.Width * 0.72F
                pageSize.Height = pageSize.Height * 0.72F
            ' Pixels are taken at a fixed 96 per inch rather than at any device resolution, so
            ' Letter becomes 816 by 1056.
            Case GraphicsUnit.Pixel
                pageSize.Width = pageSize.Width * 0.96F
                pageSize.Height = pageSize.Height * 0.96F
            ' World units have no fixed physical size, so no conversion is attempted.
            Case GraphicsUnit.World
                Throw New NotSupportedException
        End Select
        ' Display and any other unit not listed fall through, so the size is returned unchanged in
        ' 1/100 inch.
        Return pageSize
    End Function

    ''' <summary>
    ''' Like WriteTo, finishes the document first so the array holds the complete output; the base
    ''' call copies the whole buffer whatever the current position is, and leaves that position
    ''' unchanged.
    ''' </summary>
    Public Overrides Function ToArray() As Byte()
        If IsOpen() Then OnCloseDocument(EventArgs.Empty)
        Return MyBase.ToArray()
    End Function
End Class
