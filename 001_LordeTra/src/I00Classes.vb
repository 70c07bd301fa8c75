#Region " Imports "

Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices
Imports System.Text

#End Region

#Region " Custom Classes "

''' <summary>
''' Builds a path with rounded corners for a rectangle
''' </summary>
Friend NotInheritable Class RoundedPathFactory

    ''' <summary>
    ''' Only the shared CreateRoundedPath is used by the panel below. An instance holds no state, so
    ''' constructing one does nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds one closed outline by chaining four corner arcs clockwise from the top-left.
    ''' GraphicsPath joins each arc to the previous one with a straight segment, and those joins
    ''' form the four sides. The radius argument is the width and height of each arc's bounding
    ''' square, so the visible rounding is half of it. Example: rect (0,0,100,50) with radius 20
    ''' places 20x20 arcs at (0,0), (80,0), (80,30) and (0,30).
    ''' </summary>
    Public Shared Function CreateRoundedPath(rect As Rectangle, radius As Integer) As GraphicsPath
        ' The caller owns the returned path and must dispose it, as OnPaintBackground does.
        Dim path As New GraphicsPath()
        ' A radius of 0 is a plain rectangle; Mono's GDI+ refuses an arc of size 0.
        If radius = 0 Then
            path.AddRectangle(rect)
            Return path
        End If
        ' Top-left corner: starts at 180 degrees, the left middle of its square, and sweeps 90
        ' degrees to the top middle.
        path.AddArc(rect.X, rect.Y, radius, radius, 180.0F, 90.0F)
        ' Top-right corner from 270 to 360 degrees. Its square's left edge sits radius pixels in
        ' from the right edge.
        path.AddArc(rect.X + rect.Width - radius, rect.Y, radius, radius, 270.0F, 90.0F)
        ' Bottom-right corner, 0 to 90 degrees, inset by radius from both the right and the bottom
        ' edges.
        path.AddArc(rect.X + rect.Width - radius, rect.Y + rect.Height - radius, radius, radius, 0.0F, 90.0F)
        ' Bottom-left corner, 90 to 180 degrees, ending on the left edge at the middle of its
        ' square.
        path.AddArc(rect.X, rect.Y + rect.Height - radius, radius, radius, 90.0F, 90.0F)
        ' Runs up the left side to y plus half the radius, the point where the top-left arc began,
        ' so the outline closes on its start. With the example numbers it ends at (0,10). Integer
        ' division keeps the coordinate whole.
        path.AddLine(rect.X, rect.Y + rect.Height - radius, rect.X, rect.Y + radius \ 2)
        Return path
    End Function

End Class

''' <summary>
''' This panel has rounded edges ;)
''' </summary>
Public NotInheritable Class RoundedPanel
    Inherits Panel

