''' <summary>
''' FPGA map 0 (configuration) registers.
''' </summary>
Public Class PB_Map

    Public Enum PBRegister As Byte
        PushPC = &H6                        'Push-button line of the PC: 1 presses, 0 releases
    End Enum

End Class
