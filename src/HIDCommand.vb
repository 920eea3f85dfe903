' Builds the byte packets a host sends to the device over HID and checks the replies, together
' with the register numbers, flash layouts, I2C addresses and video line rates that callers put
' into those packets. Every Build method allocates a new array in _Primitive and fills the same
' header: byte 0 is the next message id, byte 1 a Command code, byte 2 the count of bytes that
' follow, then the payload. It returns that same array for the caller to send. ParseDeviceAnswer
' checks a reply against whatever _Primitive last held, so on one instance each request must be
' built, sent and parsed before the next Build call, and a call to clear in between makes any
' reply fail. GetFrameRate is a standalone shared helper that turns a measured line count and line
' rate into a frame rate.
Imports VB = Microsoft.VisualBasic
''' <summary>
''' Holds two pieces of mutable per-instance state, the message id counter and the last built
''' packet. Nothing here synchronizes access to them, so one instance serves one request and reply
''' exchange at a time.
''' </summary>
Public Class HIDCommand

    Public Enum DeviceVendorID As Integer
        SYRILIA = &H2997
        POLYCOM = &H95D
    End Enum

    ''' <summary>
    ''' These values identify devices, but they are not consecutive: &amp;H11 is absent and the last
    ''' entry is far larger than the rest. Code must not use them as array indices.
    ''' </summary>
    Public Enum DeviceType As Integer
        DEXTERA_DVIUSB = &H1                'Dexteradock (CTI project)
        VIDYO_DVIUSB = &H2                  'Vidyo Dock (CTI project)
        VIDYO_DUAL_DVIUSB = &H3             'Dual Vidyo Dock
        DEXTERA_4K2USB3 = &H4               'Dexteradock 2USB3 (4K2USB (REV 1) project)
        VIDYO_4K2USB3 = &H5                 'Vidyo Dock 2USB3 (4K2USB (REV2) project)
        DEXTERA_QUIK_HD = &H6               'Dexteradock QUIK_HD (QUIK_HD project)
        VIDYO_HD2USB2 = &H7                 'Vidyo HD2USB2 (CTI project)
        SPIRENT_4K2USB3 = &H8               'Spirent (4K2USB (REV2) project)
        DEXTERA_VGA2USB3 = &H9              'VGA2USB3 (VGA2USB3 project)
        VIDYO_VGA2USB3 = &HA                'VGA2USB3 (VGA2USB3 project)
        DEXTERA_SDI2USB3 = &HB              'SDI2USB3 (SDI2USB3 project)
        SPIRENT_CHROMATIC = &HC             'CHROMATIC (CHROMATIC project)
        DEXTERA_SHARE_DUAL_VIDEO = &HD      'SHARE (CAMERAAPP project)	
        DEXTERA_SHARE_SINGLE_VIDEO = &HE    'CAMERAAPP project REV1
        DEXTERA_SHARE_SINGLE_VIDEO_REV2 = &HF
        DEXTERA_HD2USB3 = &H10              'CAMERAAPP project
        RNI_AV_BROADCASTER = &H12           'AV Broadcaster (CTI project)
        DEXTERA_SHARE_2U = &H13             '2U Share
        DEXTERA_SHARE1_REV2 = &H14
        DEXTERA_CAM300 = &H15
        DEXTERA_CAM200 = &H16
        DEXTERA_QUIK_SDI = &H17             'Quik SDI
        POLYCOM = &H9203                    'Polycom
    End Enum

    ''' <summary>
    ''' Codes start at FX3_FIRST_COMMAND_SET (&amp;HE0), which keeps them apart from the
    ''' low-numbered Command values carried in byte 1 of a packet.
    ''' </summary>
    Public Enum FX3Command As Integer
        FX3_FIRST_COMMAND_SET = &HE0        'to detect FX3 commands
        FX3_CMD_SAVE_FACTORY = &HE1
        FX3_CMD_CURRENT_INPUT = &HE2
        FX3_CMD_SWAP_INPUT2 = &HE8
        FX3_CMD_ENABLE_TIMECODE = &HE9
        FX3_CMD_SET_RTC_TIME = &HEA
        FX3_CMD_REMOTE_INFO = &HEB
        FX3_CMD_UART_LAYOUT = &HEC
        FX3_CMD_UART_BAUD_RATE = &HED
        FX3_CMD_PIP_SWAP = &HEE
        FX3_CMD_PIP_MODE = &HEF
        FX3_CMD_SAVE_CONFIG = &HF0
        FX3_CMD_PIP1_RIGHT = &HF1
        FX3_CMD_PIP1_LEFT = &HF2
        FX3_CMD_PIP1_DOWN = &HF3
        FX3_CMD_PIP1_UP = &HF4
        FX3_CMD_PIP0_RIGHT = &HF5
        FX3_CMD_PIP0_LEFT = &HF6
        FX3_CMD_PIP0_DOWN = &HF7
        FX3_CMD_PIP0_UP = &HF8
        FX3_CMD_SET_ANALOG_INPUT = &HF9
        FX3_CMD_SET_DMA_AUDIO = &HFA
        FX3_CMD_SET_DMA_VIDEO = &HFB
        FX3_CMD_LOW_POWER = &HFC
        FX3_CMD_PROGB = &HFD
    End Enum

    ''' <summary>
    ''' These are the register numbers passed as the Register byte of BuildGetFX3Register and
    ''' BuildSetFX3Register. Quantities wider than a byte are split over paired MSB and LSB
    ''' registers, and each half is fetched by its own request.
    ''' </summary>
    Public Enum FX3Register As Integer
        VersionMajor = &H0
        VersionMinor = &H1
        SPIType = &H2
        FPGAVersion = &H3
        GeneralRegister = &H4
        REG_WIDTH_MSB = &H5
        REG_WIDTH_LSB = &H6
        REG_HEIGHT_MSB = &H7
        REG_HEIGHT_LSB = &H8
        REG_FRAME_RATE_MSB = &H9
        REG_FRAME_RATE_LSB = &HA
        REG_VIDEO_GENERAL = &HB
        EDID_VERSION = &HC
        REG_STATUS = &HD
        REG_WIDTH_MSB_2 = &HE                               ' Obsolete special : used to acces 2 values by reading 3 registers
        REG_WIDTH_LSB_2 = &HF                               ' Obsolete special : used to acces 2 values by reading 3 registers
        REG_HEIGHT_MSB_2 = &H10
        REG_HEIGHT_LSB_2 = &H11
        REG_FRAME_RATE_MSB_2 = &H12
        REG_FRAME_RATE_LSB_2 = &H13
        REG_VIDEO_GENERAL_2 = &H14
        REG_STREAMERAPP_MAJOR = &H15
        REG_STREAMERAPP_MINOR = &H16
        REG_STREAMERAPP_BUILD = &H17
        REG_IMX6_MODULE = &H18                              ' Detect  iMX6 module, 1 if detect, 0 otherwise
        REG_GET_GPIF_STATE = &H19
        REG_GET_GPIF_STATE_RETURN = &H1A
        REG_RESET_MEMORY = &H1B
        REG_DEBUG_A = &H1C
        REG_DEBUG_B = &H1D
        REG_FLOW_CTRL = &H1E                                ' view276 register used to optimize the codec configuration
        REG_LINE_RATE_MSB = &H1F
        REG_LINE_RATE = &H20                                'ADV7611 read 16 most signifiant bit of the line rate. real line rate = value* 9 / 80  (kHz)
        REG_LINE_RATE_LSB = &H21
        REG_UVC_FRAMERATE_1 = &H22
        REG_UVC_FRAMERATE_2 = &H23
        REG_UVC_FRAMERATE_3 = &H24
        REG_UVC_FRAMERATE_4 = &H25
        REG_UVC_PIX_FORMAT = &H26
        REG_UVC_FRAME = &H27                                'UVC Frame counter is MSB[7:0] | LSB[15:0]
        REG_NO_INPUT_COLOR = &H28
        REG_AUDIO_SELECTOR = &H29
        REG_USB_PHY_ERR_MSB = &H2A
        REG_USB_PHY_ERR_LSB = &H2B
        REG_USB_LINK_ERR_MSB = &H2C
        REG_USB_LINK_ERR_LSB = &H2D
        REG_USB_PHY_ERR_CNT_MSB = &H2E
        REG_USB_PHY_ERR_CNT_LSB = &H2F
        REG_USB_LINK_ERR_CNT_MSB = &H30
        REG_USB_LINK_ERR_CNT_LSB = &H31
        REG_USB_PHY_TRAIN_MSB = &H32
        REG_USB_PHY_TRAIN_LSB = &H33
        REG_USB_PHY_CRC32_MSB = &H34
        REG_USB_PHY_CRC32_LSB = &H35
        REG_USB_PHY_CRC16_MSB = &H36
        REG_USB_PHY_CRC16_LSB = &H37
        REG_USB_PHY_CRC5_MSB = &H38
        REG_USB_PHY_CRC5_LSB = &H39
        REG_USB_PHY_DISP_MSB = &H3A
        REG_USB_PHY_DISP_LSB = &H3B
        REG_USB_PHY_UFW_MSB = &H3C
        REG_USB_PHY_UFW_LSB = &H3D
        REG_USB_PHY_OFW_MSB = &H3E
        REG_USB_PHY_OFW_LSB = &H3F
        REG_USB_PHY_DECODE_MSB = &H40
        REG_USB_PHY_DECODE_LSB = &H41
        REG_USB_LNK_14_MSB = &H42
        REG_USB_LNK_14_LSB = &H43
        REG_USB_LNK_13_MSB = &H44
        REG_USB_LNK_13_LSB = &H45
        REG_USB_LNK_12_MSB = &H46
        REG_USB_LNK_12_LSB = &H47
        REG_USB_LNK_11_MSB = &H48
        REG_USB_LNK_11_LSB = &H49
        REG_USB_LNK_10_MSB = &H4A
        REG_USB_LNK_10_LSB = &H4B
        REG_USB_LNK_9_MSB = &H4C
        REG_USB_LNK_9_LSB = &H4D
        REG_USB_LNK_8_MSB = &H4E
        REG_USB_LNK_8_LSB = &H4F                            'USB Link Status register as defined in the USB 2.0 TRM (Table 4-38)
        REG_USB_LNK_7_MSB = &H50
        REG_USB_LNK_7_LSB = &H51
        REG_USB_LNK_6_MSB = &H52
        REG_USB_LNK_6_LSB = &H53
        REG_USB_LNK_5_MSB = &H54
        REG_USB_LNK_5_LSB = &H55
        REG_USB_LNK_4_MSB = &H56
        REG_USB_LNK_4_LSB = &H57
        REG_USB_LNK_3_MSB = &H58
        REG_USB_LNK_3_LSB = &H59
        REG_USB_LNK_2_MSB = &H5A
        REG_USB_LNK_2_LSB = &H5B
        REG_USB_LNK_1_MSB = &H5C
        REG_USB_LNK_1_LSB = &H5D
        REG_USB_LNK_0_MSB = &H5E
        REG_USB_LNK_0_LSB = &H5F
        REG_SERIAL_NUMBER_1 = &H60
        REG_SERIAL_NUMBER_2 = &H61
        REG_SERIAL_NUMBER_3 = &H62
        REG_SERIAL_NUMBER_4 = &H63
        REG_SELECTED_ANALOG_INPUT = &H64                    'Analog input (used by VGA2USB3 and 4K2USB V2) used before analog input exist in views
        REG_DEVICE_ID = &H65                                'Store the selected device I.D.
        REG_UART_READ_ID = &H66                             'UART Read Id : set it to corresponding UART receive Id and access to following register
        REG_UART_READ_SIZE = &H67
        REG_UART_BYTE_0 = &H68
        REG_UART_BYTE_1 = &H69
        REG_UART_BYTE_2 = &H6A
        REG_UART_BYTE_3 = &H6B
        REG_UART_BYTE_4 = &H6C
        REG_UART_BYTE_5 = &H6D
        REG_UART_BYTE_6 = &H6E
        REG_UART_BYTE_7 = &H6F
        REG_UART_BYTE_8 = &H70
        REG_UART_BYTE_9 = &H71
        REG_UART_BYTE_10 = &H72
        REG_UART_BYTE_11 = &H73
        REG_UART_BYTE_12 = &H74
        REG_UART_BYTE_13 = &H75
        REG_UART_BYTE_14 = &H76
        REG_UART_BYTE_15 = &H77
        REG_PIP_LAYOUT = &H78                               '0 PIP Layout : allow to Display / Hide PIP0 and PIP1 window , Bit[0] : PIP0Disabled Bit[1] PIP1 Disabled , bit 2 0 full screen, 1 half screen
        REG_PIP0_TOP_PIX_LSB = &H79                         'PIP0 : top left coordinate , window size selection
        REG_PIP0_TOP_PIX_MSB = &H7A
        REG_PIP0_TOP_LINE_LSB = &H7B
        REG_PIP0_TOP_LINE_MSB = &H7C
        REG_PIP0_BOT_PIX_LSB = &H7D                         'PIP0 : bottom righ coordinate , window size selection
        REG_PIP0_BOT_PIX_MSB = &H7E
        REG_PIP0_BOT_LINE_LSB = &H7F
        REG_PIP0_BOT_LINE_MSB = &H80
        REG_PIP1_TOP_PIX_LSB = &H81
        REG_PIP1_TOP_PIX_MSB = &H82
        REG_PIP1_TOP_LINE_LSB = &H83
        REG_PIP1_TOP_LINE_MSB = &H84
        REG_PIP1_BOT_PIX_LSB = &H85
        REG_PIP1_BOT_PIX_MSB = &H86
        REG_PIP1_BOT_LINE_LSB = &H87
        REG_PIP1_BOT_LINE_MSB = &H88
        REG_KEYPAD_VERSION = &H89
        REG_RTC_SECOND = &H8A
        REG_RTC_MINUTE = &H8B
        REG_RTC_HOUR = &H8C
        REG_RTC_DAY = &H8D
        REG_RTC_MONTH = &H8E
        REG_RTC_YEAR = &H8F
        REG_IP_ADDR_0 = &H90
        REG_IP_ADDR_1 = &H91
        REG_IP_ADDR_2 = &H92
        REG_IP_ADDR_3 = &H93
        REG_MAC_ADDR_0 = &H94
        REG_MAC_ADDR_1 = &H95
        REG_MAC_ADDR_2 = &H96
        REG_MAC_ADDR_3 = &H97
        REG_MAC_ADDR_4 = &H98
        REG_MAC_ADDR_5 = &H99
    End Enum

    ''' <summary>
    ''' This is the highest status byte ParseDeviceAnswer accepts from the device, and it equals
    ''' HID_FPGA_NOT_CONFIGURED. A reply status of 13 or more is reported as
    ''' HID_NO_RESPONSE_OR_INVALID instead of being cast.
    ''' </summary>
    Public Const MAXIMUM_FX3_ERROR_CODE As Byte = 12
    ''' <summary>
    ''' The M25P40 EDID region (start &amp;H7FF00, size &amp;H100) ends exactly at &amp;H7FFFF, the
    ''' last byte of this &amp;H80000-byte span.
    ''' </summary>
    Public Const SIZE_SPI_EEPROM As ULong = &H80000

    ''' <summary>
    ''' Sent as byte 3 of the SPI packets. The UART, descriptor and SDI builders put SPI_EEPROM_PORT
    ''' (0) in that same slot.
    ''' </summary>
    Public Enum SPIPortSelect As Integer
        SPI_EEPROM_PORT = 0
        SPI_FPGA_PORT = 1
    End Enum

    ''' <summary>
    ''' This tag is stored in SPIEPROMLocation.Dextination. FPGA2 appears only in the W25Q16 layout.
    ''' </summary>
    Public Enum SPILocationDesc As Integer
        FX3
        FPGA
        EDID
        FPGA2
    End Enum

    ''' <summary>
    ''' Selects one of three flash layouts. Each layout has its own FX3, FPGA and EDID constant
    ''' group below, and only W25Q16 adds an FPGA2 group.
    ''' </summary>
    Public Enum EEPROM As Integer
        M25P40
        M25P80
        W25Q16
    End Enum
    'Byte for the UART (CPLD clock speed is 12MHz)
    Public Const MAXIMUM_UART_WRITE_SIZE As Byte = 50 ' 59^=count proto header +4
    Public Const MAXIMUM_UART_READ_SIZE As Byte = 50
    'in Millisecond
    Public Const MAXIMUM_UART_TIMEOUT As Integer = 10000

    ''' <summary>
    ''' Values 0 to 12 are status bytes the device places at byte 3 of its reply.
    ''' HID_NO_RESPONSE_OR_INVALID is what ParseDeviceAnswer returns itself for a short, mismatched
    ''' or out-of-range reply.
    ''' </summary>
    Public Enum ErrorCode As Integer
        HID_ACK = 0
        HID_BUSY = 1
        HID_BAD_CMD_NUM = 2
        HID_BAD_LENGTH = 3
        HID_BAD_ADDR = 4
        HID_TOO_BAD = 5
        HID_BAD_DATA_LENGTH = 6
        HID_SPI_FAIL = 7
        HID_I2C_NO_ANSWER = 8
        HID_I2C_COMM_FAILED = 9
        HID_NOT_SUPPORTED = 10
        HID_REG_ACCES_NOT_SUPPORTED = 11
        HID_FPGA_NOT_CONFIGURED = 12
        HID_NO_RESPONSE_OR_INVALID = 13
        HID_PC_EXCEPTION = 14
    End Enum

    ''' <summary>
    ''' Written to byte 1 of each request. The device must echo the same value at byte 1 of its
    ''' reply for ParseDeviceAnswer to accept it.
    ''' </summary>
    Public Enum Command As Integer
        HID_I2C_WR_CMD = 0
        HID_I2C_RD_CMD = 1
        HID_SPI_WR_CMD = 2
        HID_SPI_RD_CMD = 3
        HID_SPI_ERASE_CMD = 4
        HID_SET_BOOT_CMD = 5
        HID_FPGA_WR_CMD = 6
        HID_FPGA_RD_CMD = 7
        HID_DEBUG_WR = 8
        HID_DEBUG_RD = 9
        HID_UART_WR = 10
        HID_UART_RD = 11
        HID_SDI_WR_CMD = 12
        HID_SDI_RD_CMD = 13
        HID_DESCR_WR_CMD = 14
        HID_DESCR_RD_CMD = 15
        HID_SPI_ERASE_WIP_CMD = 16
    End Enum
    'Byte for SPI eeprom
    Public Const MAXIMUM_SPI_READ_SIZE As Byte = 59          'Bytes for SPI read data (SPI data read = 3 header bytes +Number of data bytes) 
    ''' <summary>
    ''' BuildWriteSPIEEPROMFX3 adds 7 header bytes, so 56 data bytes make a 63-byte packet. That
    ''' builder does not clamp, and larger Data simply gives a longer packet.
    ''' </summary>
    Public Const MAXIMUM_SPI_WRITE_SIZE As Byte = 56         'Bytes for SPI write data (SPI data write = 6 header bytes +Number of data bytes) 

    'Bytes for FPGA data transfer (2 header bytes + Number of data bytes)
    Public Const MAXIMUM_FPGA_READ_SIZE As Byte = 58
    Public Const MAXIMUM_FPGA_WRITE_SIZE As Byte = 59

    ''' <summary>
    ''' SPIEPROMLocation multiplies FirstPage by this to get LocationStartAddress, e.g. page 768 ×
    ''' &amp;H100 = &amp;H30000.
    ''' </summary>
    Public Const EEPROM_FX3_BYTE_PER_PAGE As ULong = &H100

    ''' <summary>
    ''' Pages 0..767 at &amp;H100 bytes each span &amp;H30000 bytes. That equals sectors 0..2 at the
    ''' &amp;H10000 sector size used by the EDID_SECTOR_SIZE constants, and equals M25P40_FX3_SIZE.
    ''' </summary>
    Public Const M25P40_FX3_FIRST_PAGE As ULong = 0
    Public Const M25P40_FX3_LAST_PAGE As ULong = 767                        'page can be write by FX3 with the same SPI port than FX3
    Public Const M25P40_FX3_FIRST_SECTOR As ULong = 0
    Public Const M25P40_FX3_LAST_SECTOR As ULong = 2
    Public Const M25P40_FX3_SIZE As ULong = &H30000                         'Conventional bitstrem size with no blue screen (old size 00x1C7400)
    Public Const M25P40_FX3_START_ADDRESS As ULong = &H0                    'Address of the first configuration byte 

    ''' <summary>
    ''' Sectors 3..6 are four &amp;H10000 sectors, matching M25P40_FPGA_SIZE &amp;H40000. The region
    ''' begins at &amp;H30000, which is sector 3 × &amp;H10000.
    ''' </summary>
    Public Const M25P40_FPGA_FIRST_PAGE As ULong = 768
    Public Const M25P40_FPGA_LAST_PAGE As ULong = 1792                      'Page only written by DSP can exist between FX3 , FPGA region
    Public Const M25P40_FPGA_SIZE As ULong = &H40000
    Public Const M25P40_FPGA_FIRST_SECTOR As ULong = 3
    Public Const M25P40_FPGA_LAST_SECTOR As ULong = 6
    Public Const M25P40_FPGA_START_ADDRESS As ULong = &H30000               'Address of the first configuration byte

    ''' <summary>
    ''' From this first page, LocationStartAddress becomes &amp;H701 × &amp;H100 = &amp;H70100,
    ''' which differs from M25P40_EDID_START_ADDRESS &amp;H7FF00. The &amp;H100 bytes of data fill
    ''' the end of sector 7.
    ''' </summary>
    Public Const M25P40_EDID_FIRST_PAGE As ULong = &H701                    'can only be written by FX3FW with the same SPI port than  FX3
    Public Const M25P40_EDID_LAST_PAGE As ULong = &H7FF                     ' 2047 
    Public Const M25P40_EDID_SIZE As ULong = &H100
    Public Const M25P40_EDID_SECTOR_SIZE As ULong = &H10000
    Public Const M25P40_EDID_FIRST_SECTOR As ULong = 7
    Public Const M25P40_EDID_LAST_SECTOR As ULong = 7
    Public Const M25P40_EDID_START_ADDRESS As ULong = &H7FF00               'Address of the first configuration byte    

    ''' <summary>
    ''' Same FX3 region as the M25P40 layout: pages 0..767, sectors 0..2, &amp;H30000 bytes from
    ''' address 0.
    ''' </summary>
    Public Const M25P80_FX3_FIRST_PAGE As ULong = 0
    Public Const M25P80_FX3_LAST_PAGE As ULong = 767                        'page can be write by FX3 with the same SPI port than FX3
    Public Const M25P80_FX3_FIRST_SECTOR As ULong = 0
    Public Const M25P80_FX3_LAST_SECTOR As ULong = 2
    Public Const M25P80_FX3_SIZE As ULong = &H30000                         'Conventional bitstrem size with no blue screen (old size 00x1C7400)
    Public Const M25P80_FX3_START_ADDRESS As ULong = &H0                    'Address of the first configuration byte 

    ''' <summary>
    ''' Sectors 3..13 are eleven &amp;H10000 sectors, which equals M25P80_FPGA_SIZE &amp;HB0000
    ''' starting at &amp;H30000.
    ''' </summary>
    Public Const M25P80_FPGA_FIRST_PAGE As ULong = 768
    Public Const M25P80_FPGA_LAST_PAGE As ULong = 3584                      'Page only written by DSP can exist between FX3 , FPGA region
    Public Const M25P80_FPGA_SIZE As ULong = &HB0000
    Public Const M25P80_FPGA_FIRST_SECTOR As ULong = 3
    Public Const M25P80_FPGA_LAST_SECTOR As ULong = 13
    Public Const M25P80_FPGA_START_ADDRESS As ULong = &H30000               'Address of the first configuration byte

    ''' <summary>
    ''' &amp;H200 bytes from &amp;HFEF00 end at &amp;HFF0FF, inside sector 15
    ''' (&amp;HF0000..&amp;HFFFFF), the only sector this region names.
    ''' </summary>
    Public Const M25P80_EDID_FIRST_PAGE As ULong = &HE01                    'can only be written by FX3FW with the same SPI port than  FX3
    Public Const M25P80_EDID_LAST_PAGE As ULong = &HFFF
    Public Const M25P80_EDID_SIZE As ULong = &H200
    Public Const M25P80_EDID_SECTOR_SIZE As ULong = &H10000
    Public Const M25P80_EDID_FIRST_SECTOR As ULong = 15
    Public Const M25P80_EDID_LAST_SECTOR As ULong = 15
    Public Const M25P80_EDID_START_ADDRESS As ULong = &HFEF00               'Address of the first configuration byte   

    ''' <summary>
    ''' &amp;H100000 bytes make 16 sectors of &amp;H10000, numbered 0..15.
    ''' </summary>
    Public Const M25P80_SIZE As ULong = &H100000
    Public Const M25P80_FIRST_SECTOR As ULong = 0
    Public Const M25P80_LAST_SECTOR As ULong = 15
    Public Const M25P80_TOTAL_SECTOR As ULong = 16

    ''' <summary>
    ''' Same FX3 region as the other two layouts, so the FX3 part of the flash is laid out
    ''' identically on all three chips.
    ''' </summary>
    Public Const W25Q16_FX3_FIRST_PAGE As ULong = 0
    Public Const W25Q16_FX3_LAST_PAGE As ULong = 767                        'page can be write by FX3 with the same SPI port than FX3
    Public Const W25Q16_FX3_FIRST_SECTOR As ULong = 0
    Public Const W25Q16_FX3_LAST_SECTOR As ULong = 2
    Public Const W25Q16_FX3_SIZE As ULong = &H30000                         'Conventional bitstrem size with no blue screen (old size 00x1C7400)
    Public Const W25Q16_FX3_START_ADDRESS As ULong = &H0                    'Address of the first configuration byte 

    ''' <summary>
    ''' Sectors 3..24 span &amp;H160000 bytes from &amp;H30000, which is enough to hold the
    ''' &amp;H155CC0 bytes of W25Q16_FPGA_SIZE.
    ''' </summary>
    Public Const W25Q16_FPGA_FIRST_PAGE As ULong = 768
    Public Const W25Q16_FPGA_LAST_PAGE As ULong = &H1500                    ' Page only written by DSP can exist between FX3 , FPGA region
    Public Const W25Q16_FPGA_SIZE As ULong = &H155CC0
    Public Const W25Q16_FPGA_FIRST_SECTOR As ULong = 3
    Public Const W25Q16_FPGA_LAST_SECTOR As ULong = 24
    Public Const W25Q16_FPGA_START_ADDRESS As ULong = &H30000               'Address of the first configuration byte

    ''' <summary>
    ''' Start &amp;H1E0000 is the first byte of sector 30 (30 × &amp;H10000).
    ''' </summary>
    Public Const W25Q16_EDID_FIRST_PAGE As ULong = &HE01                    'can only be written by FX3FW with the same SPI port than  FX3
    Public Const W25Q16_EDID_LAST_PAGE As ULong = &HFFF
    Public Const W25Q16_EDID_SIZE As ULong = &H100
    Public Const W25Q16_EDID_SECTOR_SIZE As ULong = &H10000
    Public Const W25Q16_EDID_FIRST_SECTOR As ULong = 30
    Public Const W25Q16_EDID_LAST_SECTOR As ULong = 30
    Public Const W25Q16_EDID_START_ADDRESS As ULong = &H1E0000              'Address of the first configuration byte   

    ''' <summary>
    ''' This region starts at &amp;H100000, the first byte of sector 16, and sectors 16..27 give
    ''' &amp;HC0000 bytes, equal to W25Q16_FPGA2_SIZE. Its first-page value of 768 still yields
    ''' LocationStartAddress &amp;H30000, not this start address.
    ''' </summary>
    Public Const W25Q16_FPGA2_FIRST_PAGE As ULong = 768
    Public Const W25Q16_FPGA2_LAST_PAGE As ULong = &HE00
    Public Const W25Q16_FPGA2_SIZE As ULong = &HC0000
    Public Const W25Q16_FPGA2_FIRST_SECTOR As ULong = 16
    Public Const W25Q16_FPGA2_LAST_SECTOR As ULong = 27
    Public Const W25Q16_FPGA2_START_ADDRESS As ULong = &H100000             'Address of the first configuration byte  

    ''' <summary>
    ''' &amp;H200000 bytes make 32 sectors of &amp;H10000, numbered 0..31.
    ''' </summary>
    Public Const W25Q16_SIZE As ULong = &H200000
    Public Const W25Q16_FIRST_SECTOR As ULong = 0
    Public Const W25Q16_LAST_SECTOR As ULong = 31
    Public Const W25Q16_TOTAL_SECTOR As ULong = 32


    'Adv7441A Register
    Public Enum HDMIRxMap As Integer
        IO = 0
        CEC
        INFO
        DPLL
        KSV
        EDID
        HDMI
        CP
        SDP
        SDPIO
        AVLINK
        AFE
        VDP
    End Enum

    ''' <summary>
    ''' These are Shared fields, not constants, so an assignment anywhere changes the address for
    ''' every instance. The SDP to VDP entries further down are Const and cannot be reassigned.
    ''' </summary>
    Public Shared ADV_I2C_ADDRESS_IO As Byte = &H98
    Public Shared ADV_I2C_ADDRESS_CEC As Byte = &H80
    Public Shared ADV_I2C_ADDRESS_INFO As Byte = &H7C
    Public Shared ADV_I2C_ADDRESS_DPLL As Byte = &H4C
    Public Shared ADV_I2C_ADDRESS_KSV As Byte = &H64
    Public Shared ADV_I2C_ADDRESS_EDID As Byte = &H6C
    Public Shared ADV_I2C_ADDRESS_HDMI As Byte = &H68
    Public Shared ADV_I2C_ADDRESS_CP As Byte = &H44
    Public Shared ADV_I2C_ADDRESS_IO_2 As Byte = &H9A
    Public Shared ADV_I2C_ADDRESS_CEC_2 As Byte = &H82
    Public Shared ADV_I2C_ADDRESS_INFO_2 As Byte = &H7D
    Public Shared ADV_I2C_ADDRESS_DPLL_2 As Byte = &H4E
    Public Shared ADV_I2C_ADDRESS_KSV_2 As Byte = &H66
    Public Shared ADV_I2C_ADDRESS_EDID_2 As Byte = &H5C
    Public Shared ADV_I2C_ADDRESS_HDMI_2 As Byte = &H7A
    Public Shared ADV_I2C_ADDRESS_CP_2 As Byte = &H46

    Public Const ADV_I2C_ADDRESS_SDP_2 As Byte = &H90
    Public Const ADV_I2C_ADDRESS_SDPIO_2 As Byte = &H94
    Public Const ADV_I2C_ADDRESS_AVLINK_2 As Byte = &H84
    Public Const ADV_I2C_ADDRESS_AFE_2 As Byte = &H4C
    Public Const ADV_I2C_ADDRESS_VDP_2 As Byte = &H48
    ' ##########################################################
    '##############################################################
    ' FPGA Register 
    '############################################################
    Public Enum FPGAStatRegister As Integer
        Version = 0
        LineRatesLSB = 1
        LineRatesMSB = 2
        FixedAB = 3

        LineRatesFract = 16

    End Enum

    Public Const REG_GENERAL_STOP_FPGA_DOWNLOAD As Byte = &H1


    '*************************************************************
    ' Enumeration used for the debug
    '
    Public Enum Input As Integer
        INPUT1
        INPUT2
        INPUT3
        INPUT4
    End Enum


    ''' <summary>
    ''' GetFrameRate reads only ActiveLinesF0 from this structure.
    ''' </summary>
    Public Structure VideoFormat
        Public Locked As Byte
        Public ActiveLinesF0 As UShort
        Public ActivesPixel As UShort
        Public TotalLine As UShort
    End Structure

    ' Line Rate adn VTotal values for Video standars
    Public Const LINE_RATE_1080p60 As ULong = 67500
    Public Const LINE_RATE_1080p59 As ULong = 67430

    Public Const LINE_RATE_1080p50 As ULong = 56250

    Public Const LINE_RATE_1080p30 As ULong = 33750
    Public Const LINE_RATE_1080p29 As ULong = 33720

    Public Const LINE_RATE_1080p25 As ULong = &H6DE2
    Public Const LINE_RATE_1080p24 As ULong = &H6978
    Public Const LINE_RATE_1080p23 As ULong = 26980


    Public Const LINE_RATE_1080i60 As ULong = 33750
    Public Const LINE_RATE_1080i59 As ULong = 33720

    Public Const LINE_RATE_1080i50 As ULong = 28130

    Public Const LINE_RATE_720p60 As ULong = 45000
    Public Const LINE_RATE_720p59 As ULong = 44960

    Public Const LINE_RATE_720p50 As ULong = 37500
    Public Const LINE_RATE_720p30 As ULong = 22500
    Public Const LINE_RATE_720p29 As ULong = 22480
    Public Const LINE_RATE_720p25 As ULong = 18750
    Public Const LINE_RATE_720p24 As ULong = 18000
    Public Const LINE_RATE_720p23 As ULong = 17990


    ''' <summary>
    ''' &amp;H64 is 100, the same half-width as each literal window in GetFrameRate.
    ''' </summary>
    Public Const TOLERANCELINE_RATE As ULong = &H64

    ''' <summary>
    ''' VIEW_MODE_NUMBER takes value 9, equal to the number of modes declared before it (0..8).
    ''' </summary>
    Public Enum ViewMode As Integer
        VIEW_MODE_SINGLE1
        VIEW_MODE_SINGLE2
        VIEW_MODE_SIDE_BY_SIDE
        VIEW_MODE_BIG_AND_SMALL
        VIEW_MODE_PIP_TL
        VIEW_MODE_PIP_TR
        VIEW_MODE_PIP_BL
        VIEW_MODE_PIP_BR
        VIEW_MODE_CUSTOM
        VIEW_MODE_NUMBER
    End Enum


    ''' <summary>
    ''' Describes one region of a SPI flash chip by page range, sector range, byte size and first
    ''' active address, tagged with what the region holds. Only the tag can change after
    ''' construction. LocationStartAddress is derived from FirstPage and can differ from
    ''' FirstAddressActive, which comes straight from a START_ADDRESS constant.
    ''' </summary>
    Public Class SPIEPROMLocation
        Private DestinationValue As SPILocationDesc
        Private _FirstPage As ULong
        Private _LastPage As ULong
        Private _FirstSector As ULong
        Private _LastSector As ULong
        Private _Size As ULong
        Private _FirstAddressActive As ULong
        Private _LocationStartAddress As ULong

        ''' <summary>
        ''' This is the only writable member, so any holder of a location object can retag it.
        ''' </summary>
        Public Property Dextination() As SPILocationDesc
            Get
                Return DestinationValue
            End Get
            Set(ByVal value As SPILocationDesc)
                DestinationValue = value
            End Set
        End Property

        ReadOnly Property FirstPage() As ULong
            Get
                Return Me._FirstPage
            End Get
        End Property
        ReadOnly Property LastPage() As ULong
            Get
                Return Me._LastPage
            End Get
        End Property
        ReadOnly Property FirstSector() As ULong
            Get
                Return Me._FirstSector
            End Get
        End Property
        ReadOnly Property LastSector() As ULong
            Get
                Return Me._LastSector
            End Get
        End Property
        ReadOnly Property Size() As ULong
            Get
                Return Me._Size
            End Get
        End Property
        ReadOnly Property FirstAddressActive() As ULong
            Get
                Return Me._FirstAddressActive
            End Get
        End Property
        ReadOnly Property LocationStartAddress() As ULong
            Get
                Return Me._LocationStartAddress
            End Get
        End Property
        '############################################################
        ' new constructor

        Public Sub New(ByVal FirstPage As ULong, ByVal LastPage As ULong, ByVal FirstSector As ULong, ByVal LastSector As ULong, _
                       ByVal Size As ULong, ByVal FirstActiveAddress As ULong, ByVal Destination As SPILocationDesc)
            Me._FirstPage = FirstPage
            Me._LastPage = LastPage
            Me._FirstSector = FirstSector
            Me._LastSector = LastSector
            Me._Size = Size
            Me._FirstAddressActive = FirstActiveAddress
            ' Derived rather than passed in, as FirstPage × 256. Page 768 gives &H30000 for every
            ' FPGA region, and page &H701 gives &H70100 for the M25P40 EDID region.
            Me._LocationStartAddress = Me._FirstPage * EEPROM_FX3_BYTE_PER_PAGE
            Me.DestinationValue = Destination
        End Sub

    End Class
    '############################################################
    ' SPI location definition
    '############################################################
    ' Spi Location for M25P40
    Public ReadOnly FX3FirmwareInM25P40 As New SPIEPROMLocation(M25P40_FX3_FIRST_PAGE, M25P40_FX3_LAST_PAGE, M25P40_FX3_FIRST_SECTOR, M25P40_FX3_LAST_SECTOR, M25P40_FX3_SIZE, _
                                                             M25P40_FX3_START_ADDRESS, SPILocationDesc.FX3)

    ''' <summary>
    ''' All ten location fields here are instance fields, so each HIDCommand constructs its own
    ''' copies. ReadOnly fixes each reference but not the Dextination tag inside the object.
    ''' </summary>
    Public ReadOnly FPGABitStreamInM25P40 As New SPIEPROMLocation(M25P40_FPGA_FIRST_PAGE, M25P40_FPGA_LAST_PAGE, M25P40_FPGA_FIRST_SECTOR, M25P40_FPGA_LAST_SECTOR, M25P40_FPGA_SIZE, _
                                                                M25P40_FPGA_START_ADDRESS, SPILocationDesc.FPGA)

    Public ReadOnly EDIDInM25P40 As New SPIEPROMLocation(M25P40_EDID_FIRST_PAGE, M25P40_EDID_LAST_PAGE, M25P40_EDID_FIRST_SECTOR, M25P40_EDID_LAST_SECTOR, M25P40_EDID_SIZE, _
                                                                M25P40_EDID_START_ADDRESS, SPILocationDesc.EDID)

    ' Spi Location for M25P80
    Public ReadOnly FX3FirmwareInM25P80 As New SPIEPROMLocation(M25P80_FX3_FIRST_PAGE, M25P80_FX3_LAST_PAGE, M25P80_FX3_FIRST_SECTOR, M25P80_FX3_LAST_SECTOR, M25P80_FX3_SIZE, _
                                                                 M25P80_FX3_START_ADDRESS, SPILocationDesc.FX3)

    Public ReadOnly FPGABitStreamInM25P80 As New SPIEPROMLocation(M25P80_FPGA_FIRST_PAGE, M25P80_FPGA_LAST_PAGE, M25P80_FPGA_FIRST_SECTOR, M25P80_FPGA_LAST_SECTOR, M25P80_FPGA_SIZE, _
                                                               M25P80_FPGA_START_ADDRESS, SPILocationDesc.FPGA)

    Public ReadOnly EDIDInM25P80 As New SPIEPROMLocation(M25P80_EDID_FIRST_PAGE, M25P80_EDID_LAST_PAGE, M25P80_EDID_FIRST_SECTOR, M25P80_EDID_LAST_SECTOR, M25P80_EDID_SIZE, _
                                                               M25P80_EDID_START_ADDRESS, SPILocationDesc.EDID)

    Public ReadOnly FX3FirmwareInW25Q16 As New SPIEPROMLocation(W25Q16_FX3_FIRST_PAGE, W25Q16_FX3_LAST_PAGE, W25Q16_FX3_FIRST_SECTOR, W25Q16_FX3_LAST_SECTOR, W25Q16_FX3_SIZE, _
                                                                 W25Q16_FX3_START_ADDRESS, SPILocationDesc.FX3)

    Public ReadOnly FPGABitStreamInW25Q16 As New SPIEPROMLocation(W25Q16_FPGA_FIRST_PAGE, W25Q16_FPGA_LAST_PAGE, W25Q16_FPGA_FIRST_SECTOR, W25Q16_FPGA_LAST_SECTOR, W25Q16_FPGA_SIZE, _
                                                               W25Q16_FPGA_START_ADDRESS, SPILocationDesc.FPGA)

    Public ReadOnly EDIDInW25Q16 As New SPIEPROMLocation(W25Q16_EDID_FIRST_PAGE, W25Q16_EDID_LAST_PAGE, W25Q16_EDID_FIRST_SECTOR, W25Q16_EDID_LAST_SECTOR, W25Q16_EDID_SIZE, _
                                                               W25Q16_EDID_START_ADDRESS, SPILocationDesc.EDID)
    Public ReadOnly FPGA2BitStreamInW25Q16 As New SPIEPROMLocation(W25Q16_FPGA2_FIRST_PAGE, W25Q16_FPGA2_LAST_PAGE, W25Q16_FPGA2_FIRST_SECTOR, W25Q16_FPGA2_LAST_SECTOR, W25Q16_FPGA2_SIZE, _
                                                               W25Q16_FPGA2_START_ADDRESS, SPILocationDesc.FPGA2)

    Private _MessageID As Byte
    ''' <summary>
    ''' Reading this property advances the counter: it returns the current id, then moves on,
    ''' wrapping from 255 to 1. After construction the ids run 1, 2, ..., 255, 1, and 0 never
    ''' appears. Each Build call reads it once, so any extra read, such as a debugger watch, skips
    ''' an id.
    ''' </summary>
    Public ReadOnly Property MessageId As Byte
        Get
            MessageId = _MessageID
            If _MessageID < Byte.MaxValue Then
                _MessageID += CByte(1)
            Else
                _MessageID = 1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Holds the last packet built. The same array is handed to the caller, so changing the
    ''' returned array also changes what ParseDeviceAnswer compares against.
    ''' </summary>
    Private _Primitive As Byte()
    Public Sub New()
        ' Starts at 1 so the first packet carries id 1.
        _MessageID = 1
        Call clear()
    End Sub

    ''' <summary>
    ''' After this, ParseDeviceAnswer rejects every reply with HID_NO_RESPONSE_OR_INVALID until
    ''' another Build call fills _Primitive again.
    ''' </summary>
    Public Sub clear()
        _Primitive = Nothing
    End Sub

    ''' <summary>
    ''' Returns the frame rate times 100 (6000 for 60) by matching Linerate against fixed ±100
    ''' windows chosen by the active line count. It returns 0 for any other count or any rate
    ''' outside every window. The LINE_RATE values ending in 59, 29 and 23 fall in the window of the
    ''' whole rate, e.g. 720 lines at 44960 gives 6000 and 1080 lines at 26980 gives 2400.
    ''' </summary>
    Public Shared Function GetFrameRate(ByVal format As VideoFormat, ByVal Linerate As ULong) As ULong
        ' buuilt in function 

        '#################################################################################
        '#################################################################################

        If (format.ActiveLinesF0 = 720) Then
            If ((Linerate >= 44900) AndAlso (Linerate <= 45100)) Then
                Return 60 * 100
            ElseIf ((Linerate >= 37400) AndAlso (Linerate <= 37600)) Then
                Return 50 * 100
            ElseIf ((Linerate >= 22400) AndAlso (Linerate <= 22600)) Then
                Return 30 * 100
            ElseIf ((Linerate >= 18650) AndAlso (Linerate <= 18850)) Then
                Return 25 * 100
            ElseIf ((Linerate >= 17900) AndAlso (Linerate <= 18100)) Then
                Return 24 * 100
            End If
        ElseIf (format.ActiveLinesF0 = 1080) Then
            If ((Linerate >= 67400) AndAlso (Linerate <= 67600)) Then
                Return 60 * 100
            ElseIf ((Linerate >= 56150) AndAlso (Linerate <= 56350)) Then
                Return 50 * 100
            ElseIf ((Linerate >= 33650) AndAlso (Linerate <= 33850)) Then
                Return 30 * 100
            ElseIf ((Linerate >= 28030) AndAlso (Linerate <= 28230)) Then
                Return 25 * 100
            ElseIf ((Linerate >= 26900) AndAlso (Linerate <= 27100)) Then
                Return 24 * 100
            End If


        ElseIf (format.ActiveLinesF0 = 540) Then
            If ((Linerate >= 33650) AndAlso (Linerate <= 33850)) Then
                Return 60 * 100
            ElseIf ((Linerate >= 28030) AndAlso (Linerate <= 28230)) Then
                Return 50 * 100
            End If
            '#################################################################################
        End If
        ' Reached for any line count other than 720, 1080 or 540, or for a rate between windows,
        ' e.g. 720 lines at 40000.
        Return 0
    End Function

    ''' <summary>
    ''' This is a Shared field, not a Const, so an assignment changes it for every instance.
    ''' </summary>
    Public Shared MAXIMUM_FX3_REGISTER_INDEX As Byte = 3

    ''' <summary>
    ''' Accepts a reply only if it echoes the id and command of the last built packet and has a
    ''' length byte of at least 1 to cover its status byte. On an ACK it copies the Answer(2) - 1
    ''' data bytes after the status into ReturnAnswerData. Example: after a register read built with
    ''' id 5, the reply {5, 9, 2, 0, &amp;H42} gives HID_ACK and ReturnAnswerData = {&amp;H42}. A
    ''' status from 1 to 12 is returned as that ErrorCode, and ReturnAnswerData is left untouched.
    ''' </summary>
    Public Function ParseDeviceAnswer(ByVal Answer As Byte(), ByRef ReturnAnswerData As Byte()) As ErrorCode
        Dim DataLength As Integer

        ' Four bytes is the minimum reply: id, command, length and status.
        If Answer Is Nothing OrElse Answer.Length < 4 Then
            Return ErrorCode.HID_NO_RESPONSE_OR_INVALID
        End If
        ' If no packet has been built since construction or since clear, there is nothing to match
        ' the reply against.
        If _Primitive Is Nothing OrElse _Primitive.Length < 3 Then
            Return ErrorCode.HID_NO_RESPONSE_OR_INVALID
        End If
        ' Because each Build call takes a new id, a late reply to an earlier request carries a
        ' different id and is rejected here.
        If _Primitive(0) <> Answer(0) Then Return ErrorCode.HID_NO_RESPONSE_OR_INVALID
        If Answer(1) <> _Primitive(1) Then Return ErrorCode.HID_NO_RESPONSE_OR_INVALID

        ' The length byte counts the status byte as well, so 0 describes a reply with no status.
        If Answer(2) < 1 Then
            Return ErrorCode.HID_NO_RESPONSE_OR_INVALID
        End If
        If Answer(3) = ErrorCode.HID_ACK Then
            'ok , just continue
        ElseIf Answer(3) > MAXIMUM_FX3_ERROR_CODE Then
            'bad answer
            Return ErrorCode.HID_NO_RESPONSE_OR_INVALID
        Else
            ' Device errors 1..12 return here, before any data is copied.
            Return CType(Answer(3), ErrorCode)
        End If

        ' The status byte is excluded from the data count. A length byte of 1 means no data, which
        ' leaves ReturnAnswerData as the caller passed it, possibly Nothing.
        DataLength = Answer(2) - 1
        If DataLength <> 0 Then
            ReDim ReturnAnswerData(DataLength - 1)
            ' If Answer holds fewer than 4 + DataLength bytes, Array.Copy throws ArgumentException
            ' instead of this method returning a code.
            System.Array.Copy(Answer, 4, ReturnAnswerData, 0, DataLength)
        End If
        ' This line is only reached when the status is HID_ACK, so the value returned here is
        ' always HID_ACK.
        Return CType(Answer(3), ErrorCode)
    End Function

    ''' <summary>
    ''' Use this overload when the reply data is not needed, such as a write acknowledgement. The
    ''' data copy still happens, into a local that is discarded.
    ''' </summary>
    Public Function ParseDeviceAnswer(ByVal Answer() As Byte) As ErrorCode
        Dim ReturnAnswerData() As Byte = Nothing

        Return ParseDeviceAnswer(Answer, ReturnAnswerData)

    End Function

    ''' <summary>
    ''' Builds 4 bytes: id, HID_DEBUG_RD, length 1, and the register number, typically an
    ''' FX3Register value cast to Byte.
    ''' </summary>
    Public Function BuildGetFX3Register(ByVal Register As Byte) As Byte()
        _Primitive = New Byte(3) {}
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_DEBUG_RD)
        _Primitive(2) = CByte(1) 'length 1 
        _Primitive(3) = Register
        Return _Primitive
    End Function

    ''' <summary>
    ''' Builds 5 bytes with the register and then the value as payload, e.g. register &amp;H4 with
    ''' value 1 gives {id, 8, 2, 4, 1}.
    ''' </summary>
    Public Function BuildSetFX3Register(ByVal Register As Byte, ByVal Value As Byte) As Byte()
        _Primitive = New Byte(4) {}
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_DEBUG_WR)
        _Primitive(2) = CByte(2) 'length 2 
        _Primitive(3) = Register
        _Primitive(4) = Value
        Return _Primitive
    End Function

    ''' <summary>
    ''' Builds 6 bytes: id, HID_I2C_RD_CMD, length 3, then bus address, first register and byte
    ''' count. Len is passed through unchecked.
    ''' </summary>
    Public Function BuildI2CRead(ByVal I2CAddress As Byte, ByVal Register As Byte, ByVal Len As Byte) As Byte()
        _Primitive = New Byte(5) {}
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_I2C_RD_CMD)
        _Primitive(2) = CByte(3) 'length 3
        _Primitive(3) = I2CAddress
        _Primitive(4) = Register
        _Primitive(5) = Len
        Return _Primitive
    End Function

    ''' <summary>
    ''' Single-byte form of BuildI2CRead, giving a count byte of 1.
    ''' </summary>
    Public Function BuildGetI2CRegister(ByVal I2CAddress As Byte, ByVal Register As Byte) As Byte()
        Return BuildI2CRead(I2CAddress, Register, 1)

    End Function

    ''' <summary>
    ''' Builds Data.Length + 5 bytes: 5 header bytes, then the data, with byte 2 = Data.Length + 2
    ''' to cover address and register. Two data bytes give a 7-byte packet with byte 2 = 4. Data
    ''' must not be Nothing, and if Data.Length + 2 exceeds 255, CByte throws OverflowException.
    ''' </summary>
    Public Function BuildI2CWrite(ByVal I2CAddress As Byte, ByVal Register As Byte, ByVal Data As Byte()) As Byte()
        _Primitive = New Byte(64) {}
        Dim Length As Integer = Data.Length
        ' ReDim with upper bound Length + 4 gives Length + 5 elements, replacing the array from
        ' the previous line.
        ReDim _Primitive(Length + 4)
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_I2C_WR_CMD)
        _Primitive(2) = CByte(Length + 2) '2 is for I2C Address and register
        _Primitive(3) = I2CAddress
        _Primitive(4) = Register
        System.Array.Copy(Data, 0, _Primitive, 5, Length)
        Return _Primitive
    End Function

    ''' <summary>
    ''' One-byte form of BuildI2CWrite, giving a 6-byte packet with length byte 3.
    ''' </summary>
    Public Function BuildSetI2CRegister(ByVal I2CAddress As Byte, ByVal Register As Byte, ByVal Value As Byte) As Byte()
        Return BuildI2CWrite(I2CAddress, Register, New Byte() {Value})

    End Function


    ''' <summary>
    ''' Builds 8 bytes: id, HID_SPI_RD_CMD, length 5, port, three address bytes most significant
    ''' first, then Len. Only bits 0..23 of Address are sent, so &amp;H1E0000 becomes &amp;H1E,
    ''' &amp;H00, &amp;H00, and higher bits are dropped.
    ''' </summary>
    Public Function BuildReadSPIEEPROMFX3(ByVal Address As ULong, ByVal Len As Byte) As Byte()
        _Primitive = New Byte(7) {}
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_SPI_RD_CMD)
        _Primitive(2) = CByte(5) 'length 5
        _Primitive(3) = SPIPortSelect.SPI_EEPROM_PORT
        ' Masking before shifting keeps each byte in 0..255, so CByte cannot overflow whatever
        ' Address holds.
        _Primitive(4) = CByte((Address And &HFF0000) >> 16)
        _Primitive(5) = CByte((Address And &HFF00) >> 8)
        _Primitive(6) = CByte(Address And &HFF)
        _Primitive(7) = Len 'len must be less than MAXIMUM_SPI_READ_SIZE bytes.. it seems that entire answer has to be <= 64bytes
        Return _Primitive
    End Function

    ''' <summary>
    ''' Builds Data.Length + 7 bytes: id, command, length, port and three address bytes, then Data,
    ''' with byte 2 = Data.Length + 4. 56 data bytes give 63 bytes. Nothing here clamps the length,
    ''' and a Data.Length above 251 makes CByte throw OverflowException.
    ''' </summary>
    Public Function BuildWriteSPIEEPROMFX3(ByVal Address As ULong, ByVal Data As Byte()) As Byte()
        _Primitive = New Byte(64) {}
        Dim Length As Integer = Data.Length
        ReDim _Primitive(Length + 6)
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_SPI_WR_CMD)
        _Primitive(2) = CByte(Length + 4)
        _Primitive(3) = SPIPortSelect.SPI_EEPROM_PORT
        _Primitive(4) = CByte((Address And &HFF0000) >> 16)
        _Primitive(5) = CByte((Address And &HFF00) >> 8)
        _Primitive(6) = CByte(Address And &HFF)
        System.Array.Copy(Data, 0, _Primitive, 7, Length)
        Return _Primitive
    End Function

    ''' <summary>
    ''' Builds 5 bytes naming one sector by number, e.g. sectors 3..6 for FPGABitStreamInM25P40. The
    ''' sector is a Byte, so the W25Q16 numbers up to 31 fit.
    ''' </summary>
    Public Function BuildEraseEEPROMSectorSPIFX3(ByVal Sector As Byte) As Byte()
        _Primitive = New Byte(4) {}
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_SPI_ERASE_CMD)
        _Primitive(2) = CByte(2) 'length always 2
        _Primitive(3) = SPIPortSelect.SPI_EEPROM_PORT
        _Primitive(4) = Sector
        Return _Primitive
    End Function


    ''' <summary>
    ''' Same 5-byte layout as BuildEraseEEPROMSectorSPIFX3; only the command code changes, to
    ''' HID_SPI_ERASE_WIP_CMD.
    ''' </summary>
    Public Function BuildEraseWipEEPROMSectorSPIFX3(ByVal Sector As Byte) As Byte()
        _Primitive = New Byte(4) {}
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_SPI_ERASE_WIP_CMD)
        ' Length  of data = 2 ( Length of data + SECTOR number )
        _Primitive(2) = CByte(2)
        _Primitive(3) = SPIPortSelect.SPI_EEPROM_PORT
        _Primitive(4) = Sector
        Return _Primitive
    End Function

    ''' <summary>
    ''' Same 8-byte layout as BuildReadSPIEEPROMFX3 with command HID_UART_RD. Byte 3 still carries
    ''' SPI_EEPROM_PORT (0), and Address is split into three bytes the same way.
    ''' </summary>
    Public Function BuildReadUart(ByVal Address As ULong, ByVal Len As Byte) As Byte()
        _Primitive = New Byte(7) {}
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_UART_RD)
        _Primitive(2) = CByte(5) 'length 5
        _Primitive(3) = SPIPortSelect.SPI_EEPROM_PORT
        _Primitive(4) = CByte((Address And &HFF0000) >> 16)
        _Primitive(5) = CByte((Address And &HFF00) >> 8)
        _Primitive(6) = CByte(Address And &HFF)
        _Primitive(7) = Len 'len must be less than MAXIMUM_SPI_READ_SIZE bytes.. it seems that entire answer has to be <= 64bytes
        Return _Primitive
    End Function

    ''' <summary>
    ''' Same layout and size rule as BuildWriteSPIEEPROMFX3 with command HID_UART_WR.
    ''' MAXIMUM_UART_WRITE_SIZE is not applied here, so the caller limits Data.
    ''' </summary>
    Public Function BuildWriteUart(ByVal Address As ULong, ByVal Data As Byte()) As Byte()
        _Primitive = New Byte(64) {}
        Dim Length As Integer = Data.Length
        ReDim _Primitive(Length + 6)
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_UART_WR)
        _Primitive(2) = CByte(Length + 4)
        _Primitive(3) = SPIPortSelect.SPI_EEPROM_PORT
        _Primitive(4) = CByte((Address And &HFF0000) >> 16)
        _Primitive(5) = CByte((Address And &HFF00) >> 8)
        _Primitive(6) = CByte(Address And &HFF)
        System.Array.Copy(Data, 0, _Primitive, 7, Length)
        Return _Primitive
    End Function

    ''' <summary>
    ''' Same 8-byte layout as BuildReadSPIEEPROMFX3 with command HID_DESCR_RD_CMD. Len is passed
    ''' through unchecked.
    ''' </summary>
    Public Function BuildReadDesc(ByVal Address As ULong, ByVal Len As Byte) As Byte()
        _Primitive = New Byte(7) {}
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_DESCR_RD_CMD)
        _Primitive(2) = CByte(5) 'length 5
        _Primitive(3) = SPIPortSelect.SPI_EEPROM_PORT
        _Primitive(4) = CByte((Address And &HFF0000) >> 16)
        _Primitive(5) = CByte((Address And &HFF00) >> 8)
        _Primitive(6) = CByte(Address And &HFF)
        _Primitive(7) = Len 'len must be less than MAXIMUM_SPI_READ_SIZE bytes.. it seems that entire answer has to be <= 64bytes
        Return _Primitive
    End Function

    ''' <summary>
    ''' Same layout as BuildWriteSPIEEPROMFX3 with command HID_DESCR_WR_CMD: Data.Length + 7 bytes,
    ''' with byte 2 = Data.Length + 4.
    ''' </summary>
    Public Function BuildWriteDesc(ByVal Address As ULong, ByVal Data As Byte()) As Byte()
        _Primitive = New Byte(64) {}
        Dim Length As Integer = Data.Length
        ReDim _Primitive(Length + 6)
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_DESCR_WR_CMD)
        _Primitive(2) = CByte(Length + 4)
        _Primitive(3) = SPIPortSelect.SPI_EEPROM_PORT
        _Primitive(4) = CByte((Address And &HFF0000) >> 16)
        _Primitive(5) = CByte((Address And &HFF00) >> 8)
        _Primitive(6) = CByte(Address And &HFF)
        System.Array.Copy(Data, 0, _Primitive, 7, Length)
        Return _Primitive
    End Function

    ''' <summary>
    ''' Same 8-byte layout as BuildReadSPIEEPROMFX3 with command HID_SDI_RD_CMD, including the port
    ''' byte 0 and the 24-bit address.
    ''' </summary>
    Public Function BuildReadSDI(ByVal Address As ULong, ByVal Len As Byte) As Byte()
        _Primitive = New Byte(7) {}
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_SDI_RD_CMD)
        _Primitive(2) = CByte(5) 'length 5
        _Primitive(3) = SPIPortSelect.SPI_EEPROM_PORT
        _Primitive(4) = CByte((Address And &HFF0000) >> 16)
        _Primitive(5) = CByte((Address And &HFF00) >> 8)
        _Primitive(6) = CByte(Address And &HFF)
        _Primitive(7) = Len 'len must be less than MAXIMUM_SPI_READ_SIZE bytes.. it seems that entire answer has to be <= 64bytes
        Return _Primitive
    End Function

    ''' <summary>
    ''' Same layout as BuildWriteSPIEEPROMFX3 with command HID_SDI_WR_CMD, so the same
    ''' OverflowException limit on Data.Length applies.
    ''' </summary>
    Public Function BuildWriteSDI(ByVal Address As ULong, ByVal Data As Byte()) As Byte()
        _Primitive = New Byte(64) {}
        Dim Length As Integer = Data.Length
        ReDim _Primitive(Length + 6)
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_SDI_WR_CMD)
        _Primitive(2) = CByte(Length + 4)
        _Primitive(3) = SPIPortSelect.SPI_EEPROM_PORT
        _Primitive(4) = CByte((Address And &HFF0000) >> 16)
        _Primitive(5) = CByte((Address And &HFF00) >> 8)
        _Primitive(6) = CByte(Address And &HFF)
        System.Array.Copy(Data, 0, _Primitive, 7, Length)
        Return _Primitive
    End Function

    ''' <summary>
    ''' Builds 6 bytes: id, HID_FPGA_RD_CMD, length byte, control, register and count. A Len above
    ''' 58 is cut to 58, and bit 0 of control is forced to 1, so control &amp;H10 is sent as
    ''' &amp;H11.
    ''' </summary>
    Public Function BuildReadFPGA(ByVal control As Byte, ByVal Register As Byte, ByVal Len As Byte) As Byte()
        _Primitive = New Byte(5) {}
        If Len > MAXIMUM_FPGA_READ_SIZE Then Len = MAXIMUM_FPGA_READ_SIZE
        control = CByte(control Or &H1)
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_FPGA_RD_CMD)
        ' Unlike the other builders, this length byte is fixed at 5 rather than counting the three
        ' bytes that follow.
        _Primitive(2) = CByte(5)   'length 5 to get the ack and data 
        _Primitive(3) = control        'R/w=1
        _Primitive(4) = Register
        _Primitive(5) = Len
        Return _Primitive
    End Function

    ''' <summary>
    ''' Builds Length + 5 bytes, with byte 2 = Length + 2. Data longer than 59 bytes is cut: only
    ''' the first 59 are copied, giving a 64-byte packet, and the rest is dropped without notice.
    ''' Bit 0 of control is cleared, so &amp;H11 is sent as &amp;H10, the opposite of BuildReadFPGA.
    ''' </summary>
    Public Function BuildWriteFPGA(ByVal control As Byte, ByVal Register As Byte, ByVal Data As Byte()) As Byte()
        _Primitive = New Byte(64) {}
        Dim Length As Integer = Data.Length
        If Length > MAXIMUM_FPGA_WRITE_SIZE Then Length = MAXIMUM_FPGA_WRITE_SIZE
        control = CByte(control And &HFE)
        ' The packet is sized from the clamped Length, so the Array.Copy below stays within both
        ' arrays when Data is longer than 59 bytes.
        ReDim _Primitive(Length + 4)
        _Primitive(0) = Me.MessageId
        _Primitive(1) = CByte(Command.HID_FPGA_WR_CMD)
        _Primitive(2) = CByte(Length + 2) 'length data + 2 (R/W&nb and registere address byte)
        _Primitive(3) = control        'R/w=0
        _Primitive(4) = Register
        System.Array.Copy(Data, 0, _Primitive, 5, Length)
        Return _Primitive
    End Function

End Class