#Region " Properties "

    ''' <summary>
    ''' Pen width for the outline. It is passed to Pen unchanged and is not forced positive like the
    ''' two radius values.
    ''' </summary>
    Private _borderWidth As Integer

    Public Property BorderWidth() As Integer
        Get
            Return Me._borderWidth
        End Get
        Set(value As Integer)
            Me._borderWidth = value
            ' Every setter here calls Invalidate so the new value shows on the next paint. The
            ' properties only store values; all drawing happens in OnPaintBackground.
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Used as the shadow offset in OnPaintBackground. The body is shrunk by this many pixels, and
    ''' the shadow is shifted down and right by the same amount.
    ''' </summary>
    Private _cornerRadius As Integer

    Public Property CornerRadius() As Integer
        Get
            Return Me._cornerRadius
        End Get
        Set(value As Integer)
            ' Math.Abs stores a negative value as its magnitude. Integer.MinValue has no positive
            ' counterpart and makes Math.Abs throw OverflowException.
            Me._cornerRadius = Math.Abs(value)
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Passed to CreateRoundedPath as the rounding size for both the body and the shadow. A value
    ''' of 0 also turns the shadow off.
    ''' </summary>
    Private _glowRadius As Integer

    Public Property GlowRadius() As Integer
        Get
            Return Me._glowRadius
        End Get
        Set(value As Integer)
            ' Same sign handling as CornerRadius, with the same OverflowException for
            ' Integer.MinValue.
            Me._glowRadius = Math.Abs(value)
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from the base Panel image. Because of Shadows, the base painting in
    ''' MyBase.OnPaintBackground never sees this value, and OnPaintBackground draws it itself on top
    ''' of the shape.
    ''' </summary>
    Private _backgroundImage As Image

    Public Shadows Property BackgroundImage() As Image
        Get
            Return Me._backgroundImage
        End Get
        Set(value As Image)
            Me._backgroundImage = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Top-left position, in panel coordinates, where the image is drawn at its own pixel size.
    ''' </summary>
    Private _imageOffset As Point

    Public Property ImageOffset() As Point
        Get
            Return Me._imageOffset
        End Get
        Set(value As Point)
            Me._imageOffset = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Drawn with its alpha replaced by 180, so any alpha set here has no effect.
    ''' </summary>
    Private _borderColor As Color

    Public Property BorderColor() As Color
        Get
            Return Me._borderColor
        End Get
        Set(value As Color)
            Me._borderColor = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Start colour of the body fill. LinearGradientMode.BackwardDiagonal runs the blend from the
    ''' rectangle's upper-right corner to its lower-left, so this colour sits at the upper right.
    ''' </summary>
    Private _gradientStart As Color

    Public Property GradientStart() As Color
        Get
            Return Me._gradientStart
        End Get
        Set(value As Color)
            Me._gradientStart = value
            Me.Invalidate()
        End Set
    End Property

    Private _gradientEnd As Color

    Public Property GradientEnd() As Color
        Get
            Return Me._gradientEnd
        End Get
        Set(value As Color)
            Me._gradientEnd = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Only the red, green and blue parts are used; both solid stops of the shadow blend replace
    ''' the alpha with 180.
    ''' </summary>
    Private _glowColor As Color

    Public Property GlowColor() As Color
        Get
            Return Me._glowColor
        End Get
        Set(value As Color)
            Me._glowColor = value
            Me.Invalidate()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Paints after the base background, in the order shadow, body fill, outline, image. Each later
    ''' layer covers the earlier ones.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
        MyBase.OnPaintBackground(e)

        ' Both values are clamped to Width-2 and Height-2. Example: a 200x100 panel with
        ' CornerRadius 10 and GlowRadius 20 gives offset 10 and radius 20. With CornerRadius 500
        ' the offset becomes 98, the height limit.
        Dim offset As Integer = Math.Min(Math.Min(_cornerRadius, Me.Width - 2), Me.Height - 2)
        Dim radius As Integer = Math.Min(Math.Min(_glowRadius, Me.Width - 2), Me.Height - 2)
        ' Panels one pixel wide or high, or smaller, get only the base background, because the
        ' clamps above would make the offset negative.
        If Me.Width > 1 AndAlso Me.Height > 1 Then
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            ' The body fills the top-left part. In the 200x100 example with offset 10 it is a
            ' 189x89 rectangle at the origin.
            Dim bodyRect As New Rectangle(0, 0, Me.Width - offset - 1, Me.Height - offset - 1)
            ' Same size as the body but moved by offset. In the example it spans x 10 to 199,
            ' ending on the panel's last pixel column.
            Dim shadowRect As New Rectangle(offset, offset, Me.Width - offset - 1, Me.Height - offset - 1)
            ' Both paths use the clamped glow radius, so the body and its shadow have matching
            ' corners.
            Dim shadowPath As GraphicsPath = RoundedPathFactory.CreateRoundedPath(shadowRect, radius)
            Dim bodyPath As GraphicsPath = RoundedPathFactory.CreateRoundedPath(bodyRect, radius)
            ' Shadow
            If radius > 0 Then
                ' For a PathGradientBrush, blend position 0 is the path boundary and 1 is its
                ' centre. The shadow is therefore transparent at its edge, reaches the 180-alpha
                ' glow colour 5% of the way in, and stays solid inside. The body drawn next covers
                ' all of it except the strip the offset leaves showing.
                Using pgb = New PathGradientBrush(shadowPath)
                    pgb.WrapMode = WrapMode.Clamp
                    Dim blend As New ColorBlend(3) With {.Colors = {Color.Transparent, Color.FromArgb(180, Me._glowColor), Color.FromArgb(180, Me._glowColor)}, .Positions = {0.0F, 0.05F, 1.0F}}
                    pgb.InterpolationColors = blend
                    e.Graphics.FillPath(pgb, shadowPath)
                End Using
            End If
            ' Panel background
            Dim lgb As New LinearGradientBrush(bodyRect, Me._gradientStart, Me._gradientEnd, LinearGradientMode.BackwardDiagonal)
            ' Filled after the shadow so the body covers it.
            e.Graphics.FillPath(lgb, bodyPath)
            ' Outline
            Dim p As New Pen(Color.FromArgb(180, Me._borderColor), Me._borderWidth)
            ' The outline follows the same path as the fill. The pen is centred on the path by
            ' default, so a wide pen extends half its width outside the fill.
            e.Graphics.DrawPath(p, bodyPath)
            ' Each paint creates a new pen, brush and two paths, so they are released here rather
            ' than left for finalization.
            p.Dispose()
            lgb.Dispose()
            shadowPath.Dispose()
            bodyPath.Dispose()

            If Me._backgroundImage IsNot Nothing Then
                ' Drawn last and at its own size, so it sits over the outline. No clip is set, so
                ' it is not cut to the rounded shape.
                e.Graphics.DrawImageUnscaled(Me._backgroundImage, Me._imageOffset)
            End If
        End If
    End Sub

End Class

