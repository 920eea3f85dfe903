''' <summary>
''' Reads the .ini file of an application update package. Lines are "Key=Value"; keys are matched
''' without regard to case, blank lines, [section] lines and lines starting with ";" or "#" are
''' skipped. Example:
'''   HardwareType=SHARE2U
'''   ApplicationFirmwareFile=StreamerApp
'''   EDIDFile=edid.bin
'''   ScriptFile=StreamerApp.sh
''' The file names are relative to the folder of the .ini file.
''' </summary>
Public Class IniFileWrapper

    Public Enum DeviceType As Integer
        SHARE1
        SHARE2
        SHARE2U
        CAM300
    End Enum

    Private ReadOnly _values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Reads the whole file. Throws if it cannot be read or HardwareType is missing or unknown.
    ''' </summary>
    Public Sub New(ByVal iniPath As String)
        For Each rawLine As String In System.IO.File.ReadAllLines(iniPath)
            Dim line As String = rawLine.Trim()
            Dim eq As Integer = line.IndexOf("="c)
            If line = "" OrElse line.StartsWith(";") OrElse line.StartsWith("#") OrElse line.StartsWith("[") OrElse eq < 1 Then Continue For
            _values(line.Substring(0, eq).Trim()) = line.Substring(eq + 1).Trim()
        Next
        HardwareType = CType([Enum].Parse(GetType(DeviceType), Value("HardwareType"), True), DeviceType)
    End Sub

    Public ReadOnly Property HardwareType As DeviceType

    Public ReadOnly Property ApplicationFirmwareFile As String
        Get
            Return Value("ApplicationFirmwareFile")
        End Get
    End Property

    Public ReadOnly Property EDIDFile As String
        Get
            Return Value("EDIDFile")
        End Get
    End Property

    Public ReadOnly Property ScriptFile As String
        Get
            Return Value("ScriptFile")
        End Get
    End Property

    ' The value of a key, or "" when the file does not have it.
    Private Function Value(ByVal key As String) As String
        Dim result As String = ""
        _values.TryGetValue(key, result)
        Return result
    End Function

End Class
