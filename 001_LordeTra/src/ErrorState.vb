' Holds one error-reporting switch and the last recorded exception, with several other names for
' reading and setting them, plus a routine that turns separated numbers into text. ReportErrors
' starts True. Code that finds it off stores the exception through SetLastException and returns or
' rethrows, and a caller reads the exception later through GetLastException. Each stored exception
' replaces the one before, so only the latest is kept.
Option Explicit On

Public NotInheritable Class ErrorState
    Protected LastException As System.Exception

    ''' <summary>
    ''' Starts True, so errors are shown where they happen until SetReportErrors(False) is called.
    ''' </summary>
    Friend ReportErrors As Boolean = True

    Public Function GetReportErrors() As Boolean
        Try
            Return ReportErrors
        Catch ex As Exception
            ErrorLogger.ShowErrorMessage(ex, String.Empty)
        End Try
    End Function

    Public Sub SetReportErrors(ByVal value As Boolean)
        Try
            ReportErrors = value
        Catch ex As Exception
            ErrorLogger.ShowErrorMessage(ex, String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing until an exception has been recorded.
    ''' </summary>
    Public Function GetLastException() As Exception
        Try
            Return LastException
        Catch ex As Exception
            ErrorLogger.ShowErrorMessage(ex, String.Empty)
        End Try
        Return Nothing
    End Function

    Public Sub SetLastException(ByVal value As Exception)
        Try
            LastException = value
        Catch ex As Exception
            ErrorLogger.ShowErrorMessage(ex, String.Empty)
        End Try
    End Sub

#Region " Other names "

    ' The callers name the ReportErrors switch and the recording of an error in words of their
    ' own. While the switch is on, an error is logged or shown where it happens; while it is off,
    ' it is recorded here and passed on to the caller.

    Friend ReadOnly Property DebugMode() As Boolean
        Get
            Return ReportErrors
        End Get
    End Property

    Friend ReadOnly Property ContinueOnError() As Boolean
        Get
            Return ReportErrors
        End Get
    End Property

    Friend ReadOnly Property LogOnly() As Boolean
        Get
            Return ReportErrors
        End Get
    End Property

    Public Sub SetEnabled(ByVal value As Boolean)
        SetReportErrors(value)
    End Sub

    Public Sub Enable(ByVal value As Boolean)
        SetReportErrors(value)
    End Sub

    ''' <summary>
    ''' HandleException without an argument reads the switch, while the overload with an exception
    ''' records it.
    ''' </summary>
    Public Function HandleException() As Boolean
        Return ReportErrors
    End Function

    Public Sub HandleException(ByVal ex As Exception)
        SetLastException(ex)
    End Sub

    Public Sub Handle(ByVal ex As Exception)
        SetLastException(ex)
    End Sub

    Public Sub AppException(ByVal ex As Exception)
        SetLastException(ex)
    End Sub

#End Region

#Region " String Functions "

    ''' <summary>
    ''' Each number n becomes the character with code CInt((n + 100) * 2 / 20), that is, (n + 100) /
    ''' 10 rounded. 550 gives code 65, and 555 gives 65.5, which CInt rounds to the even 66. An
    ''' empty value returns String.Empty, and Nothing fails on value.Length.
    ''' </summary>
    Public Function TransformText(ByVal value As String) As Object
        'Name: TransformText
        'Purpose: Turns a list of separated numbers into text,
        'one character for each number.

        Dim lastStart As Integer
        Dim result As Object
        Dim start As Integer
        Dim decoded As String = String.Empty
        lastStart = 0
        start = 0
        Dim digits As String
        Dim position As Integer = 0
        digits = String.Empty
        result = String.Empty
        Dim separatorPos As Integer
        Dim lastChar As String
        Dim k As Integer
        Dim charText As String
        Dim k2 As Integer
        Dim charText2 As String
        Dim k3 As Integer
        For position = 1 To value.Length
            If position = value.Length Then
                Exit For
            End If
            separatorPos = 0
            ' InStr is 1-based and returns 0 when no separator is found from position onward.
            ' position is moved to the separator, so the next pass of the loop starts just after
            ' it.
            separatorPos = InStr(position, value, StringTable.GetString(-1894315472), CompareMethod.Binary)
            start = position
            ' start is the 0-based index of the token's first character, for use with value(k).
            start = start - 1
            position = separatorPos
            ' With no separator left, the rest of the string from start is the last number, and
            ' decoding ends here.
            If position = 0 Then
                For k = start To value.Length
                    If k = value.Length Then
                        Exit For
                    End If
                    digits &= value(k)
                Next
                lastChar = String.Empty
                digits = CStr(CDbl(digits) + 100)
                digits = CStr(CDbl(digits) * 2)
                digits = CStr(CDbl(digits) / 20)
                lastChar = CStr(Chr(CInt(digits)))
                decoded &= lastChar
                result = decoded
                Exit For
            End If
            ' Later tokens are read from start up to, but not including, the separator, whose
            ' 0-based index is separatorPos after the decrement.
            If start > lastStart Then
                separatorPos = separatorPos - 1
                For k2 = start To separatorPos
                    If k2 = separatorPos Then
                        Exit For
                    End If
                    digits &= value(k2)
                Next
                digits = CStr(CDbl(digits) + 100)
                digits = CStr(CDbl(digits) * 2)
                digits = CStr(CDbl(digits) / 20)
                charText = CStr(Chr(CInt(digits)))
                digits = String.Empty
                decoded &= charText
                result = decoded
            Else
                ' The first token, where start and lastStart are both 0, is read from index 0. For
                ' 550, a one-character separator and 660, this pass gives code 65; position
                ' becomes 4, the next pass starts at 5 with start 4 and no separator left, and 660
                ' gives code 76.
                lastStart = start
                separatorPos = separatorPos - 1
                For k3 = 0 To separatorPos
                    If k3 = separatorPos Then
                        Exit For
                    End If
                    digits &= value(k3)
                Next
                digits = CStr(CDbl(digits) + 100)
                digits = CStr(CDbl(digits) * 2)
                digits = CStr(CDbl(digits) / 20)
                charText2 = CStr(Chr(CInt(digits)))
                digits = String.Empty
                decoded &= charText2
                result = decoded
            End If
        Next
        Return result
    End Function

#End Region 'String methods

End Class 'ErrorState