''' <summary>
''' Pairs a message number with its text
''' </summary>
Public Structure MessageEntry

    ''' <summary>
    ''' Filled by the MessageEntry overload of ListMessageNumbers, with the first token of a reply
    ''' line as Number and the second as Text. GetMessageSize reads Number back.
    ''' </summary>
    Public Sub New(number As Integer, text As String)
        Me.Number = number
        Me.Text = text
    End Sub

    ''' <summary>
    ''' Public mutable fields. Since this is a structure, an entry read from a list is a copy, and
    ''' changing it leaves the list's element unchanged.
    ''' </summary>
    Public Number As Integer
    Public Text As String

End Structure

''' <summary>
''' This class connects with a mail server and issues mailbox commands
''' </summary>
Public NotInheritable Class Pop3Client

    ''' <summary>
    ''' Receives (header, message, details) for each problem a command hits. The constructors always
    ''' register SetErrorWithContext, so every report also lands in HasError and LastError,
    ''' alongside any handlers a caller adds. Connect's own failures skip this delegate and call
    ''' SetError directly.
    ''' </summary>
    Public Delegate Sub ReportHandler(header As String, message As String, details As String)

    ''' <summary>
    ''' Multicast delegate built by AddReportHandler. Callers copy it to a local before invoking, so
    ''' a concurrent remove cannot null it between the check and the call.
    ''' </summary>
    Private _reportHandler As ReportHandler
    ' Public members
    Public HasError As Boolean = False
    ''' <summary>
    ''' Written by SetError. No method here clears LastError, and only the parameterless constructor
    ''' resets HasError. A caller must reset both itself to tell a new failure from an old one.
    ''' </summary>
    Public LastError As String = String.Empty

    ''' <summary>
    ''' Separate listener lists for state and log messages, each changed only through its
    ''' synchronized Add/Remove pair.
    ''' </summary>
    Private _stateHandler As KeyValueHandler
    Private _logHandler As MessageHandler
    ' Private members
    Protected _host As String
    Protected _port As Integer
    ''' <summary>
    ''' Chooses between an SslStream and the raw network stream in Connect. It is fixed at
    ''' construction.
    ''' </summary>
    Private _useSsl As Boolean
    ''' <summary>
    ''' When True, a write or read that fails with the aborted-connection socket code triggers one
    ''' reconnect and resend inside RetryAfterDisconnect.
    ''' </summary>
    Private _autoReconnect As Boolean = False
    ''' <summary>
    ''' Set only while RetryAfterDisconnect calls Connect. It lets Connect run even though the state
    ''' is still Connected.
    ''' </summary>
    Private _isReconnecting As Boolean = False
    ' Protected members
    Protected _timeout As Integer = 15000
    Protected _user As String
    Protected _password As String
    ''' <summary>
    ''' Starts Disconnected. Connect moves it to Authorization and then Connected; Disconnect moves
    ''' it to Closed or Disconnected.
    ''' </summary>
    Protected _state As ConnectionState2 = ConnectionState2.Disconnected
    ''' <summary>
    ''' The client, stream and reader are recreated by each Connect after the previous ones are
    ''' closed. _stream is the SslStream or the network stream, and _reader wraps it for line reads.
    ''' </summary>
    Private _client As TcpClient
    Private _stream As Stream
    Protected _reader As StreamReader
    ''' <summary>
    ''' Line ending appended to every command sent and to each captured line.
    ''' </summary>
    Protected _newLine As String = StringTable.GetString(-1894301680)
    ''' <summary>
    ''' Once RetrieveMessage sets this, every line ReadMultilineLine reads is also appended, raw, to
    ''' _captureBuffer.
    ''' </summary>
    Protected _isCapturing As Boolean = False
    Protected _captureBuffer As StringBuilder
    ''' <summary>
    ''' When True, the next SendCommand write is followed by a simulated aborted-connection
    ''' IOException, exercising the reconnect path. SendCommand clears the flag first, so it fires
    ''' once.
    ''' </summary>
    Public _forceDisconnect As Boolean = False

