' Holds the form's shared state for working with video capture devices: the selected filter and
' renderer names, the allowed device class GUID, busy flags, helper objects for debugging, device
' management and HID commands, and tables of USB vendor and product IDs. Each ID is stored twice,
' as a four-digit hex string and as an integer parsed from that string when the form is created.
' Instance field initializers run in declaration order, just after MyBase.New, so every string
' must be declared above the integer that parses it. The constructor builds the designer controls,
' and Dispose releases the command builder and the designer components.
Option Strict Off
Option Explicit On

Imports DirectShowLib

Imports Microsoft.Win32
Imports System.Threading
Imports DirectShowLib.DsDevice

Imports System.Runtime.InteropServices

Partial Friend Class FrmMain
    Inherits System.Windows.Forms.Form

#Region"CONSTANTS"

    Public SelectedVideoFilterName As String = ""
    Public SelectedVideoFilterName2 As String = ""

    Public SelectedAudioFilterName As String = ""

    Public SelectedAudioRendererName As String = ""

    ''' <summary>
    ''' Copied from the module constant when the form is created; the field is public and writable,
    ''' so outside code can replace it later.
    ''' </summary>
    Public ALLOWED_DEVICE As Guid = SYRILIAInterfaceModule.CLSID_UVC_VIDEO_DEVICE

    ''' <summary>
    ''' Both busy flags start False for every new form.
    ''' </summary>
    Dim CyDeviceProgrammingInProgress As Boolean = False
    Dim transferInProgress As Boolean = False

#End Region

    Dim MyDebugging As New Debugging
    Dim MyDeviceManagement As New DeviceManagement
    Dim MyHid As New Hid
    ''' <summary>
    ''' This instance is replaced in the constructor, so the one built here only lasts until New
    ''' runs.
    ''' </summary>
    Dim CommandBuilder As New HIDCommand

#Region "Constants"

    Dim EnableLog As Boolean = True '' enable this flag for execution logs

    Dim US3VendorIdCypress As String = "04B4"
    Dim US3ProductIdCypress As String = "00FA"

    Dim US3VendorIdSyrilia As String = "2997"
    Dim US3VendorIdDratavia As String = "095D"
    Dim US3ProductIGalvirix As String = "0001"
    Dim US3ProductIDalmevel As String = "0002"
    Dim US3ProductIGalvirix4K As String = "0004"
    Dim US3ProductIDDalmevel4K As String = "0005"
    Dim US3ProductIDGalvirixHDENC As String = "0006"
    Dim US3ProductIDDalmevelHDENC As String = "0007"
    Dim US3ProductIDMiroria4K As String = "0008"
    Dim US3ProductIDGalvirixVGA2USB3 As String = "0009"
    Dim US3ProductIDDalmevelVGA2USB3 As String = "000A"
    Dim US3ProductIDGalvirixSDI2USB3 As String = "000B"
    Dim US3ProductIDMiroriaChromatic As String = "000C"
    Dim US3ProductIDShare1 As String = "000D"
    Dim US3ProductIDShare2 As String = "000E"
    ''' <summary>
    ''' Share2Rev2 and GalvirixHD2USB3 both use "000F", so a product ID of 000F alone cannot tell
    ''' these two apart.
    ''' </summary>
    Dim US3ProductIDShare2Rev2 As String = "000F"
    Dim US3ProductIDGalvirixHD2USB3 As String = "000F"
    Dim US3ProductIDMicrosoft As String = "9203"
    ''' <summary>
    ''' AllowHexSpecifier reads the string as bare hex without a prefix, so "04B4" becomes 1204 and
    ''' "00FA" becomes 250; a string holding a non-hex character makes form creation throw.
    ''' </summary>
    Dim VendorIDCypress As Integer = Integer.Parse(US3VendorIdCypress, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDCypress As Integer = Integer.Parse(US3ProductIdCypress, System.Globalization.NumberStyles.AllowHexSpecifier)
    ''' <summary>
    ''' The same parsing turns "2997" into 10647.
    ''' </summary>
    Dim VendorIDNIGENI As Integer = Integer.Parse(US3VendorIdSyrilia, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim VendorIDDratavia As Integer = Integer.Parse(US3VendorIdDratavia, System.Globalization.NumberStyles.AllowHexSpecifier)

    Dim ProductIDGalvirix As Integer = Integer.Parse(US3ProductIGalvirix, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDDalmevel As Integer = Integer.Parse(US3ProductIDalmevel, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDGalvirix4K As Integer = Integer.Parse(US3ProductIGalvirix4K, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDDalmevel4K As Integer = Integer.Parse(US3ProductIDDalmevel4K, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDGalvirixHDENC As Integer = Integer.Parse(US3ProductIDGalvirixHDENC, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDDalmevelHDENC As Integer = Integer.Parse(US3ProductIDDalmevelHDENC, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDMiroria4K As Integer = Integer.Parse(US3ProductIDMiroria4K, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDGalvirixVGA2USB3 As Integer = Integer.Parse(US3ProductIDGalvirixVGA2USB3, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDDalmevelVGA2USB3 As Integer = Integer.Parse(US3ProductIDDalmevelVGA2USB3, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDGalvirixSDI2USB3 As Integer = Integer.Parse(US3ProductIDGalvirixSDI2USB3, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDMiroriaChromatic As Integer = Integer.Parse(US3ProductIDMiroriaChromatic, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDShare1 As Integer = Integer.Parse(US3ProductIDShare1, System.Globalization.NumberStyles.AllowHexSpecifier)
    Dim ProductIDShare2 As Integer = Integer.Parse(US3ProductIDShare2, System.Globalization.NumberStyles.AllowHexSpecifier)

    '' the follwing two logging are very verrbose and hence they will cause delay 
    ''they are enabling for detailed module by MOdule prospective, However default they have to be disabled
    Dim EnableDebugConsoleWrite As Boolean = True  '' intended to enable or disable detailed logfiles
    Dim oldErrorCount As Integer = 0      '' used in enum operation, to maintain the old error count

    Dim DeviceIsDetected As Boolean = False ' whetehr cypress device is enumerated or not

    Dim TestIson As Boolean = False    '' a general flag used to check logical conditions during different test

#End Region

    ''' <summary>
    ''' By the time InitializeComponent runs, MyBase.New has already run every field initializer
    ''' above, so the parsed IDs and helper objects exist before any control is created.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        CommandBuilder = New HIDCommand
    End Sub

    ''' <summary>
    ''' Managed cleanup only happens when Disposing is True; components stays Nothing when the
    ''' designer adds no components, which the check guards against, and the base class is disposed
    ''' in both cases.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            CommandBuilder = Nothing
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this button, and assigning a new button to the field
    ''' moves those handlers onto it.
    ''' </summary>
    Public WithEvents btnReceive As System.Windows.Forms.Button
End Class
