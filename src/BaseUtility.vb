Namespace Global.VBLibraries.Utils

    ''' <summary>
    ''' Small helpers shared by the form files. This is a Module, so files that import
    ''' VBLibraries.Utils can call RemoveSpace, IsHexadecimalString and isNumber unqualified.
    ''' </summary>
    Public Module BaseUtility

        Public Class Time

            ''' <summary>
            ''' Blocks the calling thread for the given number of milliseconds. Messages are not
            ''' pumped meanwhile, so on the UI thread the form does not respond until it returns.
            ''' </summary>
            Public Shared Sub Wait(ByVal ms As Integer)
                If ms > 0 Then System.Threading.Thread.Sleep(ms)
            End Sub

            ''' <summary>
            ''' Milliseconds from the system's monotonic clock (the Stopwatch timestamp). It never
            ''' goes back and is never negative, so differences and "+ 10000" deadlines are safe.
            ''' </summary>
            Public Shared Function GetTickCount() As ULong
                Return CULng(Stopwatch.GetTimestamp()) * 1000UL \ CULng(Stopwatch.Frequency)
            End Function

            ''' <summary>
            ''' The computer's local time as "HH:mm:ss.fff", put before each log line.
            ''' </summary>
            Public Shared Function DisplayComputerTime() As String
                Return DateTime.Now.ToString("HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture)
            End Function

        End Class

        Public Class Convert

            ''' <summary>
            ''' "0A1B" gives {&amp;H0A, &amp;H1B}. Digits are paired from the left; with an odd count
            ''' the last digit makes a byte of its own ("0A1" gives {&amp;H0A, &amp;H01}). The text
            ''' must hold hexadecimal digits only (see IsHexadecimalString).
            ''' </summary>
            Public Shared Function StringOfHexToByteArray(ByVal hex As String) As Byte()
                Dim result((hex.Length + 1) \ 2 - 1) As Byte
                For i As Integer = 0 To result.Length - 1
                    result(i) = System.Convert.ToByte(hex.Substring(i * 2, Math.Min(2, hex.Length - i * 2)), 16)
                Next
                Return result
            End Function

        End Class

        ''' <summary>
        ''' Removes every space: "0A 1B" gives "0A1B".
        ''' </summary>
        Public Function RemoveSpace(ByVal s As String) As String
            Return s.Replace(" ", "")
        End Function

        ''' <summary>
        ''' True when the text is not empty and every character is 0-9, A-F or a-f.
        ''' </summary>
        Public Function IsHexadecimalString(ByVal s As String) As Boolean
            If String.IsNullOrEmpty(s) Then Return False
            For Each c As Char In s
                If Not Uri.IsHexDigit(c) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' True when s reads as a number (current culture, as CSng reads it) that lies in
        ''' [min, max].
        ''' </summary>
        Public Function isNumber(ByVal s As String, ByVal min As Double, ByVal max As Double) As Boolean
            Dim value As Double
            If Not Double.TryParse(s, value) Then Return False
            Return value >= min AndAlso value <= max
        End Function

    End Module

End Namespace