#Region " Constructors "
    ''' <summary>
    ''' Default constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Host, port and credentials stay unset. TcpClient rejects a Nothing host, so Connect on
        ' an instance made this way fails in its first Try and only records an error.
        Me.AddReportHandler(New ReportHandler(AddressOf SetErrorWithContext))
        HasError = False
    End Sub

    ''' <summary>
    ''' Main constructor for the connection
    ''' </summary>
    ''' <param name="server">The network hostname of the server to connect to</param>
    ''' <param name="port">The port on the server to connect to</param>
    ''' <param name="secureusingssl">Uses SSL for an encrypted connection</param>
    ''' <param name="username">Used to authenticate the connection</param>
    ''' <param name="password">Used to authenticate the connection</param>
    ''' <remarks></remarks>
    Public Sub New(server As String, port As Integer, secureusingssl As Boolean, username As String, password As String)
        _host = server
        _port = port
        _useSsl = secureusingssl
        _user = username
        _password = password
        ' Same built-in report handler as the parameterless constructor. No connection is made
        ' until Connect is called.
        Me.AddReportHandler(New ReportHandler(AddressOf SetErrorWithContext))
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Synchronized locks on this instance, so adds and removes on any of the three lists are
    ''' serialized. Delegate.Combine with a Nothing list simply returns the new handler.
    ''' </summary>
    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddReportHandler(handler As ReportHandler)
        _reportHandler = CType([Delegate].Combine(_reportHandler, handler), ReportHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub RemoveReportHandler(handler As ReportHandler)
        ' Delegate.Remove drops the last matching occurrence. Removing every handler, including
        ' the built-in SetErrorWithContext, leaves Nothing, and reports then reach no one.
        _reportHandler = CType([Delegate].Remove(_reportHandler, handler), ReportHandler)
    End Sub

    ''' <summary>
    ''' Overwrites any earlier LastError, so only the most recent failure is kept.
    ''' </summary>
    Private Sub SetError(ByVal errmsg As String)
        HasError = True
        LastError = errmsg
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddStateHandler(handler As KeyValueHandler)
        _stateHandler = CType([Delegate].Combine(_stateHandler, handler), KeyValueHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub RemoveStateHandler(handler As KeyValueHandler)
        _stateHandler = CType([Delegate].Remove(_stateHandler, handler), KeyValueHandler)
    End Sub

    Protected Sub SetErrorWithContext(header As String, msg As String, exc As String)
        ' Joins the header, a separator, then details before message. The last two are in the
        ' reverse of the delegate's parameter order.
        Me.SetError(header + StringTable.GetString(-1894355055) + exc + msg)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub AddLogHandler(handler As MessageHandler)
        _logHandler = CType([Delegate].Combine(_logHandler, handler), MessageHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)>
    Public Sub RemoveLogHandler(handler As MessageHandler)
        _logHandler = CType([Delegate].Remove(_logHandler, handler), MessageHandler)
    End Sub

    ''' <summary>
    ''' Prefixes the line with the current time, formatted by a string-table pattern, and the host.
    ''' msg is a composite format string filled from args, so its placeholders must match the args
    ''' given or String.Format throws.
    ''' </summary>
    Protected Sub LogTimestamped(msg As String, ParamArray args As Object())
        Dim p As MessageHandler = Me._logHandler
        If p IsNot Nothing Then
            p.Invoke(DateTime.Now.ToString(StringTable.GetString(-1894355064)) + Me._host + StringTable.GetString(-1894310039) + String.Format(msg, args))
        End If
    End Sub

    ''' <summary>
    ''' Like LogTimestamped, but with a fixed prefix and no time or host.
    ''' </summary>
    Protected Sub LogMessage(msg As String, ParamArray args As Object())
        Dim p As MessageHandler = Me._logHandler
        If p IsNot Nothing Then
            p.Invoke(StringTable.GetString(-1894306084) + String.Format(msg, args))
        End If
    End Sub

#End Region

#Region " Properties "
    ''' <summary>
    ''' The server hostname or IP address
    ''' </summary>
    Public ReadOnly Property Host() As String
        Get
            Return Me._host
        End Get
    End Property

    ''' <summary>
    ''' The port of the server
    ''' </summary>
    Public ReadOnly Property Port() As Integer
        Get
            Return Me._port
        End Get
    End Property

    ''' <summary>
    ''' True if a secure connection is used
    ''' </summary>
    Public ReadOnly Property UseSsl() As Boolean
        Get
            Return Me._useSsl
        End Get
    End Property

    ''' <summary>
    ''' Should be set to true to reconnect and resend a command after the connection was aborted
    ''' </summary>
    Public Property AutoReconnect() As Boolean
        Get
            Return Me._autoReconnect
        End Get
        Set(value As Boolean)
            Me._autoReconnect = value
        End Set
    End Property

    ''' <summary>
    ''' Denotes the number of milliseconds to wait for a response after issuing a 
    ''' command. Default value is 15000
    ''' </summary>
    Public Property Timeout() As Integer
        Get
            Return Me._timeout
        End Get
        Set(value As Integer)
            Me._timeout = value
            ' A new value takes effect at once only on a live stream that supports timeouts.
            ' Otherwise Connect applies it when it creates the next stream.
            If Me._stream IsNot Nothing AndAlso Me._stream.CanTimeout Then
                Me._stream.ReadTimeout = Me._timeout
            End If
        End Set
    End Property

    ''' <summary>
    ''' The username provided to the server
    ''' </summary>
    Public ReadOnly Property User() As String
        Get
            Return Me._user
        End Get
    End Property

    ''' <summary>
    ''' The password provided to the server
    ''' </summary>
    Public ReadOnly Property Password() As String
        Get
            Return Me._password
        End Get
    End Property

    ''' <summary>
    ''' Returns the current status of the connection
    ''' </summary>
    Public ReadOnly Property State() As ConnectionState2
        Get
            Return Me._state
        End Get
    End Property

    ''' <summary>
    ''' Sets the connection status and logs it
    ''' </summary>
    Protected Sub SetState(value As ConnectionState2)
        ' Every transition is logged, including a move to the state already held.
        Me._state = value
        Me.LogTimestamped(StringTable.GetString(-1894354952), value)
    End Sub

    ''' <summary>
    ''' Only records an error when the state differs. It neither throws nor returns a result, so
    ''' each caller goes on and sends its command regardless.
    ''' </summary>
    Protected Sub ReportStateMismatch(value As ConnectionState2)
        If Me._state <> value Then
            Me.SetError(StringTable.GetString(-1894355001) + value.ToString() + StringTable.GetString(-1894355195) + Me._host + StringTable.GetString(-1894355097) + Me._state.ToString())
        End If
    End Sub

#End Region

#Region " Connection Services "
    ''' <summary>
    ''' Initializes a socket and open a connection to the remote server
    ''' </summary>
    Public Sub Connect()
        ' Refuses to run over a live session unless RetryAfterDisconnect is reconnecting. The
        ' refusal goes to the report handlers, which by default set LastError.
        If Me._state <> ConnectionState2.Disconnected AndAlso Me._state <> ConnectionState2.Closed AndAlso Not Me._isReconnecting Then
            Dim handler As Pop3Client.ReportHandler = Me._reportHandler
            If handler IsNot Nothing Then
                handler.Invoke(StringTable.GetString(-1894355117), String.Empty, StringTable.GetString(-1894355135) + Me._state.ToString())
            End If
            Return
        End If

        Try
            ' Any earlier reader, stream and client are closed first, so a reconnect does not
            ' leave the old socket open.
            Me.LogTimestamped(StringTable.GetString(-1894356853), Me._port)
            If Me._reader IsNot Nothing Then Me._reader.Close()
            If Me._stream IsNot Nothing Then Me._stream.Close()
            If Me._client IsNot Nothing Then Me._client.Close()
            ' This constructor resolves the host and connects synchronously. Lookup and connection
            ' failures throw and become an error below, leaving the state unchanged.
            Me._client = New TcpClient(Me._host, Me._port)
        Catch ex As Exception
            Me.SetError(StringTable.GetString(-1894356754) + Me._host + StringTable.GetString(-1894356782) + CStr(Me._port) + StringTable.GetString(-1894356800) + ex.ToString())
            Return
        End Try

        If Me._useSsl Then
            ' SSL connection to server
            Try
                Me.LogTimestamped(StringTable.GetString(-1894356959))
                ' Passing False for leaveInnerStreamOpen means closing the SslStream also closes
                ' the network stream.
                Me._stream = New SslStream(Me._client.GetStream(), False)
                ' The timeout bounds each blocking read, so a silent server makes ReadLine throw
                ' an IOException instead of waiting forever.
                Me._stream.ReadTimeout = Me._timeout
            Catch enc As Exception
                Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894356869) + enc.ToString())
                Return
            End Try

            Try
                Me.LogTimestamped(StringTable.GetString(-1894356551))
                ' Runs the TLS handshake. With no validation callback given, the server
                ' certificate is checked against the host name using the default rules. A failure
                ' is recorded and Connect returns with the state unchanged.
                CType(Me._stream, SslStream).AuthenticateAsClient(Me._host)
            Catch enc As Exception
                Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894356583) + enc.ToString())
                Return
            End Try

        Else
            ' Plain connection to server
            Try
                Me.LogTimestamped(StringTable.GetString(-1894356518))
                Me._stream = Me._client.GetStream()
                Me._stream.ReadTimeout = Me._timeout
            Catch enc As Exception
                Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894356682) + enc.ToString())
                Return
            End Try
        End If

        ' Open a reader that will be used during the connection
        Try
            ' The StreamReader buffers ahead of what it returns, so every later read must go
            ' through this one reader and not the stream directly.
            Me._reader = New StreamReader(Me._stream, System.Text.Encoding.ASCII)
        Catch enc As Exception
            If Me._useSsl Then
                Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894356626) + enc.ToString())
            Else
                Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894356305) + enc.ToString())
            End If
            Return
        End Try

        ' Read server greeting
        Dim response = String.Empty
        ' The greeting must begin with '+' to continue. A missing or negative greeting leaves the
        ' state as it was.
        If (Not Me.ReadStatusLine(response)) Then
            Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894356250) + response)
            Return
        End If

        ' The state is set before login so SetState logs the step. Each of the two login steps
        ' drops back to Disconnected when its reply does not start with '+'.
        Me.SetState(ConnectionState2.Authorization)
        ' Login with username and password
        If (Not Me.SendCommand(StringTable.GetString(-1894356429) + Me._user, response)) Then
            Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894356441) + Me._user + StringTable.GetString(-1894356474) + response)
            Me.SetState(ConnectionState2.Disconnected)
            Return
        End If

        ' MaskPassword hides this command in the log, and the error text below prints asterisks
        ' instead of the password.
        If (Not Me.SendCommand(StringTable.GetString(-1894356365) + Me._password, response)) Then
            Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894356377) + "********" + StringTable.GetString(-1894356410) + Me._user + StringTable.GetString(-1894356474) + response)
            Me.SetState(ConnectionState2.Disconnected)
            Return
        End If

        ' Connected is reached only after the greeting and both login replies begin with '+'.
        Me.SetState(ConnectionState2.Connected)
    End Sub

    ''' <summary>
    ''' Close a socket and disconnect from the remote server
    ''' </summary>
    Public Sub Disconnect()

        Dim reportErrors As Boolean = False

        ' In Disconnected or Closed, no quit command is sent; the leftover objects are just
        ' closed.
        If Me._state = ConnectionState2.Disconnected OrElse Me._state = ConnectionState2.Closed Then

            ' Report the error
            If reportErrors Then
                Dim p As Pop3Client.ReportHandler = Me._reportHandler
                If p IsNot Nothing Then
                    p.Invoke(StringTable.GetString(-1894356045), String.Empty, StringTable.GetString(-1894356062))
                End If
            End If
            ' A Connect that failed part way leaves its client open in this state; release it.
            If Me._reader IsNot Nothing Then Me._reader.Close()
            If Me._stream IsNot Nothing Then Me._stream.Close()
            If Me._client IsNot Nothing Then Me._client.Close()
            Return
        End If

        ' log off
        Try
            Dim errresp As String = String.Empty
            ' The quit reply decides the final state: '+' gives Closed, anything else gives
            ' Disconnected. A Return inside the Try still runs the Finally, so the socket is
            ' closed on both paths.
            If (Me.SendCommand(StringTable.GetString(-1894355995), errresp)) Then
                Me.SetState(ConnectionState2.Closed)
                Return
            End If

            ' Report the error
            If reportErrors Then
                Dim p As Pop3Client.ReportHandler = Me._reportHandler
                If p IsNot Nothing Then
                    p.Invoke(StringTable.GetString(-1894356002), errresp, StringTable.GetString(-1894356023) + errresp)
                End If
            End If

            Me.SetState(ConnectionState2.Disconnected)

        Finally
            ' Close and release the network stream.
            If Me._stream IsNot Nothing Then
                ' Runs on every exit from the Try, including the early Return and exceptions. The
                ' fields keep their references, and the next Connect closes them again before
                ' creating new ones.
                Me._stream.Close()
            End If
            If Me._reader IsNot Nothing Then
                Me._reader.Close()
            End If
            If Me._client IsNot Nothing Then
                Me._client.Close()
            End If
        End Try

    End Sub

#End Region

#Region " Mailbox commands "

    ''' <summary>
    ''' Deletes the message with the supplied number
    ''' </summary>
    Public Function DeleteMessage(msgNr As Integer) As Boolean
        ' Sends the delete command followed by the number. On failure, handlers get the server's
        ' reply as the message and the number in the details.
        Me.ReportStateMismatch(ConnectionState2.Connected)

        Dim response = String.Empty
        If (Not Me.SendCommand(StringTable.GetString(-1894356210) + msgNr.ToString(), response)) Then
            Dim p As Pop3Client.ReportHandler = Me._reportHandler
            If p IsNot Nothing Then
                p.Invoke(StringTable.GetString(-1894356222), response, StringTable.GetString(-1894356116) + msgNr.ToString())
            End If
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns a list of the message numbers in the mailbox
    ''' </summary>
    ''' <param name="idList">List which will receive the message numbers</param>
    Public Function ListMessageNumbers(ByRef idList As List(Of Integer)) As Boolean
        Me.ReportStateMismatch(ConnectionState2.Connected)
        ' The ByRef list is replaced before the command is sent, so the caller gets a new, empty
        ' list even when this returns False.
        idList = New List(Of Integer)()

        Dim response = String.Empty
        If (Not Me.SendCommand(StringTable.GetString(-1894357840), response)) Then
            Dim p As Pop3Client.ReportHandler = Me._reportHandler
            If p IsNot Nothing Then
                p.Invoke(StringTable.GetString(-1894357851), response, StringTable.GetString(-1894357872))
            End If
            Return False
        End If

        Dim msgNr As Integer
        ' Reads until the terminator line. Each line's first space-separated token must be an
        ' integer; for example "3 1200" adds 3. Lines that fail to parse are reported and skipped.
        ' A stream that ends early also ends the loop, with an error recorded by
        ' ReadMultilineLine, yet the method still returns True. Read exceptions such as a timeout
        ' propagate.
        While Me.ReadMultilineLine(response)
            If Integer.TryParse(response.Split(" "c)(0), msgNr) Then
                idList.Add(msgNr)
            Else
                Dim p As Pop3Client.ReportHandler = Me._reportHandler
                If p IsNot Nothing Then
                    p.Invoke(StringTable.GetString(-1894357851), response, StringTable.GetString(-1894357791))
                End If
            End If
        End While

        Me.LogMessage(StringTable.GetString(-1894357966), idList.Count)
        Return True
    End Function

    ''' <summary>
    ''' Retrieves the size of the supplied message
    ''' </summary>
    Public Function GetMessageSize(msgNr As Integer) As Integer
        ' -1 is returned only when an exception is caught, for example Split on a Nothing response
        ' after SendCommand failed. A reply that parses badly yields 0.
        Dim retVal As Integer = -1
        Try
            Me.ReportStateMismatch(ConnectionState2.Connected)

            Dim response = String.Empty
            ' The success flag is ignored; only the reply text is parsed.
            SendCommand(StringTable.GetString(-1894357999) + msgNr.ToString(), response)

            Dim value = 0
            Dim parts = response.Split(" "c)
            ' Expects at least three space-separated tokens, with the size third. A reply "+ 3
            ' 1200" splits into "+", "3" and "1200" and gives 1200. TryParse leaves value at 0
            ' when it fails.
            If (parts.Length < 3) OrElse (Not Integer.TryParse(parts(2), value)) Then
                Dim p As Pop3Client.ReportHandler = Me._reportHandler
                If p IsNot Nothing Then
                    p.Invoke(StringTable.GetString(-1894358011), response, StringTable.GetString(-1894357898))
                End If
            End If

            retVal = value
        Catch ex As Exception
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Returns a list of the message numbers with their texts
    ''' </summary>
    ''' <param name="idList">List which will receive the entries</param>
    Public Function ListMessageNumbers(ByRef idList As List(Of MessageEntry)) As Boolean
        Me.ReportStateMismatch(ConnectionState2.Connected)
        ' The ByRef list is replaced early here too, as in the integer overload.
        idList = New List(Of MessageEntry)()

        Dim response = String.Empty
        If (Not Me.SendCommand(StringTable.GetString(-1894357575), response)) Then
            Dim p As Pop3Client.ReportHandler = Me._reportHandler
            If p IsNot Nothing Then
                p.Invoke(StringTable.GetString(-1894357587), response, StringTable.GetString(-1894357872))
            End If
            Return False
        End If

        Dim value As Integer
        Dim parts As String()
        While Me.ReadMultilineLine(response)

            ' Splits on single spaces. "4 abc" gives entry (4, "abc"), while "4  abc" with two
            ' spaces gives an empty Text. Tokens after the second are ignored.
            parts = response.Split(" "c)
            If parts.Length < 2 Then
                Dim p As Pop3Client.ReportHandler = Me._reportHandler
                If p IsNot Nothing Then
                    p.Invoke(StringTable.GetString(-1894357587), response, StringTable.GetString(-1894357610))
                End If
            ElseIf Not Integer.TryParse(parts(0), value) Then
                Dim p As Pop3Client.ReportHandler = Me._reportHandler
                If p IsNot Nothing Then
                    p.Invoke(StringTable.GetString(-1894357587), response, StringTable.GetString(-1894357528))
                End If
            Else
                idList.Add(New MessageEntry(value, parts(1)))
            End If
        End While

        Me.LogMessage(StringTable.GetString(-1894357709), idList.Count)

        Return True
    End Function

    ''' <summary>
    ''' Returns the message numbers indexed by their keys
    ''' </summary>
    ''' <param name="idList">List which will receive the keys and message numbers</param>
    Public Function ListIndexByKey(ByRef idList As SortedList(Of String, Integer)) As Boolean
        Me.ReportStateMismatch(ConnectionState2.Connected)
        ' The list keeps its keys ordered by the default string comparer.
        idList = New SortedList(Of String, Integer)()

        Dim response = String.Empty
        If (Not Me.SendCommand(StringTable.GetString(-1894357745), response)) Then
            Dim p As Pop3Client.ReportHandler = Me._reportHandler
            If p IsNot Nothing Then
                p.Invoke(StringTable.GetString(-1894357587), response, StringTable.GetString(-1894357872))
            End If
            Return False
        End If

        Dim value As Integer
        Dim parts As String()
        While Me.ReadMultilineLine(response)

            parts = response.Split(" "c)

            If parts.Length < 2 Then
                Dim p As Pop3Client.ReportHandler = Me._reportHandler
                If p IsNot Nothing Then
                    p.Invoke(StringTable.GetString(-1894357587), response, StringTable.GetString(-1894357610))
                End If

            ElseIf Not Integer.TryParse(parts(0), value) Then
                Dim p As Pop3Client.ReportHandler = Me._reportHandler
                If p IsNot Nothing Then
                    p.Invoke(StringTable.GetString(-1894357587), response, StringTable.GetString(-1894357528))
                End If

            Else
                ' SortedList.Add throws ArgumentException for a key already present. Nothing here
                ' catches it, so one duplicate key ends the listing with that exception.
                idList.Add(parts(1), value)
            End If

        End While

        Me.LogMessage(StringTable.GetString(-1894357709), idList.Count)

        Return True
    End Function

    ''' <summary>
    ''' Retrieves the size of the supplied message
    ''' </summary>
    Public Function GetMessageSize(status As MessageEntry) As Integer
        ' Same parsing as the integer overload but without its Try. An exception such as Split on
        ' a Nothing response reaches the caller instead of becoming -1.
        Me.ReportStateMismatch(ConnectionState2.Connected)

        Dim response = String.Empty
        SendCommand(StringTable.GetString(-1894357999) + status.Number.ToString(), response)

        Dim value = 0
        Dim parts = response.Split(" "c)
        If (parts.Length < 3) OrElse (Not Integer.TryParse(parts(2), value)) Then
            Dim p As Pop3Client.ReportHandler = Me._reportHandler
            If p IsNot Nothing Then
                p.Invoke(StringTable.GetString(-1894358011), response, StringTable.GetString(-1894357898))
            End If
        End If

        Return value
    End Function

#End Region

#Region " NOOP & Reset "

    ''' <summary>
    ''' Issues the NOOP command
    ''' </summary>
    Public Function Noop() As Boolean
        ' Returns True only for a '+' reply. On failure, the reply text goes to the report
        ' handlers.
        Me.ReportStateMismatch(ConnectionState2.Connected)

        Dim response As String = String.Empty
        If (Not Me.SendCommand(StringTable.GetString(-1894357760), response)) Then
            Dim p As Pop3Client.ReportHandler = Me._reportHandler
            If p IsNot Nothing Then
                p.Invoke(StringTable.GetString(-1894357760), response, StringTable.GetString(-1894357643))
            End If
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Retrieves the full text of the supplied message
    ''' </summary>
    Public Function RetrieveMessage(msgNr As Integer, ByRef result As String) As Boolean
        ' CheckMessage sends the command for msgNr and checks its first line. Only after a '+'
        ' reply are the following lines read here as the message body.
        If Not Me.CheckMessage(msgNr) Then
            result = Nothing
            Return False
        End If

        Dim response As String = String.Empty
        Dim msgCnt As Integer = 0

        ' The buffer is reused across calls and first sized for 100000 characters. Setting Length
        ' to 0 empties it without freeing that space.
        If Me._captureBuffer Is Nothing Then
            Me._captureBuffer = New StringBuilder(100000)
        Else
            Me._captureBuffer.Length = 0
        End If
        ' Capturing is not switched off after the loop. Later multiline reads from the list
        ' methods also append to this buffer until the next call empties it.
        Me._isCapturing = True

        ' Each line is appended raw, before dot removal and including the terminator line, so
        ' result holds the reply as received. msgCnt counts only the lines before the terminator.
        While Me.ReadMultilineLine(response)
            msgCnt += 1
        End While

        ' If the stream ends before the terminator, the text read so far is still returned with
        ' True.
        result = Me._captureBuffer.ToString()
        Me.LogMessage(StringTable.GetString(-1894357684), msgCnt.ToString(), result.Length)
        Return True
    End Function


    ''' <summary>
    ''' Issues the reset command 
    ''' </summary>
    Public Function Reset() As Boolean
        Me.ReportStateMismatch(ConnectionState2.Connected)

        Dim response As String = String.Empty
        ' Returns the command's own success flag; no report is raised when it fails.
        Return Me.SendCommand(StringTable.GetString(-1894357348), response)

    End Function
#End Region

#Region " Private Helpers "

    ''' <summary>
    ''' Zeroes both outputs first, so any failure leaves them at 0. On a '+' reply, sent and
    ''' received take the second and third space-separated tokens: "+ 5 24000" gives 5 and 24000.
    ''' Integer.Parse throws on a non-numeric or oversized token, and that exception reaches the
    ''' caller.
    ''' </summary>
    Public Function GetMailboxStatus(ByRef sent As Integer, ByRef received As Integer) As Boolean
        Me.ReportStateMismatch(ConnectionState2.Connected)

        Dim response = String.Empty
        sent = 0
        received = 0

        If (Me.SendCommand(StringTable.GetString(-1894357359), response)) Then
            Dim parts = response.Split(" "c)
            If parts.Length < 3 Then
                Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894357366) + response)
                Return False
            End If

            sent = Integer.Parse(parts(1))
            received = Integer.Parse(parts(2))
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns True only when the first reply line starts with '+'. RetrieveMessage relies on this
    ''' call having sent the command whose body it then reads.
    ''' </summary>
    Protected Function CheckMessage(msgNr As Integer) As Boolean
        Me.ReportStateMismatch(ConnectionState2.Connected)

        Dim response As String = String.Empty
        If (Not Me.SendCommand(StringTable.GetString(-1894357458) + msgNr.ToString(), response)) Then
            Dim p As Pop3Client.ReportHandler = Me._reportHandler
            If p IsNot Nothing Then
                p.Invoke(StringTable.GetString(-1894357470), response, StringTable.GetString(-1894357492) + CStr(msgNr))
            End If
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Replaces every occurrence of the password with asterisks before text reaches a log. The
    ''' empty check matters because String.Replace throws on an empty search string.
    ''' </summary>
    Private Function MaskPassword(text As String) As String
        If text Is Nothing OrElse String.IsNullOrEmpty(Me._password) Then Return text
        Return text.Replace(Me._password, "********")
    End Function

    ''' <summary>
    ''' Writes one command line and reads one reply line, returning True only when the reply starts
    ''' with '+'. Any exception, including those rethrown below, is swallowed by the outer Catch;
    ''' resultCode stays 0 and the call returns False. response then holds whatever was read,
    ''' possibly Nothing.
    ''' </summary>
    Private Function SendCommand(cmd As String, ByRef response As String) As Boolean
        Dim resultCode As Integer

        Try
            ' Translate the passed message into ASCII and store it as a byte array.
            Dim sendBytes As Byte() = Encoding.ASCII.GetBytes((cmd + Me._newLine).ToCharArray())
            Dim reenabled As Boolean = False
            ' The command is logged through MaskPassword, so the password text does not appear in
            ' the log.
            Me.LogTimestamped(StringTable.GetString(-1894357413), MaskPassword(cmd))

            ' Send the message to the connected server. 
            Dim retry As Boolean = False
            Try
                _stream.Write(sendBytes, 0, sendBytes.Length)
                If Me._forceDisconnect Then
                    Me._forceDisconnect = False
                    Throw New IOException(StringTable.GetString(-1894303189), New System.Net.Sockets.SocketException(10053))
                End If
            Catch ex As System.IO.IOException
                ' If RetryAfterDisconnect reconnected, it has already resent these bytes on the
                ' new stream, so only Flush follows. Otherwise the exception is rethrown to the
                ' outer Catch.
                retry = Me.RetryAfterDisconnect(ex, cmd, sendBytes)
                If Not retry Then Throw
            End Try
            ' Flushes whichever stream is current, which is the new one after a reconnect.
            _stream.Flush()

            ' Read the response from the server
            response = Nothing
            Try
                ' A read IOException goes to RetryAfterDisconnect, which retries only for the
                ' aborted-connection code. After a reconnect and resend, one more read is made,
                ' and that read gets no further retry.
                response = Me._reader.ReadLine()
            Catch ex As System.IO.IOException
                retry = Me.RetryAfterDisconnect(ex, cmd, sendBytes)
                If retry Then
                    response = Me._reader.ReadLine()
                Else
                    Throw
                End If
            End Try
            ' A Nothing reply records an error. The Length check below then throws on Nothing, and
            ' the outer Catch turns that into False.
            If (response Is Nothing) Then Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894357432))

            Me.LogTimestamped(StringTable.GetString(-1894357095), response)
            resultCode = If((response.Length > 0) AndAlso (response(0) = "+"c), 1, 0)
        Catch ex As Exception
            ' There was a problem sending message 
        End Try

        Return resultCode = 1
    End Function

    ''' <summary>
    ''' Acts only on an IOException whose inner SocketException has code 10053, the Windows sockets
    ''' code for an aborted connection, which _forceDisconnect also simulates. Any other error
    ''' returns False, and the caller rethrows. With AutoReconnect off, the abort is only reported.
    ''' With it on, Connect logs in again and the saved bytes are resent. _isReconnecting lets
    ''' Connect pass its state check and is cleared in Finally even if Connect or the write throws.
    ''' </summary>
    Private Function RetryAfterDisconnect(e As IOException, m As String, sendBytes As Byte()) As Boolean
        If (e.InnerException IsNot Nothing) AndAlso TypeOf e.InnerException Is SocketException Then
            Dim se As SocketException = CType(e.InnerException, SocketException)
            If se.ErrorCode = 10053 Then
                Dim p As Pop3Client.ReportHandler = Me._reportHandler
                If p IsNot Nothing Then
                    p.Invoke(StringTable.GetString(-1894357106), String.Empty, StringTable.GetString(-1894357003))
                End If
                If Me._autoReconnect Then
                    Me._isReconnecting = True
                    Try
                        Me.LogTimestamped(StringTable.GetString(-1894357030))
                        ' True here means only that the resend was written. Connect records its
                        ' failures rather than throwing, so a login that failed inside it still
                        ' reaches the write.
                        Me.Connect()
                        Me.LogTimestamped(StringTable.GetString(-1894357189))
                        Me.LogTimestamped(StringTable.GetString(-1894357413), MaskPassword(m))
                        Me._stream.Write(sendBytes, 0, sendBytes.Length)
                        _stream.Flush()
                        Return True
                    Finally
                        Me._isReconnecting = False
                    End Try
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads one line and returns True only when it starts with '+'. A read exception is swallowed
    ''' and treated like end of stream: an error is recorded and False is returned.
    ''' </summary>
    Protected Function ReadStatusLine(ByRef response As String) As Boolean
        response = Nothing

        Try
            response = Me._reader.ReadLine()
        Catch se As System.Exception
            Dim excError As String = se.Message
        End Try

        If (response Is Nothing) Then
            Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894357242))
            Return False
        End If

        Me.LogTimestamped(StringTable.GetString(-1894357095), response)
        Return (response.Length > 0) AndAlso (response(0) = "+"c)
    End Function

    ''' <summary>
    ''' Reads one line of a multiline reply and returns False at the terminator or at end of stream.
    ''' Unlike ReadStatusLine, it lets read exceptions propagate to the caller.
    ''' </summary>
    Protected Function ReadMultilineLine(ByRef response As String) As Boolean
        response = Nothing
        response = Me._reader.ReadLine()

        If (response Is Nothing) Then
            Me.SetError(StringTable.GetString(-1894356987) + Me._host + StringTable.GetString(-1894357162))
            Return False
        End If

        If (Me._isCapturing) Then
            Me._captureBuffer.Append(response + Me._newLine)
        End If

        ' Among lines starting with a dot, one equal to the terminator text ends the reply; any
        ' other has its first character dropped, so "..abc" becomes ".abc".
        If (response.Length > 0) AndAlso (response(0) = "."c) Then
            If (response = StringTable.GetString(-1894293728)) Then Return False
            response = response.Substring(1, response.Length - 1)
        End If

        Return True
    End Function

#End Region

End Class

''' <summary>
''' An ArrayList with only an empty constructor; like its base, it stores items untyped as Object.
''' </summary>
Public NotInheritable Class ObjectList
    Inherits ArrayList

    Public Sub New()
    End Sub

End Class

#End Region
