''' <summary>
''' A Plug and Play device as listed by WMI (Win32_PnPEntity).
''' </summary>
Public Class Device

    Public Property PNPDeviceID As String

    ''' <summary>
    ''' The PnP devices that report a problem (ConfigManagerErrorCode other than 0), read through
    ''' WMI. Where WMI is not available (Mono) this throws.
    ''' </summary>
    Public Shared Function GetNonWorkingDevices() As List(Of Device)
        Dim devices As New List(Of Device)
        Using searcher As New System.Management.ManagementObjectSearcher("SELECT PNPDeviceID FROM Win32_PnPEntity WHERE ConfigManagerErrorCode <> 0")
            For Each entity As System.Management.ManagementObject In searcher.Get()
                devices.Add(New Device With {.PNPDeviceID = CStr(entity("PNPDeviceID"))})
            Next
        End Using
        Return devices
    End Function

End Class
