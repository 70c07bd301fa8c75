Imports System.Text

''' <summary>
''' A byte buffer for SymmetricCipher: a key, an IV or the data. The cipher sets the sizes its
''' algorithm takes, and GetBytes() gives the bytes cut or padded with zeros to fit them.
''' </summary>
Public NotInheritable Class CryptoBytes

    Private _bytes As Byte()
    Private _maxBytes As Integer = 0
    Private _minBytes As Integer = 0
    Private _stepBytes As Integer = 0

    Public Sub New(ByVal bytes As Byte())
        _bytes = If(bytes, New Byte() {})
    End Sub

    ''' <summary>The text as UTF-8 bytes.</summary>
    Public Sub New(ByVal text As String)
        _bytes = Encoding.UTF8.GetBytes(If(text, String.Empty))
    End Sub

    ''' <summary>The bytes, fitted to the sizes set.</summary>
    Public Function GetBytes() As Byte()
        Dim length As Integer = _bytes.Length
        If _maxBytes > 0 AndAlso length > _maxBytes Then length = _maxBytes
        If _minBytes > 0 AndAlso length < _minBytes Then length = _minBytes
        If _stepBytes > 0 AndAlso (length - _minBytes) Mod _stepBytes <> 0 Then
            length += _stepBytes - (length - _minBytes) Mod _stepBytes
            If _maxBytes > 0 AndAlso length > _maxBytes Then length = _maxBytes
        End If
        If length <> _bytes.Length Then
            Dim fitted(length - 1) As Byte
            Array.Copy(_bytes, fitted, Math.Min(length, _bytes.Length))
            _bytes = fitted
        End If
        Return _bytes
    End Function

    ''' <summary>True when the buffer holds no bytes.</summary>
    Public Function IsEmpty() As Boolean
        Return _bytes.Length = 0
    End Function

    ''' <summary>Sets the step, in bytes, between the legal sizes.</summary>
    Public Sub SetStepBytes(ByVal stepBytes As Integer)
        _stepBytes = stepBytes
    End Sub

    ''' <summary>Sets the largest size in bytes.</summary>
    Public Sub SetMaxBytes(ByVal maxBytes As Integer)
        _maxBytes = maxBytes
    End Sub

    ''' <summary>Sets the largest size in bits.</summary>
    Public Sub SetMaxBits(ByVal maxBits As Integer)
        _maxBytes = maxBits \ 8
    End Sub

    ''' <summary>Sets the smallest size in bytes.</summary>
    Public Sub SetMinBytes(ByVal minBytes As Integer)
        _minBytes = minBytes
    End Sub

End Class
