' Holds the GUIDs and COM declarations the program uses to work with media filters. It provides
' shared read-only identifiers, a set of HRESULT codes, and an interface that reads a SYRILIA
' analyzer filter's values into ByRef arguments and sets or reads its PTS regeneration mode.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports System

Module SYRILIAInterfaceModule

    ''' <summary>
    ''' These fields are ReadOnly rather than Const because Guid values cannot be constants, so each
    ''' is built once when the module is first used.
    ''' </summary>
    Public ReadOnly CLSID_MEdiaType_Video As Guid = New System.Guid("73646976-0000-0010-8000-00AA00389B71")


    Public ReadOnly CLSID_UVC_VIDEO_DEVICE As Guid = New System.Guid("17CCA71B-ECD7-11D0-B908-00A0C9223196")
    Public ReadOnly CLSID_AVIDec As Guid = New System.Guid("CF49D4E0-1115-11ce-B03A-0020AF0BA770")
    Public ReadOnly CLSID_DirectDrawRenderer As Guid = New System.Guid("70E102B0-5556-11CE-97C0-00AA0055595A")
    Public ReadOnly CLSID_Renderer As Guid = New System.Guid("6BC1CFFA-8FC1-4261-AC22-CFB4CC38DB50")
    Public ReadOnly CLSID_RendererVMR9 As Guid = New System.Guid("51B4ABF3-748F-4E3B-A276-C828330E926A")
    Public ReadOnly CLSID_SYRILIAFilterAnalyzer As Guid = New System.Guid("BEFCC67B-A371-4497-B4FC-E967F170CE60")
    Public ReadOnly CLSID_SYRILIAFilterAnalyzerSourceProperties As Guid = New System.Guid("05BCD40C-E0F9-4b65-9431-6D12CB82D963")

    'generaly return values
    Enum HRESULT
        ''' <summary>
        ''' S_OK and S_FALSE are both success codes, and every code with the high bit set is a
        ''' failure, so a success check should test for a non-negative value rather than equality
        ''' with S_OK.
        ''' </summary>
        S_OK = &H0
        S_FALSE = &H1
        E_NOTIMPL = &H80004001
        E_INVALIDARG = &H80070057I
        E_NOINTERFACE = &H80004002
        E_FAIL = &H80004005
        E_UNEXPECTED = &H8000FFFFI
    End Enum

    ''' <summary>
    ''' The IID matches CLSID_SYRILIAFilterAnalyzerSourceProperties. Members map to vtable slots in
    ''' declaration order, so reordering or inserting methods calls the wrong native function.
    ''' </summary>
    <ComImport(), Guid("05BCD40C-E0F9-4b65-9431-6D12CB82D963"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), System.Security.SuppressUnmanagedCodeSecurity()> _
    Public Interface ISourcePropertiesSyrilia
        ''' <summary>
        ''' PreserveSig makes each call return the native HRESULT instead of throwing, so callers
        ''' must check it. VB Long is 64 bits, so each ByRef Long receives a 64-bit value through a
        ''' pointer.
        ''' </summary>
        <PreserveSig()> Function GetProperty(ByRef pValue As Long) As HRESULT
        <PreserveSig()> Function GetFrameRate(ByRef pFrameRate As Long) As HRESULT
        <PreserveSig()> Function GetFormat(ByRef pWidth As Long, ByRef pHeight As Long) As HRESULT
        ''' <summary>
        ''' The length comes back split across two unsigned 64-bit outputs rather than one value.
        ''' </summary>
        <PreserveSig()> Function GetPresentationTimeStampLength(ByRef pPresentionLenInt As UInt64, ByRef pPresentionLenRest As UInt64) As HRESULT
        <PreserveSig()> Function GetPresentationTimeStampStart(ByRef pPresentionTimeStart As Long) As HRESULT
        <PreserveSig()> Function GetPresentationTimeStampStop(ByRef pPresentionTimeStop As Long) As HRESULT
        ''' <summary>
        ''' The flag is passed as a single Byte rather than a Boolean, so the native side receives
        ''' exactly the byte value given.
        ''' </summary>
        <PreserveSig()> Function SetPTSRegenerationMode(ByVal Enable As Byte) As HRESULT
        <PreserveSig()> Function GetPTSRegenerationMode(ByRef pEnable As Byte) As HRESULT

    End Interface


End Module
