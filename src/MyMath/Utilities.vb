' Shared helpers for a Windows Forms program: random numbers, file streams whose failures come
' back as message strings, modal message boxes that honor right-to-left cultures, a metafile
' loaded from embedded resources, timed pauses, text measurement, color adjustment, and GDI+
' drawing of borders and backgrounds. Every text measuring method uses one Graphics created from a
' hidden TextBox, so each resets some of that object's rendering settings before it measures. The
' two pause methods share one timer field and a flag that the timer's Elapsed handler sets. Most
' drawing methods multiply model coordinates by zoom and subtract a scroll offset. The rounded
' variants pick a corner radius from height bands.
Imports System.IO

Namespace MyMath
Partial Module Utilities
    ''' <summary>
    ''' Shared by Pause and PauseForEvents. Each call replaces it with a fresh timer and disposes
    ''' that timer before returning, so the field holds only the timer of the most recently started
    ''' pause.
    ''' </summary>
    Private m_objTimer As System.Timers.Timer
    ''' <summary>
    ''' Set to False when a pause starts and to True by OnTimedEvent; the pause loops poll it to
    ''' know when to stop.
    ''' </summary>
    Private m_blnTimeElapsed As Boolean
    ''' <summary>
    ''' Never shown on screen. It exists only so that the measuring Graphics below can be created
    ''' from its handle when the module initializes.
    ''' </summary>
    Private m_myTextBox As New TextBox
    ''' <summary>
    ''' Shared by every string measuring method. Each method changes its rendering properties, so a
    ''' method that measures sets the ones it relies on instead of trusting what the previous caller
    ''' left.
    ''' </summary>
    Private m_myGraphics As Graphics = m_myTextBox.CreateGraphics

    ''' <summary>
    ''' Returns a value from 0 up to maxValue - 1, taken from the module's shared m_myRandom. A
    ''' maxValue of 0 gives 0, and a negative maxValue throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetNewRandom(ByVal maxValue As Integer) As Integer
        Return m_myRandom.Next(maxValue)
    End Function
    ''' <summary>
    ''' The lower bound is inclusive and the upper bound exclusive, so GetNewRandom(1, 7) gives 1
    ''' through 6. Equal bounds return minValue, and a minValue greater than maxValue throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetNewRandom(ByVal minValue As Integer, ByVal maxValue As Integer) As Integer
        Return m_myRandom.Next(minValue, maxValue)
    End Function
    ''' <summary>
    ''' Contract shared by the three stream helpers: an empty string means success, and fs then
    ''' holds the new open stream, which the caller must close. Otherwise the exception message is
    ''' returned and fs is left as it was passed in. File.Create truncates an existing file to zero
    ''' length.
    ''' </summary>
    Public Function CreateFileStreamWrite(ByRef fs As FileStream, ByVal filePath As String) As String
        ' VB runs the first Catch whose type matches, so each derived exception must stay above
        ' its base type. FileNotFound, DirectoryNotFound and PathTooLong sit above IOException,
        ' and ArgumentNullException sits above ArgumentException. Moved below their base, they
        ' would never be reached.
        Try
            fs = File.Create(filePath)
        Catch ex As ArgumentNullException
            Return ex.Message
        Catch ex As ArgumentException
            Return ex.Message
        Catch ex As UnauthorizedAccessException 'There is one FAT32 case in which FileMode.Create will throw a UnauthorizedAccessException
            Return ex.Message
        Catch ex As NotSupportedException 'Get this for usb drive that isn't ready (ie, needs to be formatted)
            Return ex.Message
        Catch ex As DirectoryNotFoundException
            Return ex.Message
        Catch ex As PathTooLongException
            Return ex.Message
        Catch ex As FileNotFoundException
            Return ex.Message
        Catch ex As IOException
            Return ex.Message 'Get the IO exception if another process, such as BugBear, has the file
        End Try
        ' Reached only when File.Create returned without throwing.
        Return String.Empty
    End Function
    ''' <summary>
    ''' Opens an existing file for reading and writing with FileShare.None, so no other handle, in
    ''' this process or another, can open the file while fs stays open. A missing file is not
    ''' created; its FileNotFoundException message is returned instead.
    ''' </summary>
    Public Function OpenFileStreamReadWrite(ByRef fs As FileStream, ByVal filePath As String) As String
        Try
            fs = File.Open(filePath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        Catch ex As ArgumentNullException
            Return ex.Message
        Catch ex As ArgumentOutOfRangeException
            Return ex.Message
        Catch ex As ArgumentException
            Return ex.Message
        Catch ex As UnauthorizedAccessException
            Return ex.Message
        Catch ex As NotSupportedException
            Return ex.Message
        Catch ex As DirectoryNotFoundException
            Return ex.Message
        Catch ex As PathTooLongException
            Return ex.Message
        Catch ex As FileNotFoundException
            Return ex.Message
        Catch ex As IOException
            Return ex.Message
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Same contract as OpenFileStreamReadWrite but with read access only. FileShare.None still
    ''' blocks every other opener, readers included, for as long as fs is open.
    ''' </summary>
    Public Function OpenFileStreamReadOnly(ByRef fs As FileStream, ByVal filePath As String) As String
        Try
            fs = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch ex As ArgumentNullException
            Return ex.Message
        Catch ex As ArgumentOutOfRangeException
            Return ex.Message
        Catch ex As ArgumentException
            Return ex.Message
        Catch ex As UnauthorizedAccessException
            Return ex.Message
        Catch ex As NotSupportedException
            Return ex.Message
        Catch ex As DirectoryNotFoundException
            Return ex.Message
        Catch ex As PathTooLongException
            Return ex.Message
        Catch ex As FileNotFoundException
            Return ex.Message
        Catch ex As IOException
            Return ex.Message
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Shows an error box captioned with the product name. The three caught exception types go to
    ''' Exceptions.Handle instead of reaching the caller. GetMessageBoxOptions adds the
    ''' right-to-left flags for right-to-left UI cultures.
    ''' </summary>
    Public Sub ShowErrorMessage(ByVal message As String)
        Try
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch ex As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(ex)
        Catch ex As ArgumentException
            Exceptions.Handle(ex)
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
        End Try
    End Sub

    Public Sub ShowWarningMessage(ByVal message As String)
        Try
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch ex As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(ex)
        Catch ex As ArgumentException
            Exceptions.Handle(ex)
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns Yes or No as chosen by the user. If one of the caught exceptions occurs, the
    ''' function ends without a Return and yields the default DialogResult.None, which equals
    ''' neither Yes nor No.
    ''' </summary>
    Public Function ShowWarningMessageYesNo(ByVal message As String) As DialogResult
        Try
            Return MessageBox.Show(message, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch ex As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(ex)
        Catch ex As ArgumentException
            Exceptions.Handle(ex)
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
        End Try
    End Function
    Public Sub ShowInfoMessage(ByVal message As String)
        Try
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch ex As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(ex)
        Catch ex As ArgumentException
            Exceptions.Handle(ex)
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows fixed text with the same icon, caption and exception handling as the ownerless
    ''' ShowInfoMessage.
    ''' </summary>
    Public Sub ShowNoEditorMessage()
        Try
            Dim message As String = "Sorry, there is no exercise editor available for this activity."
            MessageBox.Show(message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch ex As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(ex)
        Catch ex As ArgumentException
            Exceptions.Handle(ex)
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' This overload makes the box modal to owner. ObjectDisposedException derives from
    ''' InvalidOperationException, so its Catch must stay above the InvalidOperationException one,
    ''' or the disposal case would go to Exceptions.Handle.
    ''' </summary>
    Public Sub ShowInfoMessage(ByVal owner As IWin32Window, ByVal message As String)
        Try
            MessageBox.Show(owner, message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch ex As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(ex)
        Catch ex As ArgumentException
            Exceptions.Handle(ex)
        Catch ex As ObjectDisposedException
            'do nothing - happens if closing the program when a message is waiting for a reply
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same as the owner overload of ShowInfoMessage, except that the caller supplies the caption
    ''' instead of the product name.
    ''' </summary>
    Public Sub ShowInfoMessageWithTitle(ByVal owner As IWin32Window, ByVal message As String, ByVal title As String)
        Try
            MessageBox.Show(owner, message, title, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch ex As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(ex)
        Catch ex As ArgumentException
            Exceptions.Handle(ex)
        Catch ex As ObjectDisposedException
            'do nothing - happens if closing the program when a message is waiting for a reply
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Yes, No or Cancel. When a caught exception ends the call, the silently swallowed
    ''' ObjectDisposedException included, the result is DialogResult.None, which matches none of the
    ''' three buttons.
    ''' </summary>
    Public Function ShowQuestionMessageYesNoCancel(ByVal owner As IWin32Window, ByVal message As String) As DialogResult
        Try
            Return MessageBox.Show(owner, message, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch ex As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(ex)
        Catch ex As ArgumentException
            Exceptions.Handle(ex)
        Catch ex As ObjectDisposedException
            'happens if program closed while waiting for a response - do nothing
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
        End Try
    End Function
    ''' <summary>
    ''' Falls back to DialogResult.None in the same way as ShowQuestionMessageYesNoCancel.
    ''' </summary>
    Public Function ShowQuestionMessageYesNo(ByVal owner As IWin32Window, ByVal message As String) As DialogResult
        Try
            Return MessageBox.Show(owner, message, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, GetMessageBoxOptions)
        Catch ex As System.ComponentModel.InvalidEnumArgumentException
            Exceptions.Handle(ex)
        Catch ex As ArgumentException
            Exceptions.Handle(ex)
        Catch ex As ObjectDisposedException
            'happens if program closed while waiting for a response - do nothing
        Catch ex As InvalidOperationException
            Exceptions.Handle(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds the manifest resource name from a fixed prefix plus imageName, so imageName must
    ''' match the rest of the embedded resource's full name exactly. Returns Nothing when the
    ''' resource is absent or cannot be read as a metafile, so callers must check the result.
    ''' </summary>
    Public Function GetMetaImageFromAssembly(ByVal imageName As String) As Imaging.Metafile
        Dim imageString As String = "ZallaLor.MathResourceStudio6." & imageName
        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Dim resourceStream As Stream = Nothing
        Try
            ' GetManifestResourceStream returns Nothing instead of throwing when no resource has
            ' that name, and the IsNot Nothing check below covers that case. Each caught type is
            ' swallowed and also leaves the stream as Nothing.
            resourceStream = asm.GetManifestResourceStream(imageString)
        Catch ex As FileLoadException
            'do nothing
        Catch ex As ArgumentNullException
            'do nothing
        Catch ex As FileNotFoundException
            'do nothing
        Catch ex As ArgumentException
            'do nothing
        Catch ex As BadImageFormatException
            'do nothing
        End Try
        Dim img As Imaging.Metafile = Nothing
        If resourceStream IsNot Nothing Then
            Try
                ' An ExternalException leaves img as Nothing. The Finally closes the resource
                ' stream whether or not the metafile loads.
                img = New Imaging.Metafile(resourceStream)
            Catch ex As Runtime.InteropServices.ExternalException
                'throws exception if image viewer is open
            Finally
                resourceStream.Close()
            End Try
        End If
        Return img
    End Function

    ''' <summary>
    ''' Blocks the calling thread without pumping messages, so a form on that thread neither
    ''' repaints nor responds until the interval passes. The timer raises Elapsed on a thread-pool
    ''' thread, which is how the flag can change while this thread spins. AutoReset True keeps the
    ''' timer firing every interval until it is disabled below. The Interval setter throws
    ''' ArgumentException for zero or negative values.
    ''' </summary>
    Public Sub Pause(ByVal intInterval As Integer)
        m_objTimer = New System.Timers.Timer
        m_objTimer.AutoReset = True
        AddHandler m_objTimer.Elapsed, AddressOf OnTimedEvent
        m_objTimer.Interval = intInterval
        m_objTimer.Enabled = True
        m_blnTimeElapsed = False
        While Not m_blnTimeElapsed
            'no code required
        End While
        m_objTimer.Enabled = False
        m_objTimer.Close()
        m_objTimer.Dispose()
    End Sub

    ''' <summary>
    ''' Unlike Pause, the loop calls Application.DoEvents, so queued window messages are handled
    ''' while it waits, including input that may re-enter this code. AutoReset False makes the timer
    ''' fire once. The fill methods below use this for a 100 ms wait before a retry.
    ''' </summary>
    Friend Sub PauseForEvents(ByVal intInterval As Integer)
        m_objTimer = New System.Timers.Timer
        m_objTimer.AutoReset = False
        AddHandler m_objTimer.Elapsed, AddressOf OnTimedEvent
        m_objTimer.Interval = intInterval
        m_objTimer.Enabled = True
        m_blnTimeElapsed = False
        ' DoEvents returns as soon as the queued messages are handled, so this loop keeps cycling
        ' between messages until the flag flips.
        While Not m_blnTimeElapsed
            Application.DoEvents()
        End While
        m_objTimer.Enabled = False
        m_objTimer.Close()
        m_objTimer.Dispose()
    End Sub

    ''' <summary>
    ''' Handler for both pause methods. It runs on a thread-pool thread and only sets the flag that
    ''' the waiting loop polls.
    ''' </summary>
    Private Sub OnTimedEvent(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        m_blnTimeElapsed = True
    End Sub

    ''' <summary>
    ''' Measures text from origin (0,0) with no layout width, so nothing wraps except at embedded
    ''' line breaks, and then adds padding. Returns 0 for a Nothing font or when MeasureString
    ''' rejects its arguments.
    ''' </summary>
    Public Function GetStringWidth(ByVal text As String, ByVal objFont As Font) As Integer
        If objFont Is Nothing Then Return 0
        Dim sf As StringFormat
        sf = StringFormat.GenericDefault
        sf.FormatFlags = StringFormatFlags.NoClip
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Near
        ' Smoothing is reset to None because GetStringHeight and GetSingleLineStringHeight leave
        ' it at AntiAlias on the shared Graphics. TextRenderingHint in particular affects the
        ' measured width.
        m_myGraphics.CompositingQuality = Drawing2D.CompositingQuality.Default
        m_myGraphics.SmoothingMode = Drawing2D.SmoothingMode.None
        m_myGraphics.InterpolationMode = Drawing2D.InterpolationMode.Bilinear
        m_myGraphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.Default
        m_myGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        Dim layoutRectangle As New PointF(0, 0)
        Dim sizeScales As SizeF
        Try
            sizeScales = m_myGraphics.MeasureString(text, objFont, layoutRectangle, sf)
        Catch ex As ArgumentNullException
            Return 0
        Catch ex As ArgumentException
            Return 0
        End Try
        sf.Dispose()
        Dim bufferWidth As Single
        ' Adds 5% of the measured width as a buffer. For example, 200.0 becomes 210.0, which is
        ' returned as 210 after the implicit Single-to-Integer conversion; that conversion rounds
        ' to nearest, with halves going to the even number.
        bufferWidth = (sizeScales.Width * 0.05)
        Return sizeScales.Width + bufferWidth
    End Function

    ''' <summary>
    ''' Same measurement as GetStringWidth without the 5% buffer. A layout width of 0 means no
    ''' wrapping limit. The Finally disposes the StringFormat even on the early Return paths.
    ''' </summary>
    Public Function GetStringWidthNoBuffer(ByVal text As String, ByVal objFont As Font) As Integer
        If objFont Is Nothing Then Return 0
        Dim sf As StringFormat = Nothing
        Try
            sf = StringFormat.GenericDefault
            sf.FormatFlags = StringFormatFlags.NoClip
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Near
            m_myGraphics.CompositingQuality = Drawing2D.CompositingQuality.Default
            m_myGraphics.SmoothingMode = Drawing2D.SmoothingMode.None
            m_myGraphics.InterpolationMode = Drawing2D.InterpolationMode.Bilinear
            m_myGraphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.Default
            m_myGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
            Dim sizeScales As SizeF
            Try
                sizeScales = m_myGraphics.MeasureString(text, objFont, 0, sf)
            Catch ex As ArgumentNullException
                Return 0
            Catch ex As ArgumentException
                Return 0
            End Try
            Return sizeScales.Width
        Finally
            If sf IsNot Nothing Then sf.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Uses GenericTypographic, which leaves out the extra padding that GenericDefault adds around
    ''' text, so the result is tighter than GetStringWidthNoBuffer's for the same text and font.
    ''' Assigning FormatFlags replaces that format's own flags with NoClip alone. Only
    ''' TextRenderingHint is reset, so the other rendering settings are whatever the previous
    ''' measuring call left.
    ''' </summary>
    Public Function GetStringWidthExact(ByVal text As String, ByVal objFont As Font) As Integer
        If objFont Is Nothing Then Return 0
        Dim sf As StringFormat
        sf = StringFormat.GenericTypographic
        sf.FormatFlags = StringFormatFlags.NoClip
        m_myGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        Dim sizeScales As SizeF
        Try
            sizeScales = m_myGraphics.MeasureString(text, objFont, 0, sf)
        Catch ex As ArgumentNullException
            Return 0
        Catch ex As ArgumentException
            Return 0
        End Try
        sf.Dispose()
        Return sizeScales.Width
    End Function

    ''' <summary>
    ''' Wraps text at width, in the Graphics' units, and returns the height of the wrapped block,
    ''' rounded to Integer on conversion. A width of 0 removes the wrapping limit.
    ''' </summary>
    Public Function GetStringHeight(ByVal text As String, ByVal font As Font, ByVal width As Integer) As Integer
        If font Is Nothing Then Return 0
        Dim sf As StringFormat = StringFormat.GenericDefault
        sf.Alignment = StringAlignment.Near
        sf.LineAlignment = StringAlignment.Near
        m_myGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        ' Leaves SmoothingMode at AntiAlias on the shared Graphics. The width methods set it back
        ' to None before they measure.
        m_myGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim sizeScales As SizeF
        Try
            sizeScales = m_myGraphics.MeasureString(text, font, width, sf)
        Catch ex As ArgumentNullException
            Return 0
        Catch ex As ArgumentException
            Return 0
        End Try
        sf.Dispose()
        Dim intHeight As Integer = sizeScales.Height
        Return intHeight
    End Function
    ''' <summary>
    ''' Uses MeasureString's default format with no width limit, so the text is not wrapped, but
    ''' embedded line breaks still add lines to the height.
    ''' </summary>
    Public Function GetSingleLineStringHeight(ByVal text As String, ByVal font As Font) As Integer
        If font Is Nothing Then Return 0
        m_myGraphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        m_myGraphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim sizeScales As SizeF
        Try
            sizeScales = m_myGraphics.MeasureString(text, font)
        Catch ex As ArgumentNullException
            Return 0
        Catch ex As ArgumentException
            Return 0
        End Try
        Return sizeScales.Height
    End Function

    ''' <summary>
    ''' Returns the right-to-left flags only when the current UI culture writes right to left.
    ''' Otherwise the function falls off the end and returns the default value 0, meaning no
    ''' options; every message box helper above passes this result unchanged.
    ''' </summary>
    Public Function GetMessageBoxOptions() As MessageBoxOptions
        If Globalization.CultureInfo.CurrentUICulture.TextInfo.IsRightToLeft Then
            Return MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign
        End If
    End Function


    ''' <summary>
    ''' The shell opens the string with its default handler, and launch failures are shown as info
    ''' messages. A Nothing uri throws NullReferenceException, which is not caught.
    ''' </summary>
    Public Sub OpenInBrowser(ByVal uri As Uri)
        Try
            Process.Start(uri.OriginalString)
        Catch ex As System.ComponentModel.Win32Exception
            ShowInfoMessage("Internet browser could not be opened. Reason: " & ex.Message)
        Catch ex As ObjectDisposedException
            ShowInfoMessage("Internet browser could not be opened. Reason: " & ex.Message)
        Catch ex As FileNotFoundException
            ShowInfoMessage("Internet browser could not be opened. Reason: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds modify to each of R, G and B, clamps each channel to 0..255 and keeps alpha. For
    ''' example, (200, 100, 10) with modify 80 gives (255, 180, 90), and with -120 gives (80, 0, 0).
    ''' The clamping keeps FromArgb's channel values valid; the Catch returns the input color
    ''' unchanged.
    ''' </summary>
    Public Function ChangeColorBrightness(ByVal color As Color, ByVal modify As Integer) As Color
        Try
            Dim aModified As Integer = color.A
            Dim rModified As Integer = color.R + modify
            Dim gModified As Integer = color.G + modify
            Dim bModified As Integer = color.B + modify
            If rModified < 0 Then rModified = 0
            If rModified > 255 Then rModified = 255
            If gModified < 0 Then gModified = 0
            If gModified > 255 Then gModified = 255
            If bModified < 0 Then bModified = 0
            If bModified > 255 Then bModified = 255
            Return Color.FromArgb(aModified, rModified, gModified, bModified)
        Catch ex As ArgumentException
            Return color
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Adds inAmount, as a fraction of full intensity, to each channel, caps the result at 255 with
    ''' Math.Min and keeps alpha. For example, R = 100 with inAmount 0.2 gives 100 + 51 = 151, and R
    ''' = 230 gives 255. Only the upper bound is capped, so a negative inAmount that pushes a
    ''' channel below 0 makes FromArgb throw ArgumentException.
    ''' </summary>
    Public Function LightenColor(ByVal inColor As Color, ByVal inAmount As Double) As Color
        Return Color.FromArgb(CInt(inColor.A), CInt(Math.Min(255, inColor.R + 255 * inAmount)), CInt(Math.Min(255, inColor.G + 255 * inAmount)), CInt(Math.Min(255, inColor.B + 255 * inAmount)))
    End Function

    ''' <summary>
    ''' Draws any subset of the four edges, scaling positions and pen width by zoom and shifting by
    ''' the scroll offsets. Vertical edges move inward by half the line width so the whole stroke
    ''' lies inside the box; horizontal edges move inward vertically but span the full unpadded
    ''' width. A lineWidth of 0 draws nothing.
    ''' </summary>
    Public Sub DrawBorderRectangular(ByVal graphics As Graphics, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal showLeft As Boolean, ByVal showRight As Boolean, ByVal showTop As Boolean, ByVal showBottom As Boolean, ByVal lineWidth As Integer, ByVal color As Color)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If lineWidth = 0 Then Return
        Dim myPen As New Pen(color, lineWidth * zoom)
        ' Worked example with left 10, right 110, top 20, bottom 70, lineWidth 4, zoom 2 and zero
        ' offsets: offsetValue is 2 and the pen is 8 wide. The left edge is at x 24 and the right
        ' edge at x 216, both spanning y 40..140. The top edge is at y 44 and the bottom edge at y
        ' 136, both spanning x 20..220.
        Dim offsetValue As Single = CSng(lineWidth / 2)
        Dim leftOffset As Single = (left + offsetValue) * zoom - offsetLeft
        ' Despite its name, this is the unpadded left edge; the top and bottom lines start from
        ' it.
        Dim rightOffset As Single = left * zoom - offsetLeft
        Dim topOffset As Single = (top + offsetValue) * zoom - offsetTop
        Dim innerTopOffset As Single = top * zoom - offsetTop
        Dim bottomOffset As Single = (bottom - offsetValue) * zoom - offsetTop
        Dim innerBottomOffset As Single = bottom * zoom - offsetTop
        Dim rightOffset2 As Single = (right - offsetValue) * zoom - offsetLeft
        Dim innerRightOffset As Single = right * zoom - offsetLeft

        If showLeft Then 'LEFT
            graphics.DrawLine(myPen, leftOffset, innerTopOffset, leftOffset, innerBottomOffset)
        End If
        If showTop Then  'TOP
            graphics.DrawLine(myPen, rightOffset, topOffset, innerRightOffset, topOffset)
        End If
        If showRight Then  'RIGHT
            graphics.DrawLine(myPen, rightOffset2, innerTopOffset, rightOffset2, innerBottomOffset)
        End If
        If showBottom Then  'BOTTOM
            graphics.DrawLine(myPen, rightOffset, bottomOffset, innerRightOffset, bottomOffset)
        End If
        myPen.Dispose()
    End Sub

    ''' <summary>
    ''' Rounded version of DrawBorderRectangular. The inset is half the line width only when
    ''' lineWidth exceeds 1, so a width of 1 is drawn centered on the edge and a width of 3 moves in
    ''' by 1.5. cornerRadius is not multiplied by zoom, so the corners keep the same screen size at
    ''' every zoom.
    ''' </summary>
    Public Sub DrawBorderRounded(ByVal myGraphics As Graphics, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal bottom As Integer, ByVal height As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal showLeft As Boolean, ByVal showRight As Boolean, ByVal showTop As Boolean, ByVal showBottom As Boolean, ByVal lineWidth As Integer, ByVal color As Color)
        If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If lineWidth = 0 Then Return
        Dim myPen As New Pen(color, lineWidth * zoom)
        Dim lineWidthOffset As Single
        If lineWidth > 1 Then
            lineWidthOffset = lineWidth / 2
        End If
        Dim leftOffset As Single = (left + lineWidthOffset) * zoom - offsetLeft
        Dim rightOffset As Single = (right - lineWidthOffset) * zoom - offsetLeft
        Dim topOffset As Single = (top + lineWidthOffset) * zoom - offsetTop
        Dim bottomOffset As Single = (bottom - lineWidthOffset) * zoom - offsetTop
        Dim cornerRadius As Single
        Dim myGraphicsPath As Drawing2D.GraphicsPath
        ' Radius bands by the height argument rather than by bottom - top: below 10 gives 1,
        ' 10..14 gives 3, 15..25 gives 6, 26..50 gives 8 and above 50 gives 10, and every Integer
        ' falls in one band. For example, height 20 gives radius 6, so each corner arc sits in a
        ' 12 by 12 box.
        Select Case height
            Case Is < 10
                cornerRadius = 1
            Case 10 To 14
                cornerRadius = 3
            Case 15 To 25
                cornerRadius = 6
            Case 26 To 50
                cornerRadius = 8
            Case Is > 50
                cornerRadius = 10
        End Select
        ' When all four edges show, one closed figure is drawn, so its joins form a single
        ' outline. Each AddLine and AddArc continues the current figure, and GDI+ bridges any gap
        ' between one segment's end and the next segment's start with a straight line. CloseFigure
        ' links the last arc back to the start.
        If showLeft And showTop And showRight And showBottom Then
            myGraphicsPath = New Drawing2D.GraphicsPath
            myGraphicsPath.AddLine(leftOffset + cornerRadius, topOffset, rightOffset - cornerRadius * 2, topOffset)  'top horiz
            myGraphicsPath.AddArc(rightOffset - cornerRadius * 2, topOffset, cornerRadius * 2, cornerRadius * 2, 270, 90)  'top right
            myGraphicsPath.AddLine(rightOffset, topOffset + cornerRadius, rightOffset, bottomOffset - cornerRadius * 2)  'right vert
            myGraphicsPath.AddArc(rightOffset - cornerRadius * 2, bottomOffset - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 0, 90)  'bottom right
            myGraphicsPath.AddLine(rightOffset - cornerRadius * 2, bottomOffset, leftOffset + cornerRadius, bottomOffset)  'bottom horiz
            myGraphicsPath.AddArc(leftOffset, bottomOffset - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 90, 90)  'bottom left
            myGraphicsPath.AddLine(leftOffset, bottomOffset - cornerRadius * 2, leftOffset, topOffset + cornerRadius)  'left vert
            myGraphicsPath.AddArc(leftOffset, topOffset, cornerRadius * 2, cornerRadius * 2, 180, 90) 'top left
            myGraphicsPath.CloseFigure()
            myGraphics.DrawPath(myPen, myGraphicsPath)
            myGraphicsPath.Dispose()
        Else
            ' For partial borders, each visible edge is its own open path with both adjoining
            ' corner arcs, so two adjacent visible edges each draw their shared corner.
            If showLeft = True Then 'LEFT
                myGraphicsPath = New Drawing2D.GraphicsPath
                myGraphicsPath.AddArc(leftOffset, bottomOffset - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 90, 90)  'bottom left
                myGraphicsPath.AddLine(leftOffset, bottomOffset - cornerRadius * 2, leftOffset, topOffset + cornerRadius)  'left vert
                myGraphicsPath.AddArc(leftOffset, topOffset, cornerRadius * 2, cornerRadius * 2, 180, 90) 'top left
                myGraphics.DrawPath(myPen, myGraphicsPath)
                myGraphicsPath.Dispose()
            End If
            If showTop = True Then  'TOP
                myGraphicsPath = New Drawing2D.GraphicsPath
                myGraphicsPath.AddArc(leftOffset, topOffset, cornerRadius * 2, cornerRadius * 2, 180, 90) 'top left
                myGraphicsPath.AddLine(leftOffset + cornerRadius, topOffset, rightOffset - cornerRadius * 2, topOffset)  'top horiz
                myGraphicsPath.AddArc(rightOffset - cornerRadius * 2, topOffset, cornerRadius * 2, cornerRadius * 2, 270, 90)  'top right
                myGraphics.DrawPath(myPen, myGraphicsPath)
                myGraphicsPath.Dispose()
            End If
            If showRight = True Then  'RIGHT
                myGraphicsPath = New Drawing2D.GraphicsPath
                myGraphicsPath.AddArc(rightOffset - cornerRadius * 2, topOffset, cornerRadius * 2, cornerRadius * 2, 270, 90)  'top right
                myGraphicsPath.AddLine(rightOffset, topOffset + cornerRadius, rightOffset, bottomOffset - cornerRadius * 2)  'right vert
                myGraphicsPath.AddArc(rightOffset - cornerRadius * 2, bottomOffset - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 0, 90)  'bottom right
                myGraphics.DrawPath(myPen, myGraphicsPath)
                myGraphicsPath.Dispose()
            End If
            If showBottom = True Then  'BOTTOM
                myGraphicsPath = New Drawing2D.GraphicsPath
                myGraphicsPath.AddArc(rightOffset - cornerRadius * 2, bottomOffset - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 0, 90)  'bottom right
                myGraphicsPath.AddLine(rightOffset - cornerRadius * 2, bottomOffset, leftOffset + cornerRadius, bottomOffset)  'bottom horiz
                myGraphicsPath.AddArc(leftOffset, bottomOffset - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 90, 90)  'bottom left
                myGraphics.DrawPath(myPen, myGraphicsPath)
                myGraphicsPath.Dispose()
            End If
        End If
        myPen.Dispose()
    End Sub

    ''' <summary>
    ''' Fills the scaled rectangle unless backgroundColor is opaque white. Color.Name is "White" for
    ''' the named color and the hex ARGB "ffffffff" for an unnamed one, and either value returns
    ''' without drawing.
    ''' </summary>
    Public Sub DrawBackgroundRectangular(ByVal graphics As Graphics, ByVal backgroundColor As Color, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If (backgroundColor.Name = "White" OrElse backgroundColor.Name = "ffffffff") Then Return
        Dim myBrush As New SolidBrush(backgroundColor)
        Dim leftOffset As Single = left * zoom - offsetLeft
        Dim topOffset As Single = top * zoom - offsetTop
        Dim scaledWidth As Single = width * zoom
        Dim scaledHeight As Single = height * zoom
        Dim backgroundRectangle As New RectangleF(leftOffset, topOffset, scaledWidth, scaledHeight)
        Try
            graphics.FillRectangle(myBrush, backgroundRectangle)
        Catch ex As AccessViolationException
            PauseForEvents(100)
            graphics.FillRectangle(myBrush, backgroundRectangle)
        Finally
            myBrush.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the area inside a DrawBorderRounded outline. When a border exists, the area shrinks by
    ''' one model unit on every side, and the corner radius comes from the unscaled height with the
    ''' same bands.
    ''' </summary>
    Public Sub DrawBackgroundRounded(ByVal graphics As Graphics, ByVal backgroundColor As Color, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal lineWidth As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If (backgroundColor.Name = "White" OrElse backgroundColor.Name = "ffffffff") Then Return
        Dim forecolor As New SolidBrush(backgroundColor)
        Dim lineWidthOffset As Single
        If lineWidth = 0 Then
            lineWidthOffset = 0
        Else
            lineWidthOffset = 1
        End If
        Dim leftOffset As Single = (left + lineWidthOffset) * zoom - offsetLeft
        Dim topOffset As Single = (top + lineWidthOffset) * zoom - offsetTop
        ' Example with left 10, top 20, width 100, height 40, lineWidth 2, zoom 1.5 and zero
        ' offsets: the inset is 1, so the path starts at (16.5, 31.5) and measures 147 by 57, and
        ' height 40 picks radius 8.
        Dim widthScaled As Single = (width - lineWidthOffset * 2) * zoom
        Dim heightScaled As Single = (height - lineWidthOffset * 2) * zoom
        Dim cornerRadius As Single
        ' Here height is a Single, so a value between two bands, such as 14.5 or 25.5, matches no
        ' Case and leaves cornerRadius at 0.
        Select Case height
            Case Is < 10.0
                cornerRadius = 1.0
            Case 10.0 To 14.0
                cornerRadius = 3.0
            Case 15.0 To 25.0
                cornerRadius = 6.0
            Case 26.0 To 50.0
                cornerRadius = 8.0
            Case Is > 50.0
                cornerRadius = 10.0
        End Select
        ' Uses the same segment order as the closed border path; FillPath fills the closed figure
        ' with the solid brush.
        Dim myGraphicsPath As New Drawing2D.GraphicsPath
        myGraphicsPath.AddLine(leftOffset + cornerRadius, topOffset, leftOffset + widthScaled - cornerRadius * 2, topOffset)  'top horiz
        myGraphicsPath.AddArc(leftOffset + widthScaled - cornerRadius * 2, topOffset, cornerRadius * 2, cornerRadius * 2, 270, 90)  'top right
        myGraphicsPath.AddLine(leftOffset + widthScaled, topOffset + cornerRadius, leftOffset + widthScaled, topOffset + heightScaled - cornerRadius * 2)  'right vert
        myGraphicsPath.AddArc(leftOffset + widthScaled - cornerRadius * 2, topOffset + heightScaled - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 0, 90)  'bottom right
        myGraphicsPath.AddLine(leftOffset + widthScaled - cornerRadius * 2, topOffset + heightScaled, leftOffset + cornerRadius, topOffset + heightScaled)  'bottom horiz
        myGraphicsPath.AddArc(leftOffset, topOffset + heightScaled - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 90, 90)  'bottom left
        myGraphicsPath.AddLine(leftOffset, topOffset + heightScaled - cornerRadius * 2, leftOffset, topOffset + cornerRadius)  'left vert
        myGraphicsPath.AddArc(leftOffset, topOffset, cornerRadius * 2, cornerRadius * 2, 180, 90) 'top left
        myGraphicsPath.CloseFigure()
        graphics.FillPath(forecolor, myGraphicsPath)
        myGraphicsPath.Dispose()
        forecolor.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one line at model y top from left to right, with pen width scaled by zoom. CInt rounds
    ''' each scaled coordinate to a whole pixel before the scroll offset is subtracted. A lineWidth
    ''' of 0 draws nothing.
    ''' </summary>
    Public Sub DrawHorizontalLine(ByVal myGraphics As Graphics, ByVal left As Integer, ByVal right As Integer, ByVal top As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal lineWidth As Integer, ByVal myColor As Color)
        If myGraphics Is Nothing Then Throw New ArgumentNullException("graphics")
        If lineWidth = 0 Then Return
        Dim myPen As New Pen(myColor, lineWidth * zoom)
        Dim leftOffset As Integer = CInt(left * zoom) - offsetLeft
        Dim topOffset As Integer = CInt(top * zoom) - offsetTop
        Dim rightOffset As Integer = CInt(right * zoom) - offsetLeft
        myGraphics.DrawLine(myPen, leftOffset, topOffset, rightOffset, topOffset)
        myPen.Dispose()
    End Sub

    Private Function ThumbnailCallback() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Draws an unfilled square of side size at location with the caller's pen, using the
    ''' coordinates as given, without zoom or offsets.
    ''' </summary>
    Public Sub DrawRightAngleIndicator(ByVal myGraphics As Graphics, ByVal offsetLeft As Integer, ByVal offsetTop As Integer, ByVal location As PointF, ByVal size As Single, ByVal myPen As Pen, ByVal zoom As Single, ByVal toPrinter As Boolean)
        myGraphics.DrawRectangle(myPen, location.X, location.Y, size, size)
    End Sub

    ''' <summary>
    ''' Creates an instance of the named type from the executing assembly through its public
    ''' parameterless constructor. className must be the full type name, including its namespace.
    ''' Assembly.CreateInstance returns Nothing when no type has that name.
    ''' </summary>
    Public Function CreateInstance(ByVal className As String) As Object
        Dim exeAsm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
        Try
            Return exeAsm.CreateInstance(className)
        Finally
            If exeAsm IsNot Nothing Then exeAsm = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a deep clone of the object, meaning that the returned object will not share any references with the original object.
    ''' The object must be serializable.
    ''' </summary>
    Public Function DeepClone(ByVal value As Object) As Object
        ' Every caught failure in either step is swallowed. Whenever deserialization does not
        ' complete, an ICloneable value gives its own Clone (Mono's printer and page settings
        ' cannot be serialized) and any other value gives Nothing, so callers must check for it.
        Dim clone As Object = Nothing
        Using ms As New MemoryStream()
            Dim bf As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()

            Try
                ' A Nothing value makes Serialize throw ArgumentNullException. The clone then
                ' stays Nothing, and since Nothing is not ICloneable, Nothing is returned.
                bf.Serialize(ms, value)
            Catch ex As ArgumentNullException
            Catch ex As ArgumentException
            Catch ex As Runtime.Serialization.SerializationException
            Catch ex As Security.SecurityException
            Catch ex As Runtime.InteropServices.ExternalException
            Catch ex As OutOfMemoryException
            End Try
            ' Rewinds the stream so that Deserialize reads what Serialize wrote. If Serialize
            ' failed, the stream is empty or partial, and Deserialize throws one of the swallowed
            ' exceptions.
            ms.Position = 0
            Try
                clone = bf.Deserialize(ms)
            Catch ex As ArgumentNullException
            Catch ex As ArgumentException
            Catch ex As Runtime.Serialization.SerializationException
            Catch ex As Security.SecurityException
            Catch ex As Runtime.InteropServices.ExternalException
            Catch ex As OutOfMemoryException
            End Try
        End Using
        If clone Is Nothing AndAlso TypeOf value Is ICloneable Then clone = DirectCast(value, ICloneable).Clone()
        Return clone
    End Function

    ''' <summary>
    ''' Builds a tooltip descriptor from the two texts. Its color comes from a fixed numeric value
    ''' cast to the tooltip color enumeration.
    ''' </summary>
    Friend Function GetNewTooltip(ByVal header As String, ByVal body As String) As DevComponents.DotNetBar.SuperTooltipInfo
        Dim result As New DevComponents.DotNetBar.SuperTooltipInfo
        result.HeaderText = header
        result.BodyText = body
        result.Color = CType(18, DevComponents.DotNetBar.eTooltipColor)
        Return result
    End Function

    ''' <summary>
    ''' Maps True to 1 and False to 0, whereas CInt(True) gives -1 in VB.
    ''' </summary>
    Public Function BooleanToInteger(ByVal booleanValue As Boolean) As Integer
        Select Case booleanValue
            Case True
                Return 1
            Case Else
                Return 0
        End Select
    End Function
    ''' <summary>
    ''' Overlays a white large checkerboard on transparent squares across the scaled rectangle, so
    ''' the area beneath shows through the transparent squares. It uses the same
    ''' AccessViolationException retry as DrawBackgroundRectangular, and the Finally disposes the
    ''' brush.
    ''' </summary>
    Public Sub DrawHatchBackgroundRectangular(ByVal graphics As Graphics, ByVal backgroundColor As Color, ByVal left As Integer, ByVal top As Integer, ByVal width As Integer, ByVal height As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        Dim foreColor As New Color
        foreColor = Color.White
        Dim backColor As New Color
        backColor = Color.Transparent
        Dim MyBrush As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.LargeCheckerBoard, foreColor, backColor)
        Try
            Dim leftOffset As Single = left * zoom - offsetLeft
            Dim topOffset As Single = top * zoom - offsetTop
            Dim scaledWidth As Single = width * zoom
            Dim scaledHeight As Single = height * zoom
            Dim backgroundRectangle As New RectangleF(leftOffset, topOffset, scaledWidth, scaledHeight)
            Try
                graphics.FillRectangle(MyBrush, backgroundRectangle)
            Catch ex As AccessViolationException
                PauseForEvents(100)
                graphics.FillRectangle(MyBrush, backgroundRectangle)
            End Try
        Finally
            If MyBrush IsNot Nothing Then MyBrush.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same inset, scaling and corner bands as DrawBackgroundRounded, but fills with white
    ''' wide diagonal stripes on transparent. Unlike that method, it neither skips white nor retries
    ''' on AccessViolationException. The Finally disposes the path and the brush even when a step
    ''' throws.
    ''' </summary>
    Public Sub DrawHatchBackgroundRounded(ByVal graphics As Graphics, ByVal backgroundColor As Color, ByVal left As Single, ByVal top As Single, ByVal width As Single, ByVal height As Single, ByVal lineWidth As Integer, ByVal zoom As Single, ByVal offsetLeft As Integer, ByVal offsetTop As Integer)
        If graphics Is Nothing Then Throw New ArgumentNullException("graphics")
        Dim foreColor As New Color
        foreColor = Color.White
        Dim backColor As New Color
        backColor = Color.Transparent
        Dim MyBrush As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.WideDownwardDiagonal, foreColor, backColor)
        Dim myGraphicsPath As Drawing2D.GraphicsPath = Nothing
        Try
            Dim lineWidthOffset As Single
            If lineWidth = 0 Then
                lineWidthOffset = 0
            Else
                lineWidthOffset = 1
            End If
            Dim leftOffset As Single = (left + lineWidthOffset) * zoom - offsetLeft
            Dim topOffset As Single = (top + lineWidthOffset) * zoom - offsetTop
            Dim widthScaled As Single = (width - lineWidthOffset * 2) * zoom
            Dim heightScaled As Single = (height - lineWidthOffset * 2) * zoom
            Dim cornerRadius As Single
            Select Case height
                Case Is < 10.0
                    cornerRadius = 1.0
                Case 10.0 To 14.0
                    cornerRadius = 3.0
                Case 15.0 To 25.0
                    cornerRadius = 6.0
                Case 26.0 To 50.0
                    cornerRadius = 8.0
                Case Is > 50.0
                    cornerRadius = 10.0
            End Select
            myGraphicsPath = New Drawing2D.GraphicsPath
            myGraphicsPath.AddLine(leftOffset + cornerRadius, topOffset, leftOffset + widthScaled - cornerRadius * 2, topOffset)  'top horiz
            myGraphicsPath.AddArc(leftOffset + widthScaled - cornerRadius * 2, topOffset, cornerRadius * 2, cornerRadius * 2, 270, 90)  'top right
            myGraphicsPath.AddLine(leftOffset + widthScaled, topOffset + cornerRadius, leftOffset + widthScaled, topOffset + heightScaled - cornerRadius * 2)  'right vert
            myGraphicsPath.AddArc(leftOffset + widthScaled - cornerRadius * 2, topOffset + heightScaled - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 0, 90)  'bottom right
            myGraphicsPath.AddLine(leftOffset + widthScaled - cornerRadius * 2, topOffset + heightScaled, leftOffset + cornerRadius, topOffset + heightScaled)  'bottom horiz
            myGraphicsPath.AddArc(leftOffset, topOffset + heightScaled - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 90, 90)  'bottom left
            myGraphicsPath.AddLine(leftOffset, topOffset + heightScaled - cornerRadius * 2, leftOffset, topOffset + cornerRadius)  'left vert
            myGraphicsPath.AddArc(leftOffset, topOffset, cornerRadius * 2, cornerRadius * 2, 180, 90) 'top left
            myGraphicsPath.CloseFigure()
            graphics.FillPath(MyBrush, myGraphicsPath)
        Finally
            If myGraphicsPath IsNot Nothing Then myGraphicsPath.Dispose()
            If MyBrush IsNot Nothing Then MyBrush.Dispose()
        End Try
    End Sub 'DrawHatchBackgroundRounded

End Module
End Namespace
