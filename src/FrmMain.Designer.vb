Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnHDMIRxGetRegister As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents lblBootProgress As System.Windows.Forms.Label
    Friend WithEvents btnProgramRAMImage As System.Windows.Forms.Button
    Friend WithEvents btnProgramSPIImage As System.Windows.Forms.Button
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents DescText As System.Windows.Forms.TextBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblFX3Version As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblFPGAVersion As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lblEDIDVersion As System.Windows.Forms.Label
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents btnResetFX3 As System.Windows.Forms.Button
    Friend WithEvents btnSaveEDID As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lblSHAUpdate As System.Windows.Forms.Label
    Friend WithEvents pgsSHAUpdate As System.Windows.Forms.ProgressBar
    Friend WithEvents btnVerifySHA As System.Windows.Forms.Button
    Friend WithEvents btnProgramSHA As System.Windows.Forms.Button
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents btnEDIDBrowse As System.Windows.Forms.Button
    Friend WithEvents txtEDIDBin As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents btnFPGABrowse As System.Windows.Forms.Button
    Friend WithEvents txtFPGABitstream As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btnBrowseFX3 As System.Windows.Forms.Button
    Friend WithEvents txtFX3Firmware As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnProgramBlank As System.Windows.Forms.Button
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents cbxEnableEDID As System.Windows.Forms.CheckBox
    Friend WithEvents cbxEnableFPGA As System.Windows.Forms.CheckBox
    Friend WithEvents cbxEnableFX3 As System.Windows.Forms.CheckBox
    Friend WithEvents cbxEnableSHA As System.Windows.Forms.CheckBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lblVideoInputDetection As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents btnPlay As System.Windows.Forms.Button
    Friend WithEvents cbxDevice As System.Windows.Forms.ComboBox
    Friend WithEvents cbxCaps As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.btnDisconnect = New System.Windows.Forms.Button()
        Me.cbxAutoConnect = New System.Windows.Forms.CheckBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.txtSendBytes = New System.Windows.Forms.TextBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnReceive = New System.Windows.Forms.Button()
        Me.btnSendSerial = New System.Windows.Forms.Button()
        Me.btnSTX = New System.Windows.Forms.Button()
        Me.btnETX = New System.Windows.Forms.Button()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.lblFX3Version = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblFPGAVersion = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.lblEDIDVersion = New System.Windows.Forms.Label()
        Me.Label91 = New System.Windows.Forms.Label()
        Me.lblAppVersion = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblVendorPRoductID = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.lblMacAddress = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.lblIpAddress = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblVideoInputDetection = New System.Windows.Forms.Label()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.lblVideoInputDetection2 = New System.Windows.Forms.Label()
        Me.GroupBox24 = New System.Windows.Forms.GroupBox()
        Me.btnResetFX3 = New System.Windows.Forms.Button()
        Me.btnPutInBootloader = New System.Windows.Forms.Button()
        Me.btnSetTime = New System.Windows.Forms.Button()
        Me.cbxResetLoop = New System.Windows.Forms.CheckBox()
        Me.btnInput1 = New System.Windows.Forms.Button()
        Me.btnInput2 = New System.Windows.Forms.Button()
        Me.btnInput3 = New System.Windows.Forms.Button()
        Me.btnInput4 = New System.Windows.Forms.Button()
        Me.btnTestLan = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.cbxUseanalyser = New System.Windows.Forms.CheckBox()
        Me.GroupBox17 = New System.Windows.Forms.GroupBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cbxAudioDevice = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbxAudioRender = New System.Windows.Forms.ComboBox()
        Me.bntPlayAudio = New System.Windows.Forms.Button()
        Me.btnStopAudio = New System.Windows.Forms.Button()
        Me.GroupBox16 = New System.Windows.Forms.GroupBox()
        Me.pbxCapture = New System.Windows.Forms.PictureBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.pbxCapture2 = New System.Windows.Forms.PictureBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cbxDevice = New System.Windows.Forms.ComboBox()
        Me.btnPlay = New System.Windows.Forms.Button()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.cbxCaps = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbxFrameRate = New System.Windows.Forms.ComboBox()
        Me.cbxExternalWindow = New System.Windows.Forms.CheckBox()
        Me.GroupBox18 = New System.Windows.Forms.GroupBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.lblInstantFrameRate = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.lblAverageFrameRate = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.lblFrameDisplayed = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.lblFrameDropped = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.lblJitter = New System.Windows.Forms.Label()
        Me.lblAverageSyncOffset = New System.Windows.Forms.Label()
        Me.lblSyncOffset = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.lblDevSyncOffset = New System.Windows.Forms.Label()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.cbxDevice2 = New System.Windows.Forms.ComboBox()
        Me.btnPlay2 = New System.Windows.Forms.Button()
        Me.btnStop2 = New System.Windows.Forms.Button()
        Me.cbxCaps2 = New System.Windows.Forms.ComboBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.cbxFrameRate2 = New System.Windows.Forms.ComboBox()
        Me.cbxExternalWindow2 = New System.Windows.Forms.CheckBox()
        Me.GroupBox19 = New System.Windows.Forms.GroupBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.lblInstantFrameRate2 = New System.Windows.Forms.Label()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.lblAverageFrameRate2 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.lblFrameDisplayed2 = New System.Windows.Forms.Label()
        Me.Label69 = New System.Windows.Forms.Label()
        Me.lblFrameDropped2 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.lblJitter2 = New System.Windows.Forms.Label()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.lblSyncOffset2 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.lblDevSyncOffset2 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFX3Register = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtFX3RegisterValue = New System.Windows.Forms.TextBox()
        Me.btnGetFX3Register = New System.Windows.Forms.Button()
        Me.btnSetFX3Register = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtFPGARegister = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtFPGAValue = New System.Windows.Forms.TextBox()
        Me.btnGetFPGA = New System.Windows.Forms.Button()
        Me.btnSetFPGA = New System.Windows.Forms.Button()
        Me.rbtnConfig = New System.Windows.Forms.RadioButton()
        Me.rbtnStatus = New System.Windows.Forms.RadioButton()
        Me.btnDumpFpgaRegisters = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cbxHDMIRxMap = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtHDMIRxRegister = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtHDMIRxValue = New System.Windows.Forms.TextBox()
        Me.btnHDMIRxGetRegister = New System.Windows.Forms.Button()
        Me.btnHDMIRxSetRegister = New System.Windows.Forms.Button()
        Me.btnDumpRegisters = New System.Windows.Forms.Button()
        Me.btnSaveEDID = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.cbxHDMIRxMap2 = New System.Windows.Forms.ComboBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.txtHDMIRxRegister2 = New System.Windows.Forms.TextBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.txtHDMIRxValue2 = New System.Windows.Forms.TextBox()
        Me.btnHDMIRxGetRegister2 = New System.Windows.Forms.Button()
        Me.btnHDMIRxSetRegister2 = New System.Windows.Forms.Button()
        Me.GroupBox20 = New System.Windows.Forms.GroupBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.txtFlashAddress = New System.Windows.Forms.TextBox()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.txtFlashValue = New System.Windows.Forms.TextBox()
        Me.btnGetFlashValue = New System.Windows.Forms.Button()
        Me.btnSetFlashValue = New System.Windows.Forms.Button()
        Me.GroupBox22 = New System.Windows.Forms.GroupBox()
        Me.Label89 = New System.Windows.Forms.Label()
        Me.txtSdiAddress = New System.Windows.Forms.TextBox()
        Me.Label90 = New System.Windows.Forms.Label()
        Me.txtSdiValue = New System.Windows.Forms.TextBox()
        Me.btnGetSdiValue = New System.Windows.Forms.Button()
        Me.btnSetSdiValue = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label92 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label93 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label94 = New System.Windows.Forms.Label()
        Me.txtDescriptor = New System.Windows.Forms.TextBox()
        Me.btnGetDescriptor = New System.Windows.Forms.Button()
        Me.btnSetDescriptor = New System.Windows.Forms.Button()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.btnSPIFlashProgram = New System.Windows.Forms.Button()
        Me.btnSPIFlashVerify = New System.Windows.Forms.Button()
        Me.btnSPIFlashDump = New System.Windows.Forms.Button()
        Me.btnSPIErase = New System.Windows.Forms.Button()
        Me.lblFX3EEPROMProg = New System.Windows.Forms.Label()
        Me.pgsSPIFlashUpdate = New System.Windows.Forms.ProgressBar()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.btnSPIFPGAProgram = New System.Windows.Forms.Button()
        Me.btnSPIFPGAVerify = New System.Windows.Forms.Button()
        Me.btnSPIFPGADump = New System.Windows.Forms.Button()
        Me.btnSPIFPGAEDIDErase = New System.Windows.Forms.Button()
        Me.lblFPGAUpdateProg = New System.Windows.Forms.Label()
        Me.pgsSPIFPGAUpdate = New System.Windows.Forms.ProgressBar()
        Me.cbxAddressOffset = New System.Windows.Forms.CheckBox()
        Me.bntSaveEEPROMToBin = New System.Windows.Forms.Button()
        Me.bntProgramEEPROMFromBin = New System.Windows.Forms.Button()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.btnProgramEDID = New System.Windows.Forms.Button()
        Me.btnVerifyEDID = New System.Windows.Forms.Button()
        Me.btnDumpEDID = New System.Windows.Forms.Button()
        Me.btnEraseEDID = New System.Windows.Forms.Button()
        Me.lblEDIDProgress = New System.Windows.Forms.Label()
        Me.pgsSPIEDIDUpdate = New System.Windows.Forms.ProgressBar()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnProgramSHA = New System.Windows.Forms.Button()
        Me.btnVerifySHA = New System.Windows.Forms.Button()
        Me.lblSHAUpdate = New System.Windows.Forms.Label()
        Me.pgsSHAUpdate = New System.Windows.Forms.ProgressBar()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtFX3Firmware = New System.Windows.Forms.TextBox()
        Me.btnBrowseFX3 = New System.Windows.Forms.Button()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtFPGABitstream = New System.Windows.Forms.TextBox()
        Me.btnFPGABrowse = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtEDIDBin = New System.Windows.Forms.TextBox()
        Me.btnEDIDBrowse = New System.Windows.Forms.Button()
        Me.cbxEnableFX3 = New System.Windows.Forms.CheckBox()
        Me.cbxEnableFPGA = New System.Windows.Forms.CheckBox()
        Me.cbxEnableEDID = New System.Windows.Forms.CheckBox()
        Me.cbxEnableSHA = New System.Windows.Forms.CheckBox()
        Me.btnProgramBlank = New System.Windows.Forms.Button()
        Me.btnBuildIMG = New System.Windows.Forms.Button()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.DescText = New System.Windows.Forms.TextBox()
        Me.btnProgramRAMImage = New System.Windows.Forms.Button()
        Me.btnProgramSPIImage = New System.Windows.Forms.Button()
        Me.lblBootProgress = New System.Windows.Forms.Label()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.txtProgramming = New System.Windows.Forms.TextBox()
        Me.cbx4K2USB3 = New System.Windows.Forms.CheckBox()
        Me.txt4K2USB3Bin = New System.Windows.Forms.TextBox()
        Me.btn4K2USB3BinBrowse = New System.Windows.Forms.Button()
        Me.cbxDVIUSB = New System.Windows.Forms.CheckBox()
        Me.txtDVIUSBBin = New System.Windows.Forms.TextBox()
        Me.btnDVIUSBBinBrowse = New System.Windows.Forms.Button()
        Me.cbxVGA2USB3 = New System.Windows.Forms.CheckBox()
        Me.txtVGA2USB3Bin = New System.Windows.Forms.TextBox()
        Me.btnVGA2USB3BinBrowse = New System.Windows.Forms.Button()
        Me.cbxSDI2USB3 = New System.Windows.Forms.CheckBox()
        Me.txtSDI2USB3Bin = New System.Windows.Forms.TextBox()
        Me.btnSDI2USB3BinBrowse = New System.Windows.Forms.Button()
        Me.cbxSHARE1 = New System.Windows.Forms.CheckBox()
        Me.txtShare1Bin = New System.Windows.Forms.TextBox()
        Me.btnShare1BinBrowse = New System.Windows.Forms.Button()
        Me.cbxSHARE2 = New System.Windows.Forms.CheckBox()
        Me.txtShare2Bin = New System.Windows.Forms.TextBox()
        Me.btnShare2BinBrowse = New System.Windows.Forms.Button()
        Me.cbxSHARE2U = New System.Windows.Forms.CheckBox()
        Me.txtShare2UBin = New System.Windows.Forms.TextBox()
        Me.btnShare2UBinBrowse = New System.Windows.Forms.Button()
        Me.cbxCAM300 = New System.Windows.Forms.CheckBox()
        Me.txtCAM300Bin = New System.Windows.Forms.TextBox()
        Me.btnCAM300BinBrowse = New System.Windows.Forms.Button()
        Me.btnBootProgram = New System.Windows.Forms.Button()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.gbxMixer = New System.Windows.Forms.GroupBox()
        Me.btnSingle1 = New System.Windows.Forms.Button()
        Me.btnSingle2 = New System.Windows.Forms.Button()
        Me.btnSideBySide = New System.Windows.Forms.Button()
        Me.btnBigAndSmall = New System.Windows.Forms.Button()
        Me.btnPipTL = New System.Windows.Forms.Button()
        Me.btnPipTR = New System.Windows.Forms.Button()
        Me.btnPipBL = New System.Windows.Forms.Button()
        Me.btnPipBR = New System.Windows.Forms.Button()
        Me.btnPipCustom = New System.Windows.Forms.Button()
        Me.btnSwap = New System.Windows.Forms.Button()
        Me.btnSaveConfig = New System.Windows.Forms.Button()
        Me.btnEraseConfig = New System.Windows.Forms.Button()
        Me.lblPip0 = New System.Windows.Forms.Label()
        Me.lbxTopPip0 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.lbyTopPip0 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.lbxBotPip0 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.lbyBotPip0 = New System.Windows.Forms.Label()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.lbxTopPip1 = New System.Windows.Forms.Label()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.lbyTopPip1 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.lbxBotPip1 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.lbyBotPip1 = New System.Windows.Forms.Label()
        Me.Label95 = New System.Windows.Forms.Label()
        Me.lblUart0 = New System.Windows.Forms.Label()
        Me.lblUart1 = New System.Windows.Forms.Label()
        Me.lblUart2 = New System.Windows.Forms.Label()
        Me.lblUart3 = New System.Windows.Forms.Label()
        Me.lblUart4 = New System.Windows.Forms.Label()
        Me.lblUart5 = New System.Windows.Forms.Label()
        Me.lblUart6 = New System.Windows.Forms.Label()
        Me.lblUart7 = New System.Windows.Forms.Label()
        Me.lblUart8 = New System.Windows.Forms.Label()
        Me.lblUart9 = New System.Windows.Forms.Label()
        Me.lblUart10 = New System.Windows.Forms.Label()
        Me.lblUart11 = New System.Windows.Forms.Label()
        Me.lblUart12 = New System.Windows.Forms.Label()
        Me.lblUart13 = New System.Windows.Forms.Label()
        Me.lblUart14 = New System.Windows.Forms.Label()
        Me.lblUart15 = New System.Windows.Forms.Label()
        Me.GroupBox21 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.txtMacId = New System.Windows.Forms.TextBox()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.txtUsbId = New System.Windows.Forms.TextBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.txtPcbRev = New System.Windows.Forms.TextBox()
        Me.Label88 = New System.Windows.Forms.Label()
        Me.txtBomRev = New System.Windows.Forms.TextBox()
        Me.btnSetFactory = New System.Windows.Forms.Button()
        Me.btnEraseFactory = New System.Windows.Forms.Button()
        Me.GroupBox23 = New System.Windows.Forms.GroupBox()
        Me.btnProgramApp = New System.Windows.Forms.Button()
        Me.lblStreamerApp = New System.Windows.Forms.Label()
        Me.pgsAppUpdate = New System.Windows.Forms.ProgressBar()
        Me.gbxFlashModule = New System.Windows.Forms.GroupBox()
        Me.btnFlashModule = New System.Windows.Forms.Button()
        Me.lblFlashUpdate = New System.Windows.Forms.Label()
        Me.pggFlashUpdate = New System.Windows.Forms.ProgressBar()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.gbxUSBInfo = New System.Windows.Forms.GroupBox()
        Me.lbPHY = New System.Windows.Forms.Label()
        Me.lbLink = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lbPhyTrainErrs = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lbPhyCrc32Errs = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lbPhyCrc16Errs = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.lbPhyCrc5Errs = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.lbPhyDispErrs = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.lbPhyUfwErrs = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.lbPhyOfwErrs = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.lbPhyDecErrs = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.lblTotalPhyErr = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.lbLink0 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.lbLink1 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.lbLink2 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.lbLink3 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.lbLink4 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.lbLink5 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.lbLink6 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.lbLink7 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.lbLink8 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.lbLink9 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.lbLink10 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.lbLink11 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.lbLink12 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.lbLink13 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.lbLink14 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.lblTotalLinkErr = New System.Windows.Forms.Label()
        Me.cbxAutoProgHD = New System.Windows.Forms.CheckBox()
        Me.btnCvrtHD = New System.Windows.Forms.Button()
        Me.btnCvrt4k = New System.Windows.Forms.Button()
        Me.rtbTerminal = New System.Windows.Forms.RichTextBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label96 = New System.Windows.Forms.Label()
        Me.Label97 = New System.Windows.Forms.Label()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.Label100 = New System.Windows.Forms.Label()
        Me.Label101 = New System.Windows.Forms.Label()
        Me.Label102 = New System.Windows.Forms.Label()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.Label104 = New System.Windows.Forms.Label()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.lblPhyRate = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox24.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox17.SuspendLayout()
        Me.GroupBox16.SuspendLayout()
        CType(Me.pbxCapture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        CType(Me.pbxCapture2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox18.SuspendLayout()
        Me.GroupBox19.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox20.SuspendLayout()
        Me.GroupBox22.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.gbxMixer.SuspendLayout()
        Me.GroupBox21.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox23.SuspendLayout()
        Me.gbxFlashModule.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.gbxUSBInfo.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1090, 660)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox14)
        Me.TabPage1.Controls.Add(Me.GroupBox24)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1082, 634)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Device"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.btnConnect)
        Me.GroupBox1.Controls.Add(Me.btnDisconnect)
        Me.GroupBox1.Controls.Add(Me.cbxAutoConnect)
        Me.GroupBox1.Controls.Add(Me.RichTextBox1)
        Me.GroupBox1.Controls.Add(Me.txtSendBytes)
        Me.GroupBox1.Controls.Add(Me.btnSend)
        Me.GroupBox1.Controls.Add(Me.btnReceive)
        Me.GroupBox1.Controls.Add(Me.btnSendSerial)
        Me.GroupBox1.Controls.Add(Me.btnSTX)
        Me.GroupBox1.Controls.Add(Me.btnETX)
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(660, 622)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "HID / serial console"
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(8, 19)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(90, 23)
        Me.btnConnect.TabIndex = 0
        Me.btnConnect.Text = "Connect"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'btnDisconnect
        '
        Me.btnDisconnect.Location = New System.Drawing.Point(104, 19)
        Me.btnDisconnect.Name = "btnDisconnect"
        Me.btnDisconnect.Size = New System.Drawing.Size(90, 23)
        Me.btnDisconnect.TabIndex = 1
        Me.btnDisconnect.Text = "Disconnect"
        Me.btnDisconnect.UseVisualStyleBackColor = True
        '
        'cbxAutoConnect
        '
        Me.cbxAutoConnect.AutoSize = True
        Me.cbxAutoConnect.Location = New System.Drawing.Point(206, 23)
        Me.cbxAutoConnect.Name = "cbxAutoConnect"
        Me.cbxAutoConnect.Size = New System.Drawing.Size(96, 17)
        Me.cbxAutoConnect.TabIndex = 2
        Me.cbxAutoConnect.Text = "Auto connect"
        Me.cbxAutoConnect.UseVisualStyleBackColor = True
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.Location = New System.Drawing.Point(8, 48)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(644, 536)
        Me.RichTextBox1.TabIndex = 3
        Me.RichTextBox1.Text = ""
        '
        'txtSendBytes
        '
        Me.txtSendBytes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.txtSendBytes.Location = New System.Drawing.Point(8, 592)
        Me.txtSendBytes.Name = "txtSendBytes"
        Me.txtSendBytes.Size = New System.Drawing.Size(250, 20)
        Me.txtSendBytes.TabIndex = 4
        '
        'btnSend
        '
        Me.btnSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSend.Location = New System.Drawing.Point(264, 590)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(70, 23)
        Me.btnSend.TabIndex = 5
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnReceive
        '
        Me.btnReceive.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnReceive.Location = New System.Drawing.Point(340, 590)
        Me.btnReceive.Name = "btnReceive"
        Me.btnReceive.Size = New System.Drawing.Size(70, 23)
        Me.btnReceive.TabIndex = 6
        Me.btnReceive.Text = "Receive"
        Me.btnReceive.UseVisualStyleBackColor = True
        '
        'btnSendSerial
        '
        Me.btnSendSerial.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSendSerial.Location = New System.Drawing.Point(416, 590)
        Me.btnSendSerial.Name = "btnSendSerial"
        Me.btnSendSerial.Size = New System.Drawing.Size(85, 23)
        Me.btnSendSerial.TabIndex = 7
        Me.btnSendSerial.Text = "Send serial"
        Me.btnSendSerial.UseVisualStyleBackColor = True
        '
        'btnSTX
        '
        Me.btnSTX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSTX.Location = New System.Drawing.Point(507, 590)
        Me.btnSTX.Name = "btnSTX"
        Me.btnSTX.Size = New System.Drawing.Size(60, 23)
        Me.btnSTX.TabIndex = 8
        Me.btnSTX.Text = "STX"
        Me.btnSTX.UseVisualStyleBackColor = True
        '
        'btnETX
        '
        Me.btnETX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnETX.Location = New System.Drawing.Point(573, 590)
        Me.btnETX.Name = "btnETX"
        Me.btnETX.Size = New System.Drawing.Size(60, 23)
        Me.btnETX.TabIndex = 9
        Me.btnETX.Text = "ETX"
        Me.btnETX.UseVisualStyleBackColor = True
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox14.Location = New System.Drawing.Point(672, 6)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(404, 250)
        Me.GroupBox14.TabIndex = 1
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Device information"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label16, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblFX3Version, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label18, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblFPGAVersion, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label20, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblEDIDVersion, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Label91, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblAppVersion, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Label6, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblVendorPRoductID, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Label85, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblMacAddress, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.Label54, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblIpAddress, 1, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.Label21, 0, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.lblVideoInputDetection, 1, 7)
        Me.TableLayoutPanel1.Controls.Add(Me.Label77, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.lblVideoInputDetection2, 1, 8)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(8, 19)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 9
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 11.11111!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(388, 222)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label16
        '
        Me.Label16.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(3, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(76, 13)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "FX3 version:"
        '
        'lblFX3Version
        '
        Me.lblFX3Version.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFX3Version.AutoSize = True
        Me.lblFX3Version.Location = New System.Drawing.Point(3, 0)
        Me.lblFX3Version.Name = "lblFX3Version"
        Me.lblFX3Version.Size = New System.Drawing.Size(89, 13)
        Me.lblFX3Version.TabIndex = 1
        Me.lblFX3Version.Text = "Not connected!"
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(3, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(83, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "FPGA version:"
        '
        'lblFPGAVersion
        '
        Me.lblFPGAVersion.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblFPGAVersion.AutoSize = True
        Me.lblFPGAVersion.Location = New System.Drawing.Point(3, 0)
        Me.lblFPGAVersion.Name = "lblFPGAVersion"
        Me.lblFPGAVersion.Size = New System.Drawing.Size(89, 13)
        Me.lblFPGAVersion.TabIndex = 3
        Me.lblFPGAVersion.Text = "Not connected!"
        '
        'Label20
        '
        Me.Label20.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(3, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(83, 13)
        Me.Label20.TabIndex = 4
        Me.Label20.Text = "EDID version:"
        '
        'lblEDIDVersion
        '
        Me.lblEDIDVersion.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblEDIDVersion.AutoSize = True
        Me.lblEDIDVersion.Location = New System.Drawing.Point(3, 0)
        Me.lblEDIDVersion.Name = "lblEDIDVersion"
        Me.lblEDIDVersion.Size = New System.Drawing.Size(89, 13)
        Me.lblEDIDVersion.TabIndex = 5
        Me.lblEDIDVersion.Text = "Not connected!"
        '
        'Label91
        '
        Me.Label91.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label91.AutoSize = True
        Me.Label91.Location = New System.Drawing.Point(3, 0)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(76, 13)
        Me.Label91.TabIndex = 6
        Me.Label91.Text = "App version:"
        '
        'lblAppVersion
        '
        Me.lblAppVersion.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblAppVersion.AutoSize = True
        Me.lblAppVersion.Location = New System.Drawing.Point(3, 0)
        Me.lblAppVersion.Name = "lblAppVersion"
        Me.lblAppVersion.Size = New System.Drawing.Size(89, 13)
        Me.lblAppVersion.TabIndex = 7
        Me.lblAppVersion.Text = "Not connected!"
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(114, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Vendor-Product ID:"
        '
        'lblVendorPRoductID
        '
        Me.lblVendorPRoductID.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblVendorPRoductID.AutoSize = True
        Me.lblVendorPRoductID.Location = New System.Drawing.Point(3, 0)
        Me.lblVendorPRoductID.Name = "lblVendorPRoductID"
        Me.lblVendorPRoductID.Size = New System.Drawing.Size(89, 13)
        Me.lblVendorPRoductID.TabIndex = 9
        Me.lblVendorPRoductID.Text = "Not connected!"
        '
        'Label85
        '
        Me.Label85.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label85.AutoSize = True
        Me.Label85.Location = New System.Drawing.Point(3, 0)
        Me.Label85.Name = "Label85"
        Me.Label85.Size = New System.Drawing.Size(76, 13)
        Me.Label85.TabIndex = 10
        Me.Label85.Text = "MAC address:"
        '
        'lblMacAddress
        '
        Me.lblMacAddress.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblMacAddress.AutoSize = True
        Me.lblMacAddress.Location = New System.Drawing.Point(3, 0)
        Me.lblMacAddress.Name = "lblMacAddress"
        Me.lblMacAddress.Size = New System.Drawing.Size(89, 13)
        Me.lblMacAddress.TabIndex = 11
        Me.lblMacAddress.Text = "Not connected!"
        '
        'Label54
        '
        Me.Label54.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(3, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(70, 13)
        Me.Label54.TabIndex = 12
        Me.Label54.Text = "IP address:"
        '
        'lblIpAddress
        '
        Me.lblIpAddress.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblIpAddress.AutoSize = True
        Me.lblIpAddress.Location = New System.Drawing.Point(3, 0)
        Me.lblIpAddress.Name = "lblIpAddress"
        Me.lblIpAddress.Size = New System.Drawing.Size(89, 13)
        Me.lblIpAddress.TabIndex = 13
        Me.lblIpAddress.Text = "Not connected!"
        '
        'Label21
        '
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(3, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(89, 13)
        Me.Label21.TabIndex = 14
        Me.Label21.Text = "Video input 1:"
        '
        'lblVideoInputDetection
        '
        Me.lblVideoInputDetection.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblVideoInputDetection.AutoSize = True
        Me.lblVideoInputDetection.Location = New System.Drawing.Point(3, 0)
        Me.lblVideoInputDetection.Name = "lblVideoInputDetection"
        Me.lblVideoInputDetection.Size = New System.Drawing.Size(89, 13)
        Me.lblVideoInputDetection.TabIndex = 15
        Me.lblVideoInputDetection.Text = "Not connected!"
        '
        'Label77
        '
        Me.Label77.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label77.AutoSize = True
        Me.Label77.Location = New System.Drawing.Point(3, 0)
        Me.Label77.Name = "Label77"
        Me.Label77.Size = New System.Drawing.Size(89, 13)
        Me.Label77.TabIndex = 16
        Me.Label77.Text = "Video input 2:"
        '
        'lblVideoInputDetection2
        '
        Me.lblVideoInputDetection2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblVideoInputDetection2.AutoSize = True
        Me.lblVideoInputDetection2.Location = New System.Drawing.Point(3, 0)
        Me.lblVideoInputDetection2.Name = "lblVideoInputDetection2"
        Me.lblVideoInputDetection2.Size = New System.Drawing.Size(89, 13)
        Me.lblVideoInputDetection2.TabIndex = 17
        Me.lblVideoInputDetection2.Text = "Not connected!"
        '
        'GroupBox24
        '
        Me.GroupBox24.Controls.Add(Me.btnResetFX3)
        Me.GroupBox24.Controls.Add(Me.btnPutInBootloader)
        Me.GroupBox24.Controls.Add(Me.btnSetTime)
        Me.GroupBox24.Controls.Add(Me.cbxResetLoop)
        Me.GroupBox24.Controls.Add(Me.btnInput1)
        Me.GroupBox24.Controls.Add(Me.btnInput2)
        Me.GroupBox24.Controls.Add(Me.btnInput3)
        Me.GroupBox24.Controls.Add(Me.btnInput4)
        Me.GroupBox24.Controls.Add(Me.btnTestLan)
        Me.GroupBox24.Location = New System.Drawing.Point(672, 262)
        Me.GroupBox24.Name = "GroupBox24"
        Me.GroupBox24.Size = New System.Drawing.Size(404, 84)
        Me.GroupBox24.TabIndex = 2
        Me.GroupBox24.TabStop = False
        Me.GroupBox24.Text = "Device control"
        '
        'btnResetFX3
        '
        Me.btnResetFX3.Location = New System.Drawing.Point(8, 19)
        Me.btnResetFX3.Name = "btnResetFX3"
        Me.btnResetFX3.Size = New System.Drawing.Size(80, 23)
        Me.btnResetFX3.TabIndex = 0
        Me.btnResetFX3.Text = "Reset FX3"
        Me.btnResetFX3.UseVisualStyleBackColor = True
        '
        'btnPutInBootloader
        '
        Me.btnPutInBootloader.Location = New System.Drawing.Point(94, 19)
        Me.btnPutInBootloader.Name = "btnPutInBootloader"
        Me.btnPutInBootloader.Size = New System.Drawing.Size(110, 23)
        Me.btnPutInBootloader.TabIndex = 1
        Me.btnPutInBootloader.Text = "Put in bootloader"
        Me.btnPutInBootloader.UseVisualStyleBackColor = True
        '
        'btnSetTime
        '
        Me.btnSetTime.Location = New System.Drawing.Point(210, 19)
        Me.btnSetTime.Name = "btnSetTime"
        Me.btnSetTime.Size = New System.Drawing.Size(80, 23)
        Me.btnSetTime.TabIndex = 2
        Me.btnSetTime.Text = "Set time"
        Me.btnSetTime.UseVisualStyleBackColor = True
        '
        'cbxResetLoop
        '
        Me.cbxResetLoop.AutoSize = True
        Me.cbxResetLoop.Location = New System.Drawing.Point(300, 23)
        Me.cbxResetLoop.Name = "cbxResetLoop"
        Me.cbxResetLoop.Size = New System.Drawing.Size(84, 17)
        Me.cbxResetLoop.TabIndex = 3
        Me.cbxResetLoop.Text = "Reset loop"
        Me.cbxResetLoop.UseVisualStyleBackColor = True
        '
        'btnInput1
        '
        Me.btnInput1.Location = New System.Drawing.Point(8, 50)
        Me.btnInput1.Name = "btnInput1"
        Me.btnInput1.Size = New System.Drawing.Size(70, 23)
        Me.btnInput1.TabIndex = 4
        Me.btnInput1.Text = "Input 1"
        Me.btnInput1.UseVisualStyleBackColor = True
        '
        'btnInput2
        '
        Me.btnInput2.Location = New System.Drawing.Point(84, 50)
        Me.btnInput2.Name = "btnInput2"
        Me.btnInput2.Size = New System.Drawing.Size(70, 23)
        Me.btnInput2.TabIndex = 5
        Me.btnInput2.Text = "Input 2"
        Me.btnInput2.UseVisualStyleBackColor = True
        '
        'btnInput3
        '
        Me.btnInput3.Location = New System.Drawing.Point(160, 50)
        Me.btnInput3.Name = "btnInput3"
        Me.btnInput3.Size = New System.Drawing.Size(70, 23)
        Me.btnInput3.TabIndex = 6
        Me.btnInput3.Text = "Input 3"
        Me.btnInput3.UseVisualStyleBackColor = True
        '
        'btnInput4
        '
        Me.btnInput4.Location = New System.Drawing.Point(236, 50)
        Me.btnInput4.Name = "btnInput4"
        Me.btnInput4.Size = New System.Drawing.Size(70, 23)
        Me.btnInput4.TabIndex = 7
        Me.btnInput4.Text = "Input 4"
        Me.btnInput4.UseVisualStyleBackColor = True
        '
        'btnTestLan
        '
        Me.btnTestLan.Location = New System.Drawing.Point(312, 50)
        Me.btnTestLan.Name = "btnTestLan"
        Me.btnTestLan.Size = New System.Drawing.Size(80, 23)
        Me.btnTestLan.TabIndex = 8
        Me.btnTestLan.Text = "Test LAN"
        Me.btnTestLan.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnRefresh)
        Me.TabPage2.Controls.Add(Me.cbxUseanalyser)
        Me.TabPage2.Controls.Add(Me.GroupBox17)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.cbxAudioDevice)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.cbxAudioRender)
        Me.TabPage2.Controls.Add(Me.bntPlayAudio)
        Me.TabPage2.Controls.Add(Me.btnStopAudio)
        Me.TabPage2.Controls.Add(Me.GroupBox16)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.Label22)
        Me.TabPage2.Controls.Add(Me.cbxDevice)
        Me.TabPage2.Controls.Add(Me.btnPlay)
        Me.TabPage2.Controls.Add(Me.btnStop)
        Me.TabPage2.Controls.Add(Me.cbxCaps)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.cbxFrameRate)
        Me.TabPage2.Controls.Add(Me.cbxExternalWindow)
        Me.TabPage2.Controls.Add(Me.GroupBox18)
        Me.TabPage2.Controls.Add(Me.Label81)
        Me.TabPage2.Controls.Add(Me.cbxDevice2)
        Me.TabPage2.Controls.Add(Me.btnPlay2)
        Me.TabPage2.Controls.Add(Me.btnStop2)
        Me.TabPage2.Controls.Add(Me.cbxCaps2)
        Me.TabPage2.Controls.Add(Me.Label61)
        Me.TabPage2.Controls.Add(Me.cbxFrameRate2)
        Me.TabPage2.Controls.Add(Me.cbxExternalWindow2)
        Me.TabPage2.Controls.Add(Me.GroupBox19)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1082, 634)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Video"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(4, 6)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(124, 23)
        Me.btnRefresh.TabIndex = 0
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'cbxUseanalyser
        '
        Me.cbxUseanalyser.AutoSize = True
        Me.cbxUseanalyser.Location = New System.Drawing.Point(6, 35)
        Me.cbxUseanalyser.Name = "cbxUseanalyser"
        Me.cbxUseanalyser.Size = New System.Drawing.Size(96, 17)
        Me.cbxUseanalyser.TabIndex = 1
        Me.cbxUseanalyser.Text = "Use analyser"
        Me.cbxUseanalyser.UseVisualStyleBackColor = True
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.Label23)
        Me.GroupBox17.Controls.Add(Me.Label24)
        Me.GroupBox17.Controls.Add(Me.Label26)
        Me.GroupBox17.Controls.Add(Me.Label25)
        Me.GroupBox17.Controls.Add(Me.Label28)
        Me.GroupBox17.Controls.Add(Me.Label27)
        Me.GroupBox17.Location = New System.Drawing.Point(2, 58)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(128, 164)
        Me.GroupBox17.TabIndex = 2
        Me.GroupBox17.TabStop = False
        Me.GroupBox17.Text = "Analyser"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(6, 16)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(45, 13)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "Format:"
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(6, 33)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(118, 28)
        Me.Label24.TabIndex = 1
        Me.Label24.Text = ""
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(6, 62)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(27, 13)
        Me.Label26.TabIndex = 2
        Me.Label26.Text = "PTS:"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(6, 79)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(118, 28)
        Me.Label25.TabIndex = 3
        Me.Label25.Text = ""
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(6, 108)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(64, 13)
        Me.Label28.TabIndex = 4
        Me.Label28.Text = "PTS delta:"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(6, 125)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(118, 28)
        Me.Label27.TabIndex = 5
        Me.Label27.Text = ""
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 230)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Audio in:"
        '
        'cbxAudioDevice
        '
        Me.cbxAudioDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAudioDevice.DropDownWidth = 300
        Me.cbxAudioDevice.FormattingEnabled = True
        Me.cbxAudioDevice.Location = New System.Drawing.Point(4, 246)
        Me.cbxAudioDevice.Name = "cbxAudioDevice"
        Me.cbxAudioDevice.Size = New System.Drawing.Size(124, 21)
        Me.cbxAudioDevice.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 276)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Audio out:"
        '
        'cbxAudioRender
        '
        Me.cbxAudioRender.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxAudioRender.DropDownWidth = 300
        Me.cbxAudioRender.FormattingEnabled = True
        Me.cbxAudioRender.Location = New System.Drawing.Point(4, 292)
        Me.cbxAudioRender.Name = "cbxAudioRender"
        Me.cbxAudioRender.Size = New System.Drawing.Size(124, 21)
        Me.cbxAudioRender.TabIndex = 6
        '
        'bntPlayAudio
        '
        Me.bntPlayAudio.Location = New System.Drawing.Point(4, 322)
        Me.bntPlayAudio.Name = "bntPlayAudio"
        Me.bntPlayAudio.Size = New System.Drawing.Size(124, 23)
        Me.bntPlayAudio.TabIndex = 7
        Me.bntPlayAudio.Text = "Play audio"
        Me.bntPlayAudio.UseVisualStyleBackColor = True
        '
        'btnStopAudio
        '
        Me.btnStopAudio.Location = New System.Drawing.Point(4, 351)
        Me.btnStopAudio.Name = "btnStopAudio"
        Me.btnStopAudio.Size = New System.Drawing.Size(124, 23)
        Me.btnStopAudio.TabIndex = 8
        Me.btnStopAudio.Text = "Stop audio"
        Me.btnStopAudio.UseVisualStyleBackColor = True
        '
        'GroupBox16
        '
        Me.GroupBox16.Controls.Add(Me.pbxCapture)
        Me.GroupBox16.Location = New System.Drawing.Point(154, 0)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(476, 448)
        Me.GroupBox16.TabIndex = 9
        Me.GroupBox16.TabStop = False
        Me.GroupBox16.Text = "Input 1"
        '
        'pbxCapture
        '
        Me.pbxCapture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbxCapture.Location = New System.Drawing.Point(3, 16)
        Me.pbxCapture.Name = "pbxCapture"
        Me.pbxCapture.Size = New System.Drawing.Size(470, 429)
        Me.pbxCapture.TabIndex = 0
        Me.pbxCapture.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.pbxCapture2)
        Me.GroupBox5.Location = New System.Drawing.Point(630, 0)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(476, 448)
        Me.GroupBox5.TabIndex = 10
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Input 2"
        '
        'pbxCapture2
        '
        Me.pbxCapture2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pbxCapture2.Location = New System.Drawing.Point(3, 16)
        Me.pbxCapture2.Name = "pbxCapture2"
        Me.pbxCapture2.Size = New System.Drawing.Size(470, 429)
        Me.pbxCapture2.TabIndex = 0
        Me.pbxCapture2.TabStop = False
        '
        'Label22
        '
        Me.Label22.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(136, 463)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(58, 13)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "Device 1:"
        '
        'cbxDevice
        '
        Me.cbxDevice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxDevice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDevice.FormattingEnabled = True
        Me.cbxDevice.Location = New System.Drawing.Point(194, 459)
        Me.cbxDevice.Name = "cbxDevice"
        Me.cbxDevice.Size = New System.Drawing.Size(222, 21)
        Me.cbxDevice.TabIndex = 12
        '
        'btnPlay
        '
        Me.btnPlay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPlay.Location = New System.Drawing.Point(424, 458)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Size = New System.Drawing.Size(70, 23)
        Me.btnPlay.TabIndex = 13
        Me.btnPlay.Text = "Play"
        Me.btnPlay.UseVisualStyleBackColor = True
        '
        'btnStop
        '
        Me.btnStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStop.Location = New System.Drawing.Point(500, 458)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(70, 23)
        Me.btnStop.TabIndex = 14
        Me.btnStop.Text = "Stop"
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'cbxCaps
        '
        Me.cbxCaps.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxCaps.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCaps.FormattingEnabled = True
        Me.cbxCaps.Location = New System.Drawing.Point(194, 486)
        Me.cbxCaps.Name = "cbxCaps"
        Me.cbxCaps.Size = New System.Drawing.Size(222, 21)
        Me.cbxCaps.TabIndex = 15
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(424, 490)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "fps:"
        '
        'cbxFrameRate
        '
        Me.cbxFrameRate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxFrameRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cbxFrameRate.FormattingEnabled = True
        Me.cbxFrameRate.Location = New System.Drawing.Point(452, 486)
        Me.cbxFrameRate.Name = "cbxFrameRate"
        Me.cbxFrameRate.Size = New System.Drawing.Size(60, 21)
        Me.cbxFrameRate.TabIndex = 17
        '
        'cbxExternalWindow
        '
        Me.cbxExternalWindow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxExternalWindow.AutoSize = True
        Me.cbxExternalWindow.Location = New System.Drawing.Point(196, 512)
        Me.cbxExternalWindow.Name = "cbxExternalWindow"
        Me.cbxExternalWindow.Size = New System.Drawing.Size(115, 17)
        Me.cbxExternalWindow.TabIndex = 18
        Me.cbxExternalWindow.Text = "External window"
        Me.cbxExternalWindow.UseVisualStyleBackColor = True
        '
        'GroupBox18
        '
        Me.GroupBox18.Controls.Add(Me.Label83)
        Me.GroupBox18.Controls.Add(Me.lblInstantFrameRate)
        Me.GroupBox18.Controls.Add(Me.Label33)
        Me.GroupBox18.Controls.Add(Me.lblAverageFrameRate)
        Me.GroupBox18.Controls.Add(Me.Label32)
        Me.GroupBox18.Controls.Add(Me.lblFrameDisplayed)
        Me.GroupBox18.Controls.Add(Me.Label31)
        Me.GroupBox18.Controls.Add(Me.lblFrameDropped)
        Me.GroupBox18.Controls.Add(Me.Label30)
        Me.GroupBox18.Controls.Add(Me.lblJitter)
        Me.GroupBox18.Controls.Add(Me.lblAverageSyncOffset)
        Me.GroupBox18.Controls.Add(Me.lblSyncOffset)
        Me.GroupBox18.Controls.Add(Me.Label29)
        Me.GroupBox18.Controls.Add(Me.lblDevSyncOffset)
        Me.GroupBox18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox18.Location = New System.Drawing.Point(133, 534)
        Me.GroupBox18.Name = "GroupBox18"
        Me.GroupBox18.Size = New System.Drawing.Size(462, 94)
        Me.GroupBox18.TabIndex = 19
        Me.GroupBox18.TabStop = False
        Me.GroupBox18.Text = "Input 1 statistics"
        '
        'Label83
        '
        Me.Label83.AutoSize = True
        Me.Label83.Location = New System.Drawing.Point(8, 17)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(76, 13)
        Me.Label83.TabIndex = 0
        Me.Label83.Text = "Instant fps:"
        '
        'lblInstantFrameRate
        '
        Me.lblInstantFrameRate.AutoSize = True
        Me.lblInstantFrameRate.Location = New System.Drawing.Point(116, 17)
        Me.lblInstantFrameRate.Name = "lblInstantFrameRate"
        Me.lblInstantFrameRate.Size = New System.Drawing.Size(2, 13)
        Me.lblInstantFrameRate.TabIndex = 1
        Me.lblInstantFrameRate.Text = ""
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(8, 35)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(76, 13)
        Me.Label33.TabIndex = 2
        Me.Label33.Text = "Average fps:"
        '
        'lblAverageFrameRate
        '
        Me.lblAverageFrameRate.AutoSize = True
        Me.lblAverageFrameRate.Location = New System.Drawing.Point(116, 35)
        Me.lblAverageFrameRate.Name = "lblAverageFrameRate"
        Me.lblAverageFrameRate.Size = New System.Drawing.Size(2, 13)
        Me.lblAverageFrameRate.TabIndex = 3
        Me.lblAverageFrameRate.Text = ""
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(8, 53)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(107, 13)
        Me.Label32.TabIndex = 4
        Me.Label32.Text = "Frames displayed:"
        '
        'lblFrameDisplayed
        '
        Me.lblFrameDisplayed.AutoSize = True
        Me.lblFrameDisplayed.Location = New System.Drawing.Point(116, 53)
        Me.lblFrameDisplayed.Name = "lblFrameDisplayed"
        Me.lblFrameDisplayed.Size = New System.Drawing.Size(2, 13)
        Me.lblFrameDisplayed.TabIndex = 5
        Me.lblFrameDisplayed.Text = ""
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(8, 71)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(95, 13)
        Me.Label31.TabIndex = 6
        Me.Label31.Text = "Frames dropped:"
        '
        'lblFrameDropped
        '
        Me.lblFrameDropped.AutoSize = True
        Me.lblFrameDropped.Location = New System.Drawing.Point(116, 71)
        Me.lblFrameDropped.Name = "lblFrameDropped"
        Me.lblFrameDropped.Size = New System.Drawing.Size(2, 13)
        Me.lblFrameDropped.TabIndex = 7
        Me.lblFrameDropped.Text = ""
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(239, 17)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(45, 13)
        Me.Label30.TabIndex = 8
        Me.Label30.Text = "Jitter:"
        '
        'lblJitter
        '
        Me.lblJitter.AutoSize = True
        Me.lblJitter.Location = New System.Drawing.Point(347, 17)
        Me.lblJitter.Name = "lblJitter"
        Me.lblJitter.Size = New System.Drawing.Size(2, 13)
        Me.lblJitter.TabIndex = 9
        Me.lblJitter.Text = ""
        '
        'lblAverageSyncOffset
        '
        Me.lblAverageSyncOffset.AutoSize = True
        Me.lblAverageSyncOffset.Location = New System.Drawing.Point(239, 35)
        Me.lblAverageSyncOffset.Name = "lblAverageSyncOffset"
        Me.lblAverageSyncOffset.Size = New System.Drawing.Size(76, 13)
        Me.lblAverageSyncOffset.TabIndex = 10
        Me.lblAverageSyncOffset.Text = "Sync offset:"
        '
        'lblSyncOffset
        '
        Me.lblSyncOffset.AutoSize = True
        Me.lblSyncOffset.Location = New System.Drawing.Point(347, 35)
        Me.lblSyncOffset.Name = "lblSyncOffset"
        Me.lblSyncOffset.Size = New System.Drawing.Size(2, 13)
        Me.lblSyncOffset.TabIndex = 11
        Me.lblSyncOffset.Text = ""
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(239, 53)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(101, 13)
        Me.Label29.TabIndex = 12
        Me.Label29.Text = "Dev sync offset:"
        '
        'lblDevSyncOffset
        '
        Me.lblDevSyncOffset.AutoSize = True
        Me.lblDevSyncOffset.Location = New System.Drawing.Point(347, 53)
        Me.lblDevSyncOffset.Name = "lblDevSyncOffset"
        Me.lblDevSyncOffset.Size = New System.Drawing.Size(2, 13)
        Me.lblDevSyncOffset.TabIndex = 13
        Me.lblDevSyncOffset.Text = ""
        '
        'Label81
        '
        Me.Label81.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label81.AutoSize = True
        Me.Label81.Location = New System.Drawing.Point(616, 463)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(58, 13)
        Me.Label81.TabIndex = 20
        Me.Label81.Text = "Device 2:"
        '
        'cbxDevice2
        '
        Me.cbxDevice2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxDevice2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxDevice2.FormattingEnabled = True
        Me.cbxDevice2.Location = New System.Drawing.Point(674, 459)
        Me.cbxDevice2.Name = "cbxDevice2"
        Me.cbxDevice2.Size = New System.Drawing.Size(222, 21)
        Me.cbxDevice2.TabIndex = 21
        '
        'btnPlay2
        '
        Me.btnPlay2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPlay2.Location = New System.Drawing.Point(904, 458)
        Me.btnPlay2.Name = "btnPlay2"
        Me.btnPlay2.Size = New System.Drawing.Size(70, 23)
        Me.btnPlay2.TabIndex = 22
        Me.btnPlay2.Text = "Play"
        Me.btnPlay2.UseVisualStyleBackColor = True
        '
        'btnStop2
        '
        Me.btnStop2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStop2.Location = New System.Drawing.Point(980, 458)
        Me.btnStop2.Name = "btnStop2"
        Me.btnStop2.Size = New System.Drawing.Size(70, 23)
        Me.btnStop2.TabIndex = 23
        Me.btnStop2.Text = "Stop"
        Me.btnStop2.UseVisualStyleBackColor = True
        '
        'cbxCaps2
        '
        Me.cbxCaps2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxCaps2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxCaps2.FormattingEnabled = True
        Me.cbxCaps2.Location = New System.Drawing.Point(674, 486)
        Me.cbxCaps2.Name = "cbxCaps2"
        Me.cbxCaps2.Size = New System.Drawing.Size(222, 21)
        Me.cbxCaps2.TabIndex = 24
        '
        'Label61
        '
        Me.Label61.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(904, 490)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(27, 13)
        Me.Label61.TabIndex = 25
        Me.Label61.Text = "fps:"
        '
        'cbxFrameRate2
        '
        Me.cbxFrameRate2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxFrameRate2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cbxFrameRate2.FormattingEnabled = True
        Me.cbxFrameRate2.Location = New System.Drawing.Point(932, 486)
        Me.cbxFrameRate2.Name = "cbxFrameRate2"
        Me.cbxFrameRate2.Size = New System.Drawing.Size(60, 21)
        Me.cbxFrameRate2.TabIndex = 26
        '
        'cbxExternalWindow2
        '
        Me.cbxExternalWindow2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbxExternalWindow2.AutoSize = True
        Me.cbxExternalWindow2.Location = New System.Drawing.Point(676, 512)
        Me.cbxExternalWindow2.Name = "cbxExternalWindow2"
        Me.cbxExternalWindow2.Size = New System.Drawing.Size(115, 17)
        Me.cbxExternalWindow2.TabIndex = 27
        Me.cbxExternalWindow2.Text = "External window"
        Me.cbxExternalWindow2.UseVisualStyleBackColor = True
        '
        'GroupBox19
        '
        Me.GroupBox19.Controls.Add(Me.Label84)
        Me.GroupBox19.Controls.Add(Me.lblInstantFrameRate2)
        Me.GroupBox19.Controls.Add(Me.Label73)
        Me.GroupBox19.Controls.Add(Me.lblAverageFrameRate2)
        Me.GroupBox19.Controls.Add(Me.Label71)
        Me.GroupBox19.Controls.Add(Me.lblFrameDisplayed2)
        Me.GroupBox19.Controls.Add(Me.Label69)
        Me.GroupBox19.Controls.Add(Me.lblFrameDropped2)
        Me.GroupBox19.Controls.Add(Me.Label67)
        Me.GroupBox19.Controls.Add(Me.lblJitter2)
        Me.GroupBox19.Controls.Add(Me.Label65)
        Me.GroupBox19.Controls.Add(Me.lblSyncOffset2)
        Me.GroupBox19.Controls.Add(Me.Label63)
        Me.GroupBox19.Controls.Add(Me.lblDevSyncOffset2)
        Me.GroupBox19.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox19.Location = New System.Drawing.Point(613, 534)
        Me.GroupBox19.Name = "GroupBox19"
        Me.GroupBox19.Size = New System.Drawing.Size(462, 94)
        Me.GroupBox19.TabIndex = 28
        Me.GroupBox19.TabStop = False
        Me.GroupBox19.Text = "Input 2 statistics"
        '
        'Label84
        '
        Me.Label84.AutoSize = True
        Me.Label84.Location = New System.Drawing.Point(8, 17)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(76, 13)
        Me.Label84.TabIndex = 0
        Me.Label84.Text = "Instant fps:"
        '
        'lblInstantFrameRate2
        '
        Me.lblInstantFrameRate2.AutoSize = True
        Me.lblInstantFrameRate2.Location = New System.Drawing.Point(116, 17)
        Me.lblInstantFrameRate2.Name = "lblInstantFrameRate2"
        Me.lblInstantFrameRate2.Size = New System.Drawing.Size(2, 13)
        Me.lblInstantFrameRate2.TabIndex = 1
        Me.lblInstantFrameRate2.Text = ""
        '
        'Label73
        '
        Me.Label73.AutoSize = True
        Me.Label73.Location = New System.Drawing.Point(8, 35)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(76, 13)
        Me.Label73.TabIndex = 2
        Me.Label73.Text = "Average fps:"
        '
        'lblAverageFrameRate2
        '
        Me.lblAverageFrameRate2.AutoSize = True
        Me.lblAverageFrameRate2.Location = New System.Drawing.Point(116, 35)
        Me.lblAverageFrameRate2.Name = "lblAverageFrameRate2"
        Me.lblAverageFrameRate2.Size = New System.Drawing.Size(2, 13)
        Me.lblAverageFrameRate2.TabIndex = 3
        Me.lblAverageFrameRate2.Text = ""
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(8, 53)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(107, 13)
        Me.Label71.TabIndex = 4
        Me.Label71.Text = "Frames displayed:"
        '
        'lblFrameDisplayed2
        '
        Me.lblFrameDisplayed2.AutoSize = True
        Me.lblFrameDisplayed2.Location = New System.Drawing.Point(116, 53)
        Me.lblFrameDisplayed2.Name = "lblFrameDisplayed2"
        Me.lblFrameDisplayed2.Size = New System.Drawing.Size(2, 13)
        Me.lblFrameDisplayed2.TabIndex = 5
        Me.lblFrameDisplayed2.Text = ""
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(8, 71)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(95, 13)
        Me.Label69.TabIndex = 6
        Me.Label69.Text = "Frames dropped:"
        '
        'lblFrameDropped2
        '
        Me.lblFrameDropped2.AutoSize = True
        Me.lblFrameDropped2.Location = New System.Drawing.Point(116, 71)
        Me.lblFrameDropped2.Name = "lblFrameDropped2"
        Me.lblFrameDropped2.Size = New System.Drawing.Size(2, 13)
        Me.lblFrameDropped2.TabIndex = 7
        Me.lblFrameDropped2.Text = ""
        '
        'Label67
        '
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(239, 17)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(45, 13)
        Me.Label67.TabIndex = 8
        Me.Label67.Text = "Jitter:"
        '
        'lblJitter2
        '
        Me.lblJitter2.AutoSize = True
        Me.lblJitter2.Location = New System.Drawing.Point(347, 17)
        Me.lblJitter2.Name = "lblJitter2"
        Me.lblJitter2.Size = New System.Drawing.Size(2, 13)
        Me.lblJitter2.TabIndex = 9
        Me.lblJitter2.Text = ""
        '
        'Label65
        '
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(239, 35)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(76, 13)
        Me.Label65.TabIndex = 10
        Me.Label65.Text = "Sync offset:"
        '
        'lblSyncOffset2
        '
        Me.lblSyncOffset2.AutoSize = True
        Me.lblSyncOffset2.Location = New System.Drawing.Point(347, 35)
        Me.lblSyncOffset2.Name = "lblSyncOffset2"
        Me.lblSyncOffset2.Size = New System.Drawing.Size(2, 13)
        Me.lblSyncOffset2.TabIndex = 11
        Me.lblSyncOffset2.Text = ""
        '
        'Label63
        '
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(239, 53)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(101, 13)
        Me.Label63.TabIndex = 12
        Me.Label63.Text = "Dev sync offset:"
        '
        'lblDevSyncOffset2
        '
        Me.lblDevSyncOffset2.AutoSize = True
        Me.lblDevSyncOffset2.Location = New System.Drawing.Point(347, 53)
        Me.lblDevSyncOffset2.Name = "lblDevSyncOffset2"
        Me.lblDevSyncOffset2.Size = New System.Drawing.Size(2, 13)
        Me.lblDevSyncOffset2.TabIndex = 13
        Me.lblDevSyncOffset2.Text = ""
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox7)
        Me.TabPage3.Controls.Add(Me.GroupBox10)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox20)
        Me.TabPage3.Controls.Add(Me.GroupBox22)
        Me.TabPage3.Controls.Add(Me.Button1)
        Me.TabPage3.Controls.Add(Me.Button2)
        Me.TabPage3.Controls.Add(Me.Label92)
        Me.TabPage3.Controls.Add(Me.TextBox1)
        Me.TabPage3.Controls.Add(Me.Label93)
        Me.TabPage3.Controls.Add(Me.TextBox2)
        Me.TabPage3.Controls.Add(Me.Label94)
        Me.TabPage3.Controls.Add(Me.txtDescriptor)
        Me.TabPage3.Controls.Add(Me.btnGetDescriptor)
        Me.TabPage3.Controls.Add(Me.btnSetDescriptor)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1082, 634)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Registers"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.txtFX3Register)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.txtFX3RegisterValue)
        Me.GroupBox3.Controls.Add(Me.btnGetFX3Register)
        Me.GroupBox3.Controls.Add(Me.btnSetFX3Register)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(354, 140)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "FX3 register"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Register:"
        '
        'txtFX3Register
        '
        Me.txtFX3Register.Location = New System.Drawing.Point(100, 22)
        Me.txtFX3Register.MaxLength = 2
        Me.txtFX3Register.Name = "txtFX3Register"
        Me.txtFX3Register.Size = New System.Drawing.Size(70, 20)
        Me.txtFX3Register.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(39, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Value:"
        '
        'txtFX3RegisterValue
        '
        Me.txtFX3RegisterValue.Location = New System.Drawing.Point(100, 49)
        Me.txtFX3RegisterValue.MaxLength = 2
        Me.txtFX3RegisterValue.Name = "txtFX3RegisterValue"
        Me.txtFX3RegisterValue.Size = New System.Drawing.Size(70, 20)
        Me.txtFX3RegisterValue.TabIndex = 3
        '
        'btnGetFX3Register
        '
        Me.btnGetFX3Register.Location = New System.Drawing.Point(186, 21)
        Me.btnGetFX3Register.Name = "btnGetFX3Register"
        Me.btnGetFX3Register.Size = New System.Drawing.Size(75, 23)
        Me.btnGetFX3Register.TabIndex = 4
        Me.btnGetFX3Register.Text = "Get"
        Me.btnGetFX3Register.UseVisualStyleBackColor = True
        '
        'btnSetFX3Register
        '
        Me.btnSetFX3Register.Location = New System.Drawing.Point(267, 21)
        Me.btnSetFX3Register.Name = "btnSetFX3Register"
        Me.btnSetFX3Register.Size = New System.Drawing.Size(75, 23)
        Me.btnSetFX3Register.TabIndex = 5
        Me.btnSetFX3Register.Text = "Set"
        Me.btnSetFX3Register.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label12)
        Me.GroupBox7.Controls.Add(Me.txtFPGARegister)
        Me.GroupBox7.Controls.Add(Me.Label11)
        Me.GroupBox7.Controls.Add(Me.txtFPGAValue)
        Me.GroupBox7.Controls.Add(Me.btnGetFPGA)
        Me.GroupBox7.Controls.Add(Me.btnSetFPGA)
        Me.GroupBox7.Controls.Add(Me.rbtnConfig)
        Me.GroupBox7.Controls.Add(Me.rbtnStatus)
        Me.GroupBox7.Controls.Add(Me.btnDumpFpgaRegisters)
        Me.GroupBox7.Location = New System.Drawing.Point(6, 152)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(354, 140)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "FPGA register"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 25)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Register:"
        '
        'txtFPGARegister
        '
        Me.txtFPGARegister.Location = New System.Drawing.Point(100, 22)
        Me.txtFPGARegister.MaxLength = 2
        Me.txtFPGARegister.Name = "txtFPGARegister"
        Me.txtFPGARegister.Size = New System.Drawing.Size(70, 20)
        Me.txtFPGARegister.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 52)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Value:"
        '
        'txtFPGAValue
        '
        Me.txtFPGAValue.Location = New System.Drawing.Point(100, 49)
        Me.txtFPGAValue.MaxLength = 2
        Me.txtFPGAValue.Name = "txtFPGAValue"
        Me.txtFPGAValue.Size = New System.Drawing.Size(70, 20)
        Me.txtFPGAValue.TabIndex = 3
        '
        'btnGetFPGA
        '
        Me.btnGetFPGA.Location = New System.Drawing.Point(186, 21)
        Me.btnGetFPGA.Name = "btnGetFPGA"
        Me.btnGetFPGA.Size = New System.Drawing.Size(75, 23)
        Me.btnGetFPGA.TabIndex = 4
        Me.btnGetFPGA.Text = "Get"
        Me.btnGetFPGA.UseVisualStyleBackColor = True
        '
        'btnSetFPGA
        '
        Me.btnSetFPGA.Location = New System.Drawing.Point(267, 21)
        Me.btnSetFPGA.Name = "btnSetFPGA"
        Me.btnSetFPGA.Size = New System.Drawing.Size(75, 23)
        Me.btnSetFPGA.TabIndex = 5
        Me.btnSetFPGA.Text = "Set"
        Me.btnSetFPGA.UseVisualStyleBackColor = True
        '
        'rbtnConfig
        '
        Me.rbtnConfig.AutoSize = True
        Me.rbtnConfig.Checked = True
        Me.rbtnConfig.Location = New System.Drawing.Point(100, 79)
        Me.rbtnConfig.Name = "rbtnConfig"
        Me.rbtnConfig.Size = New System.Drawing.Size(59, 17)
        Me.rbtnConfig.TabIndex = 6
        Me.rbtnConfig.TabStop = True
        Me.rbtnConfig.Text = "Config"
        Me.rbtnConfig.UseVisualStyleBackColor = True
        '
        'rbtnStatus
        '
        Me.rbtnStatus.AutoSize = True
        Me.rbtnStatus.Location = New System.Drawing.Point(170, 79)
        Me.rbtnStatus.Name = "rbtnStatus"
        Me.rbtnStatus.Size = New System.Drawing.Size(59, 17)
        Me.rbtnStatus.TabIndex = 7
        Me.rbtnStatus.TabStop = True
        Me.rbtnStatus.Text = "Status"
        Me.rbtnStatus.UseVisualStyleBackColor = True
        '
        'btnDumpFpgaRegisters
        '
        Me.btnDumpFpgaRegisters.Location = New System.Drawing.Point(267, 75)
        Me.btnDumpFpgaRegisters.Name = "btnDumpFpgaRegisters"
        Me.btnDumpFpgaRegisters.Size = New System.Drawing.Size(75, 23)
        Me.btnDumpFpgaRegisters.TabIndex = 8
        Me.btnDumpFpgaRegisters.Text = "Dump all"
        Me.btnDumpFpgaRegisters.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label13)
        Me.GroupBox10.Controls.Add(Me.cbxHDMIRxMap)
        Me.GroupBox10.Controls.Add(Me.Label14)
        Me.GroupBox10.Controls.Add(Me.txtHDMIRxRegister)
        Me.GroupBox10.Controls.Add(Me.Label15)
        Me.GroupBox10.Controls.Add(Me.txtHDMIRxValue)
        Me.GroupBox10.Controls.Add(Me.btnHDMIRxGetRegister)
        Me.GroupBox10.Controls.Add(Me.btnHDMIRxSetRegister)
        Me.GroupBox10.Controls.Add(Me.btnDumpRegisters)
        Me.GroupBox10.Controls.Add(Me.btnSaveEDID)
        Me.GroupBox10.Location = New System.Drawing.Point(364, 6)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(354, 140)
        Me.GroupBox10.TabIndex = 2
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "HDMI receiver 1"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(8, 25)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(27, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Map:"
        '
        'cbxHDMIRxMap
        '
        Me.cbxHDMIRxMap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxHDMIRxMap.FormattingEnabled = True
        Me.cbxHDMIRxMap.Location = New System.Drawing.Point(100, 22)
        Me.cbxHDMIRxMap.Name = "cbxHDMIRxMap"
        Me.cbxHDMIRxMap.Size = New System.Drawing.Size(110, 21)
        Me.cbxHDMIRxMap.TabIndex = 1
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 52)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(58, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Register:"
        '
        'txtHDMIRxRegister
        '
        Me.txtHDMIRxRegister.Location = New System.Drawing.Point(100, 49)
        Me.txtHDMIRxRegister.MaxLength = 2
        Me.txtHDMIRxRegister.Name = "txtHDMIRxRegister"
        Me.txtHDMIRxRegister.Size = New System.Drawing.Size(70, 20)
        Me.txtHDMIRxRegister.TabIndex = 3
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 79)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(39, 13)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "Value:"
        '
        'txtHDMIRxValue
        '
        Me.txtHDMIRxValue.Location = New System.Drawing.Point(100, 76)
        Me.txtHDMIRxValue.MaxLength = 2
        Me.txtHDMIRxValue.Name = "txtHDMIRxValue"
        Me.txtHDMIRxValue.Size = New System.Drawing.Size(70, 20)
        Me.txtHDMIRxValue.TabIndex = 5
        '
        'btnHDMIRxGetRegister
        '
        Me.btnHDMIRxGetRegister.Location = New System.Drawing.Point(186, 48)
        Me.btnHDMIRxGetRegister.Name = "btnHDMIRxGetRegister"
        Me.btnHDMIRxGetRegister.Size = New System.Drawing.Size(75, 23)
        Me.btnHDMIRxGetRegister.TabIndex = 6
        Me.btnHDMIRxGetRegister.Text = "Get"
        Me.btnHDMIRxGetRegister.UseVisualStyleBackColor = True
        '
        'btnHDMIRxSetRegister
        '
        Me.btnHDMIRxSetRegister.Location = New System.Drawing.Point(267, 48)
        Me.btnHDMIRxSetRegister.Name = "btnHDMIRxSetRegister"
        Me.btnHDMIRxSetRegister.Size = New System.Drawing.Size(75, 23)
        Me.btnHDMIRxSetRegister.TabIndex = 7
        Me.btnHDMIRxSetRegister.Text = "Set"
        Me.btnHDMIRxSetRegister.UseVisualStyleBackColor = True
        '
        'btnDumpRegisters
        '
        Me.btnDumpRegisters.Location = New System.Drawing.Point(186, 102)
        Me.btnDumpRegisters.Name = "btnDumpRegisters"
        Me.btnDumpRegisters.Size = New System.Drawing.Size(75, 23)
        Me.btnDumpRegisters.TabIndex = 8
        Me.btnDumpRegisters.Text = "Dump all"
        Me.btnDumpRegisters.UseVisualStyleBackColor = True
        '
        'btnSaveEDID
        '
        Me.btnSaveEDID.Location = New System.Drawing.Point(267, 102)
        Me.btnSaveEDID.Name = "btnSaveEDID"
        Me.btnSaveEDID.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveEDID.TabIndex = 9
        Me.btnSaveEDID.Text = "Save EDID"
        Me.btnSaveEDID.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label58)
        Me.GroupBox4.Controls.Add(Me.cbxHDMIRxMap2)
        Me.GroupBox4.Controls.Add(Me.Label59)
        Me.GroupBox4.Controls.Add(Me.txtHDMIRxRegister2)
        Me.GroupBox4.Controls.Add(Me.Label60)
        Me.GroupBox4.Controls.Add(Me.txtHDMIRxValue2)
        Me.GroupBox4.Controls.Add(Me.btnHDMIRxGetRegister2)
        Me.GroupBox4.Controls.Add(Me.btnHDMIRxSetRegister2)
        Me.GroupBox4.Location = New System.Drawing.Point(364, 152)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(354, 140)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "HDMI receiver 2"
        '
        'Label58
        '
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(8, 25)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(27, 13)
        Me.Label58.TabIndex = 0
        Me.Label58.Text = "Map:"
        '
        'cbxHDMIRxMap2
        '
        Me.cbxHDMIRxMap2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxHDMIRxMap2.FormattingEnabled = True
        Me.cbxHDMIRxMap2.Location = New System.Drawing.Point(100, 22)
        Me.cbxHDMIRxMap2.Name = "cbxHDMIRxMap2"
        Me.cbxHDMIRxMap2.Size = New System.Drawing.Size(110, 21)
        Me.cbxHDMIRxMap2.TabIndex = 1
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(8, 52)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(58, 13)
        Me.Label59.TabIndex = 2
        Me.Label59.Text = "Register:"
        '
        'txtHDMIRxRegister2
        '
        Me.txtHDMIRxRegister2.Location = New System.Drawing.Point(100, 49)
        Me.txtHDMIRxRegister2.MaxLength = 2
        Me.txtHDMIRxRegister2.Name = "txtHDMIRxRegister2"
        Me.txtHDMIRxRegister2.Size = New System.Drawing.Size(70, 20)
        Me.txtHDMIRxRegister2.TabIndex = 3
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(8, 79)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(39, 13)
        Me.Label60.TabIndex = 4
        Me.Label60.Text = "Value:"
        '
        'txtHDMIRxValue2
        '
        Me.txtHDMIRxValue2.Location = New System.Drawing.Point(100, 76)
        Me.txtHDMIRxValue2.MaxLength = 2
        Me.txtHDMIRxValue2.Name = "txtHDMIRxValue2"
        Me.txtHDMIRxValue2.Size = New System.Drawing.Size(70, 20)
        Me.txtHDMIRxValue2.TabIndex = 5
        '
        'btnHDMIRxGetRegister2
        '
        Me.btnHDMIRxGetRegister2.Location = New System.Drawing.Point(186, 48)
        Me.btnHDMIRxGetRegister2.Name = "btnHDMIRxGetRegister2"
        Me.btnHDMIRxGetRegister2.Size = New System.Drawing.Size(75, 23)
        Me.btnHDMIRxGetRegister2.TabIndex = 6
        Me.btnHDMIRxGetRegister2.Text = "Get"
        Me.btnHDMIRxGetRegister2.UseVisualStyleBackColor = True
        '
        'btnHDMIRxSetRegister2
        '
        Me.btnHDMIRxSetRegister2.Location = New System.Drawing.Point(267, 48)
        Me.btnHDMIRxSetRegister2.Name = "btnHDMIRxSetRegister2"
        Me.btnHDMIRxSetRegister2.Size = New System.Drawing.Size(75, 23)
        Me.btnHDMIRxSetRegister2.TabIndex = 7
        Me.btnHDMIRxSetRegister2.Text = "Set"
        Me.btnHDMIRxSetRegister2.UseVisualStyleBackColor = True
        '
        'GroupBox20
        '
        Me.GroupBox20.Controls.Add(Me.Label75)
        Me.GroupBox20.Controls.Add(Me.txtFlashAddress)
        Me.GroupBox20.Controls.Add(Me.Label76)
        Me.GroupBox20.Controls.Add(Me.txtFlashValue)
        Me.GroupBox20.Controls.Add(Me.btnGetFlashValue)
        Me.GroupBox20.Controls.Add(Me.btnSetFlashValue)
        Me.GroupBox20.Location = New System.Drawing.Point(722, 6)
        Me.GroupBox20.Name = "GroupBox20"
        Me.GroupBox20.Size = New System.Drawing.Size(354, 140)
        Me.GroupBox20.TabIndex = 4
        Me.GroupBox20.TabStop = False
        Me.GroupBox20.Text = "SPI flash byte"
        '
        'Label75
        '
        Me.Label75.AutoSize = True
        Me.Label75.Location = New System.Drawing.Point(8, 25)
        Me.Label75.Name = "Label75"
        Me.Label75.Size = New System.Drawing.Size(89, 13)
        Me.Label75.TabIndex = 0
        Me.Label75.Text = "Address (hex):"
        '
        'txtFlashAddress
        '
        Me.txtFlashAddress.Location = New System.Drawing.Point(100, 22)
        Me.txtFlashAddress.Name = "txtFlashAddress"
        Me.txtFlashAddress.Size = New System.Drawing.Size(70, 20)
        Me.txtFlashAddress.TabIndex = 1
        Me.txtFlashAddress.Text = "0"
        '
        'Label76
        '
        Me.Label76.AutoSize = True
        Me.Label76.Location = New System.Drawing.Point(8, 52)
        Me.Label76.Name = "Label76"
        Me.Label76.Size = New System.Drawing.Size(76, 13)
        Me.Label76.TabIndex = 2
        Me.Label76.Text = "Value (hex):"
        '
        'txtFlashValue
        '
        Me.txtFlashValue.Location = New System.Drawing.Point(100, 49)
        Me.txtFlashValue.MaxLength = 2
        Me.txtFlashValue.Name = "txtFlashValue"
        Me.txtFlashValue.Size = New System.Drawing.Size(70, 20)
        Me.txtFlashValue.TabIndex = 3
        Me.txtFlashValue.Text = "00"
        '
        'btnGetFlashValue
        '
        Me.btnGetFlashValue.Location = New System.Drawing.Point(186, 21)
        Me.btnGetFlashValue.Name = "btnGetFlashValue"
        Me.btnGetFlashValue.Size = New System.Drawing.Size(75, 23)
        Me.btnGetFlashValue.TabIndex = 4
        Me.btnGetFlashValue.Text = "Get"
        Me.btnGetFlashValue.UseVisualStyleBackColor = True
        '
        'btnSetFlashValue
        '
        Me.btnSetFlashValue.Location = New System.Drawing.Point(267, 21)
        Me.btnSetFlashValue.Name = "btnSetFlashValue"
        Me.btnSetFlashValue.Size = New System.Drawing.Size(75, 23)
        Me.btnSetFlashValue.TabIndex = 5
        Me.btnSetFlashValue.Text = "Set"
        Me.btnSetFlashValue.UseVisualStyleBackColor = True
        '
        'GroupBox22
        '
        Me.GroupBox22.Controls.Add(Me.Label89)
        Me.GroupBox22.Controls.Add(Me.txtSdiAddress)
        Me.GroupBox22.Controls.Add(Me.Label90)
        Me.GroupBox22.Controls.Add(Me.txtSdiValue)
        Me.GroupBox22.Controls.Add(Me.btnGetSdiValue)
        Me.GroupBox22.Controls.Add(Me.btnSetSdiValue)
        Me.GroupBox22.Location = New System.Drawing.Point(722, 152)
        Me.GroupBox22.Name = "GroupBox22"
        Me.GroupBox22.Size = New System.Drawing.Size(354, 140)
        Me.GroupBox22.TabIndex = 5
        Me.GroupBox22.TabStop = False
        Me.GroupBox22.Text = "SDI register"
        '
        'Label89
        '
        Me.Label89.AutoSize = True
        Me.Label89.Location = New System.Drawing.Point(8, 25)
        Me.Label89.Name = "Label89"
        Me.Label89.Size = New System.Drawing.Size(89, 13)
        Me.Label89.TabIndex = 0
        Me.Label89.Text = "Address (hex):"
        '
        'txtSdiAddress
        '
        Me.txtSdiAddress.Location = New System.Drawing.Point(100, 22)
        Me.txtSdiAddress.Name = "txtSdiAddress"
        Me.txtSdiAddress.Size = New System.Drawing.Size(70, 20)
        Me.txtSdiAddress.TabIndex = 1
        Me.txtSdiAddress.Text = "0"
        '
        'Label90
        '
        Me.Label90.AutoSize = True
        Me.Label90.Location = New System.Drawing.Point(8, 52)
        Me.Label90.Name = "Label90"
        Me.Label90.Size = New System.Drawing.Size(76, 13)
        Me.Label90.TabIndex = 2
        Me.Label90.Text = "Value (hex):"
        '
        'txtSdiValue
        '
        Me.txtSdiValue.Location = New System.Drawing.Point(100, 49)
        Me.txtSdiValue.Name = "txtSdiValue"
        Me.txtSdiValue.Size = New System.Drawing.Size(70, 20)
        Me.txtSdiValue.TabIndex = 3
        Me.txtSdiValue.Text = "0"
        '
        'btnGetSdiValue
        '
        Me.btnGetSdiValue.Location = New System.Drawing.Point(186, 21)
        Me.btnGetSdiValue.Name = "btnGetSdiValue"
        Me.btnGetSdiValue.Size = New System.Drawing.Size(75, 23)
        Me.btnGetSdiValue.TabIndex = 4
        Me.btnGetSdiValue.Text = "Get"
        Me.btnGetSdiValue.UseVisualStyleBackColor = True
        '
        'btnSetSdiValue
        '
        Me.btnSetSdiValue.Location = New System.Drawing.Point(267, 21)
        Me.btnSetSdiValue.Name = "btnSetSdiValue"
        Me.btnSetSdiValue.Size = New System.Drawing.Size(75, 23)
        Me.btnSetSdiValue.TabIndex = 5
        Me.btnSetSdiValue.Text = "Set"
        Me.btnSetSdiValue.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(6, 304)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 23)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Start test"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(102, 304)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 23)
        Me.Button2.TabIndex = 7
        Me.Button2.Text = "Stop test"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label92
        '
        Me.Label92.AutoSize = True
        Me.Label92.Location = New System.Drawing.Point(204, 309)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(33, 13)
        Me.Label92.TabIndex = 8
        Me.Label92.Text = "Hits:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(240, 305)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(80, 20)
        Me.TextBox1.TabIndex = 9
        '
        'Label93
        '
        Me.Label93.AutoSize = True
        Me.Label93.Location = New System.Drawing.Point(334, 309)
        Me.Label93.Name = "Label93"
        Me.Label93.Size = New System.Drawing.Size(45, 13)
        Me.Label93.TabIndex = 10
        Me.Label93.Text = "Cycles:"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(382, 305)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(80, 20)
        Me.TextBox2.TabIndex = 11
        '
        'Label94
        '
        Me.Label94.AutoSize = True
        Me.Label94.Location = New System.Drawing.Point(6, 343)
        Me.Label94.Name = "Label94"
        Me.Label94.Size = New System.Drawing.Size(70, 13)
        Me.Label94.TabIndex = 12
        Me.Label94.Text = "Descriptor:"
        '
        'txtDescriptor
        '
        Me.txtDescriptor.Location = New System.Drawing.Point(102, 340)
        Me.txtDescriptor.Name = "txtDescriptor"
        Me.txtDescriptor.Size = New System.Drawing.Size(360, 20)
        Me.txtDescriptor.TabIndex = 13
        '
        'btnGetDescriptor
        '
        Me.btnGetDescriptor.Location = New System.Drawing.Point(470, 338)
        Me.btnGetDescriptor.Name = "btnGetDescriptor"
        Me.btnGetDescriptor.Size = New System.Drawing.Size(100, 23)
        Me.btnGetDescriptor.TabIndex = 14
        Me.btnGetDescriptor.Text = "Get descriptor"
        Me.btnGetDescriptor.UseVisualStyleBackColor = True
        '
        'btnSetDescriptor
        '
        Me.btnSetDescriptor.Location = New System.Drawing.Point(576, 338)
        Me.btnSetDescriptor.Name = "btnSetDescriptor"
        Me.btnSetDescriptor.Size = New System.Drawing.Size(100, 23)
        Me.btnSetDescriptor.TabIndex = 15
        Me.btnSetDescriptor.Text = "Set descriptor"
        Me.btnSetDescriptor.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox8)
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Controls.Add(Me.GroupBox15)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1082, 634)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "SPI flash"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.GroupBox6)
        Me.GroupBox8.Controls.Add(Me.GroupBox9)
        Me.GroupBox8.Controls.Add(Me.GroupBox11)
        Me.GroupBox8.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(540, 338)
        Me.GroupBox8.TabIndex = 0
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "SPI EEPROM (HID)"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnSPIFlashProgram)
        Me.GroupBox6.Controls.Add(Me.btnSPIFlashVerify)
        Me.GroupBox6.Controls.Add(Me.btnSPIFlashDump)
        Me.GroupBox6.Controls.Add(Me.btnSPIErase)
        Me.GroupBox6.Controls.Add(Me.lblFX3EEPROMProg)
        Me.GroupBox6.Controls.Add(Me.pgsSPIFlashUpdate)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 19)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(524, 72)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "FX3 firmware"
        '
        'btnSPIFlashProgram
        '
        Me.btnSPIFlashProgram.Location = New System.Drawing.Point(8, 19)
        Me.btnSPIFlashProgram.Name = "btnSPIFlashProgram"
        Me.btnSPIFlashProgram.Size = New System.Drawing.Size(75, 23)
        Me.btnSPIFlashProgram.TabIndex = 0
        Me.btnSPIFlashProgram.Text = "Program"
        Me.btnSPIFlashProgram.UseVisualStyleBackColor = True
        '
        'btnSPIFlashVerify
        '
        Me.btnSPIFlashVerify.Location = New System.Drawing.Point(89, 19)
        Me.btnSPIFlashVerify.Name = "btnSPIFlashVerify"
        Me.btnSPIFlashVerify.Size = New System.Drawing.Size(75, 23)
        Me.btnSPIFlashVerify.TabIndex = 1
        Me.btnSPIFlashVerify.Text = "Verify"
        Me.btnSPIFlashVerify.UseVisualStyleBackColor = True
        '
        'btnSPIFlashDump
        '
        Me.btnSPIFlashDump.Location = New System.Drawing.Point(170, 19)
        Me.btnSPIFlashDump.Name = "btnSPIFlashDump"
        Me.btnSPIFlashDump.Size = New System.Drawing.Size(75, 23)
        Me.btnSPIFlashDump.TabIndex = 2
        Me.btnSPIFlashDump.Text = "Dump"
        Me.btnSPIFlashDump.UseVisualStyleBackColor = True
        '
        'btnSPIErase
        '
        Me.btnSPIErase.Location = New System.Drawing.Point(251, 19)
        Me.btnSPIErase.Name = "btnSPIErase"
        Me.btnSPIErase.Size = New System.Drawing.Size(75, 23)
        Me.btnSPIErase.TabIndex = 3
        Me.btnSPIErase.Text = "Erase"
        Me.btnSPIErase.UseVisualStyleBackColor = True
        '
        'lblFX3EEPROMProg
        '
        Me.lblFX3EEPROMProg.AutoSize = True
        Me.lblFX3EEPROMProg.Location = New System.Drawing.Point(334, 23)
        Me.lblFX3EEPROMProg.Name = "lblFX3EEPROMProg"
        Me.lblFX3EEPROMProg.Size = New System.Drawing.Size(2, 13)
        Me.lblFX3EEPROMProg.TabIndex = 4
        Me.lblFX3EEPROMProg.Text = ""
        '
        'pgsSPIFlashUpdate
        '
        Me.pgsSPIFlashUpdate.Location = New System.Drawing.Point(334, 42)
        Me.pgsSPIFlashUpdate.Name = "pgsSPIFlashUpdate"
        Me.pgsSPIFlashUpdate.Size = New System.Drawing.Size(182, 20)
        Me.pgsSPIFlashUpdate.TabIndex = 5
        Me.pgsSPIFlashUpdate.Visible = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.btnSPIFPGAProgram)
        Me.GroupBox9.Controls.Add(Me.btnSPIFPGAVerify)
        Me.GroupBox9.Controls.Add(Me.btnSPIFPGADump)
        Me.GroupBox9.Controls.Add(Me.btnSPIFPGAEDIDErase)
        Me.GroupBox9.Controls.Add(Me.lblFPGAUpdateProg)
        Me.GroupBox9.Controls.Add(Me.pgsSPIFPGAUpdate)
        Me.GroupBox9.Controls.Add(Me.cbxAddressOffset)
        Me.GroupBox9.Controls.Add(Me.bntSaveEEPROMToBin)
        Me.GroupBox9.Controls.Add(Me.bntProgramEEPROMFromBin)
        Me.GroupBox9.Location = New System.Drawing.Point(8, 97)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(524, 140)
        Me.GroupBox9.TabIndex = 1
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "FPGA bitstream"
        '
        'btnSPIFPGAProgram
        '
        Me.btnSPIFPGAProgram.Location = New System.Drawing.Point(8, 19)
        Me.btnSPIFPGAProgram.Name = "btnSPIFPGAProgram"
        Me.btnSPIFPGAProgram.Size = New System.Drawing.Size(75, 23)
        Me.btnSPIFPGAProgram.TabIndex = 0
        Me.btnSPIFPGAProgram.Text = "Program"
        Me.btnSPIFPGAProgram.UseVisualStyleBackColor = True
        '
        'btnSPIFPGAVerify
        '
        Me.btnSPIFPGAVerify.Location = New System.Drawing.Point(89, 19)
        Me.btnSPIFPGAVerify.Name = "btnSPIFPGAVerify"
        Me.btnSPIFPGAVerify.Size = New System.Drawing.Size(75, 23)
        Me.btnSPIFPGAVerify.TabIndex = 1
        Me.btnSPIFPGAVerify.Text = "Verify"
        Me.btnSPIFPGAVerify.UseVisualStyleBackColor = True
        '
        'btnSPIFPGADump
        '
        Me.btnSPIFPGADump.Location = New System.Drawing.Point(170, 19)
        Me.btnSPIFPGADump.Name = "btnSPIFPGADump"
        Me.btnSPIFPGADump.Size = New System.Drawing.Size(75, 23)
        Me.btnSPIFPGADump.TabIndex = 2
        Me.btnSPIFPGADump.Text = "Dump"
        Me.btnSPIFPGADump.UseVisualStyleBackColor = True
        '
        'btnSPIFPGAEDIDErase
        '
        Me.btnSPIFPGAEDIDErase.Location = New System.Drawing.Point(251, 19)
        Me.btnSPIFPGAEDIDErase.Name = "btnSPIFPGAEDIDErase"
        Me.btnSPIFPGAEDIDErase.Size = New System.Drawing.Size(75, 23)
        Me.btnSPIFPGAEDIDErase.TabIndex = 3
        Me.btnSPIFPGAEDIDErase.Text = "Erase"
        Me.btnSPIFPGAEDIDErase.UseVisualStyleBackColor = True
        '
        'lblFPGAUpdateProg
        '
        Me.lblFPGAUpdateProg.AutoSize = True
        Me.lblFPGAUpdateProg.Location = New System.Drawing.Point(334, 23)
        Me.lblFPGAUpdateProg.Name = "lblFPGAUpdateProg"
        Me.lblFPGAUpdateProg.Size = New System.Drawing.Size(2, 13)
        Me.lblFPGAUpdateProg.TabIndex = 4
        Me.lblFPGAUpdateProg.Text = ""
        '
        'pgsSPIFPGAUpdate
        '
        Me.pgsSPIFPGAUpdate.Location = New System.Drawing.Point(334, 42)
        Me.pgsSPIFPGAUpdate.Name = "pgsSPIFPGAUpdate"
        Me.pgsSPIFPGAUpdate.Size = New System.Drawing.Size(182, 20)
        Me.pgsSPIFPGAUpdate.TabIndex = 5
        Me.pgsSPIFPGAUpdate.Visible = False
        '
        'cbxAddressOffset
        '
        Me.cbxAddressOffset.AutoSize = True
        Me.cbxAddressOffset.Location = New System.Drawing.Point(10, 52)
        Me.cbxAddressOffset.Name = "cbxAddressOffset"
        Me.cbxAddressOffset.Size = New System.Drawing.Size(121, 17)
        Me.cbxAddressOffset.TabIndex = 6
        Me.cbxAddressOffset.Text = "Use FPGA2 region"
        Me.cbxAddressOffset.UseVisualStyleBackColor = True
        '
        'bntSaveEEPROMToBin
        '
        Me.bntSaveEEPROMToBin.Location = New System.Drawing.Point(8, 78)
        Me.bntSaveEEPROMToBin.Name = "bntSaveEEPROMToBin"
        Me.bntSaveEEPROMToBin.Size = New System.Drawing.Size(155, 23)
        Me.bntSaveEEPROMToBin.TabIndex = 7
        Me.bntSaveEEPROMToBin.Text = "Save EEPROM to .bin"
        Me.bntSaveEEPROMToBin.UseVisualStyleBackColor = True
        '
        'bntProgramEEPROMFromBin
        '
        Me.bntProgramEEPROMFromBin.Location = New System.Drawing.Point(169, 78)
        Me.bntProgramEEPROMFromBin.Name = "bntProgramEEPROMFromBin"
        Me.bntProgramEEPROMFromBin.Size = New System.Drawing.Size(155, 23)
        Me.bntProgramEEPROMFromBin.TabIndex = 8
        Me.bntProgramEEPROMFromBin.Text = "Program EEPROM from .bin"
        Me.bntProgramEEPROMFromBin.UseVisualStyleBackColor = True
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.btnProgramEDID)
        Me.GroupBox11.Controls.Add(Me.btnVerifyEDID)
        Me.GroupBox11.Controls.Add(Me.btnDumpEDID)
        Me.GroupBox11.Controls.Add(Me.btnEraseEDID)
        Me.GroupBox11.Controls.Add(Me.lblEDIDProgress)
        Me.GroupBox11.Controls.Add(Me.pgsSPIEDIDUpdate)
        Me.GroupBox11.Location = New System.Drawing.Point(8, 243)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(524, 72)
        Me.GroupBox11.TabIndex = 2
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "EDID"
        '
        'btnProgramEDID
        '
        Me.btnProgramEDID.Location = New System.Drawing.Point(8, 19)
        Me.btnProgramEDID.Name = "btnProgramEDID"
        Me.btnProgramEDID.Size = New System.Drawing.Size(75, 23)
        Me.btnProgramEDID.TabIndex = 0
        Me.btnProgramEDID.Text = "Program"
        Me.btnProgramEDID.UseVisualStyleBackColor = True
        '
        'btnVerifyEDID
        '
        Me.btnVerifyEDID.Location = New System.Drawing.Point(89, 19)
        Me.btnVerifyEDID.Name = "btnVerifyEDID"
        Me.btnVerifyEDID.Size = New System.Drawing.Size(75, 23)
        Me.btnVerifyEDID.TabIndex = 1
        Me.btnVerifyEDID.Text = "Verify"
        Me.btnVerifyEDID.UseVisualStyleBackColor = True
        '
        'btnDumpEDID
        '
        Me.btnDumpEDID.Location = New System.Drawing.Point(170, 19)
        Me.btnDumpEDID.Name = "btnDumpEDID"
        Me.btnDumpEDID.Size = New System.Drawing.Size(75, 23)
        Me.btnDumpEDID.TabIndex = 2
        Me.btnDumpEDID.Text = "Dump"
        Me.btnDumpEDID.UseVisualStyleBackColor = True
        '
        'btnEraseEDID
        '
        Me.btnEraseEDID.Location = New System.Drawing.Point(251, 19)
        Me.btnEraseEDID.Name = "btnEraseEDID"
        Me.btnEraseEDID.Size = New System.Drawing.Size(75, 23)
        Me.btnEraseEDID.TabIndex = 3
        Me.btnEraseEDID.Text = "Erase"
        Me.btnEraseEDID.UseVisualStyleBackColor = True
        '
        'lblEDIDProgress
        '
        Me.lblEDIDProgress.AutoSize = True
        Me.lblEDIDProgress.Location = New System.Drawing.Point(334, 23)
        Me.lblEDIDProgress.Name = "lblEDIDProgress"
        Me.lblEDIDProgress.Size = New System.Drawing.Size(2, 13)
        Me.lblEDIDProgress.TabIndex = 4
        Me.lblEDIDProgress.Text = ""
        '
        'pgsSPIEDIDUpdate
        '
        Me.pgsSPIEDIDUpdate.Location = New System.Drawing.Point(334, 42)
        Me.pgsSPIEDIDUpdate.Name = "pgsSPIEDIDUpdate"
        Me.pgsSPIEDIDUpdate.Size = New System.Drawing.Size(182, 20)
        Me.pgsSPIEDIDUpdate.TabIndex = 5
        Me.pgsSPIEDIDUpdate.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnProgramSHA)
        Me.GroupBox2.Controls.Add(Me.btnVerifySHA)
        Me.GroupBox2.Controls.Add(Me.lblSHAUpdate)
        Me.GroupBox2.Controls.Add(Me.pgsSHAUpdate)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 350)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(540, 72)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "SHA key"
        '
        'btnProgramSHA
        '
        Me.btnProgramSHA.Location = New System.Drawing.Point(16, 19)
        Me.btnProgramSHA.Name = "btnProgramSHA"
        Me.btnProgramSHA.Size = New System.Drawing.Size(100, 23)
        Me.btnProgramSHA.TabIndex = 0
        Me.btnProgramSHA.Text = "Program SHA"
        Me.btnProgramSHA.UseVisualStyleBackColor = True
        '
        'btnVerifySHA
        '
        Me.btnVerifySHA.Location = New System.Drawing.Point(122, 19)
        Me.btnVerifySHA.Name = "btnVerifySHA"
        Me.btnVerifySHA.Size = New System.Drawing.Size(100, 23)
        Me.btnVerifySHA.TabIndex = 1
        Me.btnVerifySHA.Text = "Verify SHA"
        Me.btnVerifySHA.UseVisualStyleBackColor = True
        '
        'lblSHAUpdate
        '
        Me.lblSHAUpdate.AutoSize = True
        Me.lblSHAUpdate.Location = New System.Drawing.Point(342, 23)
        Me.lblSHAUpdate.Name = "lblSHAUpdate"
        Me.lblSHAUpdate.Size = New System.Drawing.Size(2, 13)
        Me.lblSHAUpdate.TabIndex = 2
        Me.lblSHAUpdate.Text = ""
        '
        'pgsSHAUpdate
        '
        Me.pgsSHAUpdate.Location = New System.Drawing.Point(342, 42)
        Me.pgsSHAUpdate.Name = "pgsSHAUpdate"
        Me.pgsSHAUpdate.Size = New System.Drawing.Size(182, 20)
        Me.pgsSHAUpdate.TabIndex = 3
        Me.pgsSHAUpdate.Visible = False
        '
        'GroupBox15
        '
        Me.GroupBox15.Controls.Add(Me.Label10)
        Me.GroupBox15.Controls.Add(Me.txtFX3Firmware)
        Me.GroupBox15.Controls.Add(Me.btnBrowseFX3)
        Me.GroupBox15.Controls.Add(Me.Label17)
        Me.GroupBox15.Controls.Add(Me.txtFPGABitstream)
        Me.GroupBox15.Controls.Add(Me.btnFPGABrowse)
        Me.GroupBox15.Controls.Add(Me.Label19)
        Me.GroupBox15.Controls.Add(Me.txtEDIDBin)
        Me.GroupBox15.Controls.Add(Me.btnEDIDBrowse)
        Me.GroupBox15.Controls.Add(Me.cbxEnableFX3)
        Me.GroupBox15.Controls.Add(Me.cbxEnableFPGA)
        Me.GroupBox15.Controls.Add(Me.cbxEnableEDID)
        Me.GroupBox15.Controls.Add(Me.cbxEnableSHA)
        Me.GroupBox15.Controls.Add(Me.btnProgramBlank)
        Me.GroupBox15.Controls.Add(Me.btnBuildIMG)
        Me.GroupBox15.Location = New System.Drawing.Point(552, 6)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(524, 176)
        Me.GroupBox15.TabIndex = 2
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Program blank device"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 25)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(83, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "FX3 firmware:"
        '
        'txtFX3Firmware
        '
        Me.txtFX3Firmware.Location = New System.Drawing.Point(104, 22)
        Me.txtFX3Firmware.Name = "txtFX3Firmware"
        Me.txtFX3Firmware.Size = New System.Drawing.Size(330, 20)
        Me.txtFX3Firmware.TabIndex = 1
        '
        'btnBrowseFX3
        '
        Me.btnBrowseFX3.Location = New System.Drawing.Point(440, 21)
        Me.btnBrowseFX3.Name = "btnBrowseFX3"
        Me.btnBrowseFX3.Size = New System.Drawing.Size(76, 23)
        Me.btnBrowseFX3.TabIndex = 2
        Me.btnBrowseFX3.Text = "Browse..."
        Me.btnBrowseFX3.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(8, 53)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(95, 13)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "FPGA bitstream:"
        '
        'txtFPGABitstream
        '
        Me.txtFPGABitstream.Location = New System.Drawing.Point(104, 50)
        Me.txtFPGABitstream.Name = "txtFPGABitstream"
        Me.txtFPGABitstream.Size = New System.Drawing.Size(330, 20)
        Me.txtFPGABitstream.TabIndex = 4
        '
        'btnFPGABrowse
        '
        Me.btnFPGABrowse.Location = New System.Drawing.Point(440, 49)
        Me.btnFPGABrowse.Name = "btnFPGABrowse"
        Me.btnFPGABrowse.Size = New System.Drawing.Size(76, 23)
        Me.btnFPGABrowse.TabIndex = 5
        Me.btnFPGABrowse.Text = "Browse..."
        Me.btnFPGABrowse.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(8, 81)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(33, 13)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "EDID:"
        '
        'txtEDIDBin
        '
        Me.txtEDIDBin.Location = New System.Drawing.Point(104, 78)
        Me.txtEDIDBin.Name = "txtEDIDBin"
        Me.txtEDIDBin.Size = New System.Drawing.Size(330, 20)
        Me.txtEDIDBin.TabIndex = 7
        '
        'btnEDIDBrowse
        '
        Me.btnEDIDBrowse.Location = New System.Drawing.Point(440, 77)
        Me.btnEDIDBrowse.Name = "btnEDIDBrowse"
        Me.btnEDIDBrowse.Size = New System.Drawing.Size(76, 23)
        Me.btnEDIDBrowse.TabIndex = 8
        Me.btnEDIDBrowse.Text = "Browse..."
        Me.btnEDIDBrowse.UseVisualStyleBackColor = True
        '
        'cbxEnableFX3
        '
        Me.cbxEnableFX3.AutoSize = True
        Me.cbxEnableFX3.Checked = True
        Me.cbxEnableFX3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxEnableFX3.Location = New System.Drawing.Point(106, 108)
        Me.cbxEnableFX3.Name = "cbxEnableFX3"
        Me.cbxEnableFX3.Size = New System.Drawing.Size(41, 17)
        Me.cbxEnableFX3.TabIndex = 9
        Me.cbxEnableFX3.Text = "FX3"
        Me.cbxEnableFX3.UseVisualStyleBackColor = True
        '
        'cbxEnableFPGA
        '
        Me.cbxEnableFPGA.AutoSize = True
        Me.cbxEnableFPGA.Checked = True
        Me.cbxEnableFPGA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxEnableFPGA.Location = New System.Drawing.Point(176, 108)
        Me.cbxEnableFPGA.Name = "cbxEnableFPGA"
        Me.cbxEnableFPGA.Size = New System.Drawing.Size(47, 17)
        Me.cbxEnableFPGA.TabIndex = 10
        Me.cbxEnableFPGA.Text = "FPGA"
        Me.cbxEnableFPGA.UseVisualStyleBackColor = True
        '
        'cbxEnableEDID
        '
        Me.cbxEnableEDID.AutoSize = True
        Me.cbxEnableEDID.Checked = True
        Me.cbxEnableEDID.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxEnableEDID.Location = New System.Drawing.Point(246, 108)
        Me.cbxEnableEDID.Name = "cbxEnableEDID"
        Me.cbxEnableEDID.Size = New System.Drawing.Size(47, 17)
        Me.cbxEnableEDID.TabIndex = 11
        Me.cbxEnableEDID.Text = "EDID"
        Me.cbxEnableEDID.UseVisualStyleBackColor = True
        '
        'cbxEnableSHA
        '
        Me.cbxEnableSHA.AutoSize = True
        Me.cbxEnableSHA.Checked = True
        Me.cbxEnableSHA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbxEnableSHA.Location = New System.Drawing.Point(316, 108)
        Me.cbxEnableSHA.Name = "cbxEnableSHA"
        Me.cbxEnableSHA.Size = New System.Drawing.Size(41, 17)
        Me.cbxEnableSHA.TabIndex = 12
        Me.cbxEnableSHA.Text = "SHA"
        Me.cbxEnableSHA.UseVisualStyleBackColor = True
        '
        'btnProgramBlank
        '
        Me.btnProgramBlank.Location = New System.Drawing.Point(104, 136)
        Me.btnProgramBlank.Name = "btnProgramBlank"
        Me.btnProgramBlank.Size = New System.Drawing.Size(150, 23)
        Me.btnProgramBlank.TabIndex = 13
        Me.btnProgramBlank.Text = "Program blank device"
        Me.btnProgramBlank.UseVisualStyleBackColor = True
        '
        'btnBuildIMG
        '
        Me.btnBuildIMG.Location = New System.Drawing.Point(260, 136)
        Me.btnBuildIMG.Name = "btnBuildIMG"
        Me.btnBuildIMG.Size = New System.Drawing.Size(100, 23)
        Me.btnBuildIMG.TabIndex = 14
        Me.btnBuildIMG.Text = "Build image"
        Me.btnBuildIMG.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox12)
        Me.TabPage5.Controls.Add(Me.GroupBox13)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(1082, 634)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "FX3 boot"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.TreeView1)
        Me.GroupBox12.Controls.Add(Me.DescText)
        Me.GroupBox12.Controls.Add(Me.btnProgramRAMImage)
        Me.GroupBox12.Controls.Add(Me.btnProgramSPIImage)
        Me.GroupBox12.Controls.Add(Me.lblBootProgress)
        Me.GroupBox12.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(420, 622)
        Me.GroupBox12.TabIndex = 0
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "Cypress USB devices"
        '
        'TreeView1
        '
        Me.TreeView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Location = New System.Drawing.Point(8, 19)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(404, 300)
        Me.TreeView1.TabIndex = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(182, 48)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(181, 22)
        Me.ToolStripMenuItem1.Text = "Program RAM image"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(181, 22)
        Me.ToolStripMenuItem2.Text = "Program SPI image"
        '
        'DescText
        '
        Me.DescText.Location = New System.Drawing.Point(8, 325)
        Me.DescText.Multiline = True
        Me.DescText.Name = "DescText"
        Me.DescText.ReadOnly = True
        Me.DescText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DescText.Size = New System.Drawing.Size(404, 230)
        Me.DescText.TabIndex = 1
        '
        'btnProgramRAMImage
        '
        Me.btnProgramRAMImage.Location = New System.Drawing.Point(8, 561)
        Me.btnProgramRAMImage.Name = "btnProgramRAMImage"
        Me.btnProgramRAMImage.Size = New System.Drawing.Size(150, 23)
        Me.btnProgramRAMImage.TabIndex = 2
        Me.btnProgramRAMImage.Text = "Program RAM image"
        Me.btnProgramRAMImage.UseVisualStyleBackColor = True
        '
        'btnProgramSPIImage
        '
        Me.btnProgramSPIImage.Location = New System.Drawing.Point(164, 561)
        Me.btnProgramSPIImage.Name = "btnProgramSPIImage"
        Me.btnProgramSPIImage.Size = New System.Drawing.Size(150, 23)
        Me.btnProgramSPIImage.TabIndex = 3
        Me.btnProgramSPIImage.Text = "Program SPI image"
        Me.btnProgramSPIImage.UseVisualStyleBackColor = True
        '
        'lblBootProgress
        '
        Me.lblBootProgress.AutoSize = True
        Me.lblBootProgress.Location = New System.Drawing.Point(8, 593)
        Me.lblBootProgress.Name = "lblBootProgress"
        Me.lblBootProgress.Size = New System.Drawing.Size(2, 13)
        Me.lblBootProgress.TabIndex = 4
        Me.lblBootProgress.Text = ""
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.txtProgramming)
        Me.GroupBox13.Controls.Add(Me.cbx4K2USB3)
        Me.GroupBox13.Controls.Add(Me.txt4K2USB3Bin)
        Me.GroupBox13.Controls.Add(Me.btn4K2USB3BinBrowse)
        Me.GroupBox13.Controls.Add(Me.cbxDVIUSB)
        Me.GroupBox13.Controls.Add(Me.txtDVIUSBBin)
        Me.GroupBox13.Controls.Add(Me.btnDVIUSBBinBrowse)
        Me.GroupBox13.Controls.Add(Me.cbxVGA2USB3)
        Me.GroupBox13.Controls.Add(Me.txtVGA2USB3Bin)
        Me.GroupBox13.Controls.Add(Me.btnVGA2USB3BinBrowse)
        Me.GroupBox13.Controls.Add(Me.cbxSDI2USB3)
        Me.GroupBox13.Controls.Add(Me.txtSDI2USB3Bin)
        Me.GroupBox13.Controls.Add(Me.btnSDI2USB3BinBrowse)
        Me.GroupBox13.Controls.Add(Me.cbxSHARE1)
        Me.GroupBox13.Controls.Add(Me.txtShare1Bin)
        Me.GroupBox13.Controls.Add(Me.btnShare1BinBrowse)
        Me.GroupBox13.Controls.Add(Me.cbxSHARE2)
        Me.GroupBox13.Controls.Add(Me.txtShare2Bin)
        Me.GroupBox13.Controls.Add(Me.btnShare2BinBrowse)
        Me.GroupBox13.Controls.Add(Me.cbxSHARE2U)
        Me.GroupBox13.Controls.Add(Me.txtShare2UBin)
        Me.GroupBox13.Controls.Add(Me.btnShare2UBinBrowse)
        Me.GroupBox13.Controls.Add(Me.cbxCAM300)
        Me.GroupBox13.Controls.Add(Me.txtCAM300Bin)
        Me.GroupBox13.Controls.Add(Me.btnCAM300BinBrowse)
        Me.GroupBox13.Controls.Add(Me.btnBootProgram)
        Me.GroupBox13.Location = New System.Drawing.Point(432, 6)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(644, 270)
        Me.GroupBox13.TabIndex = 1
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Flash entire device"
        '
        'txtProgramming
        '
        Me.txtProgramming.Location = New System.Drawing.Point(150, 90)
        Me.txtProgramming.Multiline = True
        Me.txtProgramming.Name = "txtProgramming"
        Me.txtProgramming.ReadOnly = True
        Me.txtProgramming.Size = New System.Drawing.Size(340, 60)
        Me.txtProgramming.TabIndex = 0
        Me.txtProgramming.Text = "Programming, please wait..."
        Me.txtProgramming.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.txtProgramming.Visible = False
        '
        'cbx4K2USB3
        '
        Me.cbx4K2USB3.AutoSize = True
        Me.cbx4K2USB3.Location = New System.Drawing.Point(10, 24)
        Me.cbx4K2USB3.Name = "cbx4K2USB3"
        Me.cbx4K2USB3.Size = New System.Drawing.Size(65, 17)
        Me.cbx4K2USB3.TabIndex = 1
        Me.cbx4K2USB3.Text = "4K2USB3"
        Me.cbx4K2USB3.UseVisualStyleBackColor = True
        '
        'txt4K2USB3Bin
        '
        Me.txt4K2USB3Bin.Location = New System.Drawing.Point(104, 22)
        Me.txt4K2USB3Bin.Name = "txt4K2USB3Bin"
        Me.txt4K2USB3Bin.ReadOnly = True
        Me.txt4K2USB3Bin.Size = New System.Drawing.Size(490, 20)
        Me.txt4K2USB3Bin.TabIndex = 2
        '
        'btn4K2USB3BinBrowse
        '
        Me.btn4K2USB3BinBrowse.Location = New System.Drawing.Point(600, 21)
        Me.btn4K2USB3BinBrowse.Name = "btn4K2USB3BinBrowse"
        Me.btn4K2USB3BinBrowse.Size = New System.Drawing.Size(36, 23)
        Me.btn4K2USB3BinBrowse.TabIndex = 3
        Me.btn4K2USB3BinBrowse.Text = "..."
        Me.btn4K2USB3BinBrowse.UseVisualStyleBackColor = True
        '
        'cbxDVIUSB
        '
        Me.cbxDVIUSB.AutoSize = True
        Me.cbxDVIUSB.Location = New System.Drawing.Point(10, 50)
        Me.cbxDVIUSB.Name = "cbxDVIUSB"
        Me.cbxDVIUSB.Size = New System.Drawing.Size(59, 17)
        Me.cbxDVIUSB.TabIndex = 4
        Me.cbxDVIUSB.Text = "DVIUSB"
        Me.cbxDVIUSB.UseVisualStyleBackColor = True
        '
        'txtDVIUSBBin
        '
        Me.txtDVIUSBBin.Location = New System.Drawing.Point(104, 48)
        Me.txtDVIUSBBin.Name = "txtDVIUSBBin"
        Me.txtDVIUSBBin.ReadOnly = True
        Me.txtDVIUSBBin.Size = New System.Drawing.Size(490, 20)
        Me.txtDVIUSBBin.TabIndex = 5
        '
        'btnDVIUSBBinBrowse
        '
        Me.btnDVIUSBBinBrowse.Location = New System.Drawing.Point(600, 47)
        Me.btnDVIUSBBinBrowse.Name = "btnDVIUSBBinBrowse"
        Me.btnDVIUSBBinBrowse.Size = New System.Drawing.Size(36, 23)
        Me.btnDVIUSBBinBrowse.TabIndex = 6
        Me.btnDVIUSBBinBrowse.Text = "..."
        Me.btnDVIUSBBinBrowse.UseVisualStyleBackColor = True
        '
        'cbxVGA2USB3
        '
        Me.cbxVGA2USB3.AutoSize = True
        Me.cbxVGA2USB3.Location = New System.Drawing.Point(10, 76)
        Me.cbxVGA2USB3.Name = "cbxVGA2USB3"
        Me.cbxVGA2USB3.Size = New System.Drawing.Size(72, 17)
        Me.cbxVGA2USB3.TabIndex = 7
        Me.cbxVGA2USB3.Text = "VGA2USB3"
        Me.cbxVGA2USB3.UseVisualStyleBackColor = True
        '
        'txtVGA2USB3Bin
        '
        Me.txtVGA2USB3Bin.Location = New System.Drawing.Point(104, 74)
        Me.txtVGA2USB3Bin.Name = "txtVGA2USB3Bin"
        Me.txtVGA2USB3Bin.ReadOnly = True
        Me.txtVGA2USB3Bin.Size = New System.Drawing.Size(490, 20)
        Me.txtVGA2USB3Bin.TabIndex = 8
        '
        'btnVGA2USB3BinBrowse
        '
        Me.btnVGA2USB3BinBrowse.Location = New System.Drawing.Point(600, 73)
        Me.btnVGA2USB3BinBrowse.Name = "btnVGA2USB3BinBrowse"
        Me.btnVGA2USB3BinBrowse.Size = New System.Drawing.Size(36, 23)
        Me.btnVGA2USB3BinBrowse.TabIndex = 9
        Me.btnVGA2USB3BinBrowse.Text = "..."
        Me.btnVGA2USB3BinBrowse.UseVisualStyleBackColor = True
        '
        'cbxSDI2USB3
        '
        Me.cbxSDI2USB3.AutoSize = True
        Me.cbxSDI2USB3.Location = New System.Drawing.Point(10, 102)
        Me.cbxSDI2USB3.Name = "cbxSDI2USB3"
        Me.cbxSDI2USB3.Size = New System.Drawing.Size(72, 17)
        Me.cbxSDI2USB3.TabIndex = 10
        Me.cbxSDI2USB3.Text = "SDI2USB3"
        Me.cbxSDI2USB3.UseVisualStyleBackColor = True
        '
        'txtSDI2USB3Bin
        '
        Me.txtSDI2USB3Bin.Location = New System.Drawing.Point(104, 100)
        Me.txtSDI2USB3Bin.Name = "txtSDI2USB3Bin"
        Me.txtSDI2USB3Bin.ReadOnly = True
        Me.txtSDI2USB3Bin.Size = New System.Drawing.Size(490, 20)
        Me.txtSDI2USB3Bin.TabIndex = 11
        '
        'btnSDI2USB3BinBrowse
        '
        Me.btnSDI2USB3BinBrowse.Location = New System.Drawing.Point(600, 99)
        Me.btnSDI2USB3BinBrowse.Name = "btnSDI2USB3BinBrowse"
        Me.btnSDI2USB3BinBrowse.Size = New System.Drawing.Size(36, 23)
        Me.btnSDI2USB3BinBrowse.TabIndex = 12
        Me.btnSDI2USB3BinBrowse.Text = "..."
        Me.btnSDI2USB3BinBrowse.UseVisualStyleBackColor = True
        '
        'cbxSHARE1
        '
        Me.cbxSHARE1.AutoSize = True
        Me.cbxSHARE1.Location = New System.Drawing.Point(10, 128)
        Me.cbxSHARE1.Name = "cbxSHARE1"
        Me.cbxSHARE1.Size = New System.Drawing.Size(59, 17)
        Me.cbxSHARE1.TabIndex = 13
        Me.cbxSHARE1.Text = "SHARE1"
        Me.cbxSHARE1.UseVisualStyleBackColor = True
        '
        'txtShare1Bin
        '
        Me.txtShare1Bin.Location = New System.Drawing.Point(104, 126)
        Me.txtShare1Bin.Name = "txtShare1Bin"
        Me.txtShare1Bin.ReadOnly = True
        Me.txtShare1Bin.Size = New System.Drawing.Size(490, 20)
        Me.txtShare1Bin.TabIndex = 14
        '
        'btnShare1BinBrowse
        '
        Me.btnShare1BinBrowse.Location = New System.Drawing.Point(600, 125)
        Me.btnShare1BinBrowse.Name = "btnShare1BinBrowse"
        Me.btnShare1BinBrowse.Size = New System.Drawing.Size(36, 23)
        Me.btnShare1BinBrowse.TabIndex = 15
        Me.btnShare1BinBrowse.Text = "..."
        Me.btnShare1BinBrowse.UseVisualStyleBackColor = True
        '
        'cbxSHARE2
        '
        Me.cbxSHARE2.AutoSize = True
        Me.cbxSHARE2.Location = New System.Drawing.Point(10, 154)
        Me.cbxSHARE2.Name = "cbxSHARE2"
        Me.cbxSHARE2.Size = New System.Drawing.Size(59, 17)
        Me.cbxSHARE2.TabIndex = 16
        Me.cbxSHARE2.Text = "SHARE2"
        Me.cbxSHARE2.UseVisualStyleBackColor = True
        '
        'txtShare2Bin
        '
        Me.txtShare2Bin.Location = New System.Drawing.Point(104, 152)
        Me.txtShare2Bin.Name = "txtShare2Bin"
        Me.txtShare2Bin.ReadOnly = True
        Me.txtShare2Bin.Size = New System.Drawing.Size(490, 20)
        Me.txtShare2Bin.TabIndex = 17
        '
        'btnShare2BinBrowse
        '
        Me.btnShare2BinBrowse.Location = New System.Drawing.Point(600, 151)
        Me.btnShare2BinBrowse.Name = "btnShare2BinBrowse"
        Me.btnShare2BinBrowse.Size = New System.Drawing.Size(36, 23)
        Me.btnShare2BinBrowse.TabIndex = 18
        Me.btnShare2BinBrowse.Text = "..."
        Me.btnShare2BinBrowse.UseVisualStyleBackColor = True
        '
        'cbxSHARE2U
        '
        Me.cbxSHARE2U.AutoSize = True
        Me.cbxSHARE2U.Location = New System.Drawing.Point(10, 180)
        Me.cbxSHARE2U.Name = "cbxSHARE2U"
        Me.cbxSHARE2U.Size = New System.Drawing.Size(65, 17)
        Me.cbxSHARE2U.TabIndex = 19
        Me.cbxSHARE2U.Text = "SHARE2U"
        Me.cbxSHARE2U.UseVisualStyleBackColor = True
        '
        'txtShare2UBin
        '
        Me.txtShare2UBin.Location = New System.Drawing.Point(104, 178)
        Me.txtShare2UBin.Name = "txtShare2UBin"
        Me.txtShare2UBin.ReadOnly = True
        Me.txtShare2UBin.Size = New System.Drawing.Size(490, 20)
        Me.txtShare2UBin.TabIndex = 20
        '
        'btnShare2UBinBrowse
        '
        Me.btnShare2UBinBrowse.Location = New System.Drawing.Point(600, 177)
        Me.btnShare2UBinBrowse.Name = "btnShare2UBinBrowse"
        Me.btnShare2UBinBrowse.Size = New System.Drawing.Size(36, 23)
        Me.btnShare2UBinBrowse.TabIndex = 20
        Me.btnShare2UBinBrowse.Text = "..."
        Me.btnShare2UBinBrowse.UseVisualStyleBackColor = True
        '
        'cbxCAM300
        '
        Me.cbxCAM300.AutoSize = True
        Me.cbxCAM300.Location = New System.Drawing.Point(10, 206)
        Me.cbxCAM300.Name = "cbxCAM300"
        Me.cbxCAM300.Size = New System.Drawing.Size(59, 17)
        Me.cbxCAM300.TabIndex = 21
        Me.cbxCAM300.Text = "CAM300"
        Me.cbxCAM300.UseVisualStyleBackColor = True
        '
        'txtCAM300Bin
        '
        Me.txtCAM300Bin.Location = New System.Drawing.Point(104, 204)
        Me.txtCAM300Bin.Name = "txtCAM300Bin"
        Me.txtCAM300Bin.ReadOnly = True
        Me.txtCAM300Bin.Size = New System.Drawing.Size(490, 20)
        Me.txtCAM300Bin.TabIndex = 22
        '
        'btnCAM300BinBrowse
        '
        Me.btnCAM300BinBrowse.Location = New System.Drawing.Point(600, 203)
        Me.btnCAM300BinBrowse.Name = "btnCAM300BinBrowse"
        Me.btnCAM300BinBrowse.Size = New System.Drawing.Size(36, 23)
        Me.btnCAM300BinBrowse.TabIndex = 23
        Me.btnCAM300BinBrowse.Text = "..."
        Me.btnCAM300BinBrowse.UseVisualStyleBackColor = True
        '
        'btnBootProgram
        '
        Me.btnBootProgram.Location = New System.Drawing.Point(104, 232)
        Me.btnBootProgram.Name = "btnBootProgram"
        Me.btnBootProgram.Size = New System.Drawing.Size(150, 23)
        Me.btnBootProgram.TabIndex = 24
        Me.btnBootProgram.Text = "Program entire flash"
        Me.btnBootProgram.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.gbxMixer)
        Me.TabPage6.Controls.Add(Me.Label95)
        Me.TabPage6.Controls.Add(Me.lblUart0)
        Me.TabPage6.Controls.Add(Me.lblUart1)
        Me.TabPage6.Controls.Add(Me.lblUart2)
        Me.TabPage6.Controls.Add(Me.lblUart3)
        Me.TabPage6.Controls.Add(Me.lblUart4)
        Me.TabPage6.Controls.Add(Me.lblUart5)
        Me.TabPage6.Controls.Add(Me.lblUart6)
        Me.TabPage6.Controls.Add(Me.lblUart7)
        Me.TabPage6.Controls.Add(Me.lblUart8)
        Me.TabPage6.Controls.Add(Me.lblUart9)
        Me.TabPage6.Controls.Add(Me.lblUart10)
        Me.TabPage6.Controls.Add(Me.lblUart11)
        Me.TabPage6.Controls.Add(Me.lblUart12)
        Me.TabPage6.Controls.Add(Me.lblUart13)
        Me.TabPage6.Controls.Add(Me.lblUart14)
        Me.TabPage6.Controls.Add(Me.lblUart15)
        Me.TabPage6.Controls.Add(Me.GroupBox21)
        Me.TabPage6.Controls.Add(Me.GroupBox23)
        Me.TabPage6.Controls.Add(Me.gbxFlashModule)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(1082, 634)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Share"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'gbxMixer
        '
        Me.gbxMixer.Controls.Add(Me.btnSingle1)
        Me.gbxMixer.Controls.Add(Me.btnSingle2)
        Me.gbxMixer.Controls.Add(Me.btnSideBySide)
        Me.gbxMixer.Controls.Add(Me.btnBigAndSmall)
        Me.gbxMixer.Controls.Add(Me.btnPipTL)
        Me.gbxMixer.Controls.Add(Me.btnPipTR)
        Me.gbxMixer.Controls.Add(Me.btnPipBL)
        Me.gbxMixer.Controls.Add(Me.btnPipBR)
        Me.gbxMixer.Controls.Add(Me.btnPipCustom)
        Me.gbxMixer.Controls.Add(Me.btnSwap)
        Me.gbxMixer.Controls.Add(Me.btnSaveConfig)
        Me.gbxMixer.Controls.Add(Me.btnEraseConfig)
        Me.gbxMixer.Controls.Add(Me.lblPip0)
        Me.gbxMixer.Controls.Add(Me.lbxTopPip0)
        Me.gbxMixer.Controls.Add(Me.Label64)
        Me.gbxMixer.Controls.Add(Me.lbyTopPip0)
        Me.gbxMixer.Controls.Add(Me.Label68)
        Me.gbxMixer.Controls.Add(Me.lbxBotPip0)
        Me.gbxMixer.Controls.Add(Me.Label72)
        Me.gbxMixer.Controls.Add(Me.lbyBotPip0)
        Me.gbxMixer.Controls.Add(Me.Label80)
        Me.gbxMixer.Controls.Add(Me.lbxTopPip1)
        Me.gbxMixer.Controls.Add(Me.Label78)
        Me.gbxMixer.Controls.Add(Me.lbyTopPip1)
        Me.gbxMixer.Controls.Add(Me.Label74)
        Me.gbxMixer.Controls.Add(Me.lbxBotPip1)
        Me.gbxMixer.Controls.Add(Me.Label66)
        Me.gbxMixer.Controls.Add(Me.lbyBotPip1)
        Me.gbxMixer.Location = New System.Drawing.Point(6, 6)
        Me.gbxMixer.Name = "gbxMixer"
        Me.gbxMixer.Size = New System.Drawing.Size(530, 218)
        Me.gbxMixer.TabIndex = 0
        Me.gbxMixer.TabStop = False
        Me.gbxMixer.Text = "Video mixer"
        '
        'btnSingle1
        '
        Me.btnSingle1.Location = New System.Drawing.Point(8, 19)
        Me.btnSingle1.Name = "btnSingle1"
        Me.btnSingle1.Size = New System.Drawing.Size(124, 23)
        Me.btnSingle1.TabIndex = 0
        Me.btnSingle1.Text = "Single 1"
        Me.btnSingle1.UseVisualStyleBackColor = True
        '
        'btnSingle2
        '
        Me.btnSingle2.Location = New System.Drawing.Point(138, 19)
        Me.btnSingle2.Name = "btnSingle2"
        Me.btnSingle2.Size = New System.Drawing.Size(124, 23)
        Me.btnSingle2.TabIndex = 1
        Me.btnSingle2.Text = "Single 2"
        Me.btnSingle2.UseVisualStyleBackColor = True
        '
        'btnSideBySide
        '
        Me.btnSideBySide.Location = New System.Drawing.Point(268, 19)
        Me.btnSideBySide.Name = "btnSideBySide"
        Me.btnSideBySide.Size = New System.Drawing.Size(124, 23)
        Me.btnSideBySide.TabIndex = 2
        Me.btnSideBySide.Text = "Side by side"
        Me.btnSideBySide.UseVisualStyleBackColor = True
        '
        'btnBigAndSmall
        '
        Me.btnBigAndSmall.Location = New System.Drawing.Point(398, 19)
        Me.btnBigAndSmall.Name = "btnBigAndSmall"
        Me.btnBigAndSmall.Size = New System.Drawing.Size(124, 23)
        Me.btnBigAndSmall.TabIndex = 3
        Me.btnBigAndSmall.Text = "Big and small"
        Me.btnBigAndSmall.UseVisualStyleBackColor = True
        '
        'btnPipTL
        '
        Me.btnPipTL.Location = New System.Drawing.Point(8, 48)
        Me.btnPipTL.Name = "btnPipTL"
        Me.btnPipTL.Size = New System.Drawing.Size(124, 23)
        Me.btnPipTL.TabIndex = 4
        Me.btnPipTL.Text = "PIP top-left"
        Me.btnPipTL.UseVisualStyleBackColor = True
        '
        'btnPipTR
        '
        Me.btnPipTR.Location = New System.Drawing.Point(138, 48)
        Me.btnPipTR.Name = "btnPipTR"
        Me.btnPipTR.Size = New System.Drawing.Size(124, 23)
        Me.btnPipTR.TabIndex = 5
        Me.btnPipTR.Text = "PIP top-right"
        Me.btnPipTR.UseVisualStyleBackColor = True
        '
        'btnPipBL
        '
        Me.btnPipBL.Location = New System.Drawing.Point(268, 48)
        Me.btnPipBL.Name = "btnPipBL"
        Me.btnPipBL.Size = New System.Drawing.Size(124, 23)
        Me.btnPipBL.TabIndex = 6
        Me.btnPipBL.Text = "PIP bottom-left"
        Me.btnPipBL.UseVisualStyleBackColor = True
        '
        'btnPipBR
        '
        Me.btnPipBR.Location = New System.Drawing.Point(398, 48)
        Me.btnPipBR.Name = "btnPipBR"
        Me.btnPipBR.Size = New System.Drawing.Size(124, 23)
        Me.btnPipBR.TabIndex = 7
        Me.btnPipBR.Text = "PIP bottom-right"
        Me.btnPipBR.UseVisualStyleBackColor = True
        '
        'btnPipCustom
        '
        Me.btnPipCustom.Location = New System.Drawing.Point(8, 77)
        Me.btnPipCustom.Name = "btnPipCustom"
        Me.btnPipCustom.Size = New System.Drawing.Size(124, 23)
        Me.btnPipCustom.TabIndex = 8
        Me.btnPipCustom.Text = "PIP custom"
        Me.btnPipCustom.UseVisualStyleBackColor = True
        '
        'btnSwap
        '
        Me.btnSwap.Location = New System.Drawing.Point(138, 77)
        Me.btnSwap.Name = "btnSwap"
        Me.btnSwap.Size = New System.Drawing.Size(124, 23)
        Me.btnSwap.TabIndex = 9
        Me.btnSwap.Text = "Swap"
        Me.btnSwap.UseVisualStyleBackColor = True
        '
        'btnSaveConfig
        '
        Me.btnSaveConfig.Location = New System.Drawing.Point(268, 77)
        Me.btnSaveConfig.Name = "btnSaveConfig"
        Me.btnSaveConfig.Size = New System.Drawing.Size(124, 23)
        Me.btnSaveConfig.TabIndex = 10
        Me.btnSaveConfig.Text = "Save config"
        Me.btnSaveConfig.UseVisualStyleBackColor = True
        '
        'btnEraseConfig
        '
        Me.btnEraseConfig.Location = New System.Drawing.Point(398, 77)
        Me.btnEraseConfig.Name = "btnEraseConfig"
        Me.btnEraseConfig.Size = New System.Drawing.Size(124, 23)
        Me.btnEraseConfig.TabIndex = 11
        Me.btnEraseConfig.Text = "Erase config"
        Me.btnEraseConfig.UseVisualStyleBackColor = True
        '
        'lblPip0
        '
        Me.lblPip0.AutoSize = True
        Me.lblPip0.Location = New System.Drawing.Point(10, 116)
        Me.lblPip0.Name = "lblPip0"
        Me.lblPip0.Size = New System.Drawing.Size(70, 13)
        Me.lblPip0.TabIndex = 12
        Me.lblPip0.Text = "PIP0 X top:"
        '
        'lbxTopPip0
        '
        Me.lbxTopPip0.AutoSize = True
        Me.lbxTopPip0.Location = New System.Drawing.Point(110, 116)
        Me.lbxTopPip0.Name = "lbxTopPip0"
        Me.lbxTopPip0.Size = New System.Drawing.Size(2, 13)
        Me.lbxTopPip0.TabIndex = 13
        Me.lbxTopPip0.Text = ""
        '
        'Label64
        '
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(10, 138)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(70, 13)
        Me.Label64.TabIndex = 14
        Me.Label64.Text = "PIP0 Y top:"
        '
        'lbyTopPip0
        '
        Me.lbyTopPip0.AutoSize = True
        Me.lbyTopPip0.Location = New System.Drawing.Point(110, 138)
        Me.lbyTopPip0.Name = "lbyTopPip0"
        Me.lbyTopPip0.Size = New System.Drawing.Size(2, 13)
        Me.lbyTopPip0.TabIndex = 15
        Me.lbyTopPip0.Text = ""
        '
        'Label68
        '
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(10, 160)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(89, 13)
        Me.Label68.TabIndex = 16
        Me.Label68.Text = "PIP0 X bottom:"
        '
        'lbxBotPip0
        '
        Me.lbxBotPip0.AutoSize = True
        Me.lbxBotPip0.Location = New System.Drawing.Point(110, 160)
        Me.lbxBotPip0.Name = "lbxBotPip0"
        Me.lbxBotPip0.Size = New System.Drawing.Size(2, 13)
        Me.lbxBotPip0.TabIndex = 17
        Me.lbxBotPip0.Text = ""
        '
        'Label72
        '
        Me.Label72.AutoSize = True
        Me.Label72.Location = New System.Drawing.Point(10, 182)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(89, 13)
        Me.Label72.TabIndex = 18
        Me.Label72.Text = "PIP0 Y bottom:"
        '
        'lbyBotPip0
        '
        Me.lbyBotPip0.AutoSize = True
        Me.lbyBotPip0.Location = New System.Drawing.Point(110, 182)
        Me.lbyBotPip0.Name = "lbyBotPip0"
        Me.lbyBotPip0.Size = New System.Drawing.Size(2, 13)
        Me.lbyBotPip0.TabIndex = 19
        Me.lbyBotPip0.Text = ""
        '
        'Label80
        '
        Me.Label80.AutoSize = True
        Me.Label80.Location = New System.Drawing.Point(270, 116)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(70, 13)
        Me.Label80.TabIndex = 20
        Me.Label80.Text = "PIP1 X top:"
        '
        'lbxTopPip1
        '
        Me.lbxTopPip1.AutoSize = True
        Me.lbxTopPip1.Location = New System.Drawing.Point(370, 116)
        Me.lbxTopPip1.Name = "lbxTopPip1"
        Me.lbxTopPip1.Size = New System.Drawing.Size(2, 13)
        Me.lbxTopPip1.TabIndex = 21
        Me.lbxTopPip1.Text = ""
        '
        'Label78
        '
        Me.Label78.AutoSize = True
        Me.Label78.Location = New System.Drawing.Point(270, 138)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(70, 13)
        Me.Label78.TabIndex = 22
        Me.Label78.Text = "PIP1 Y top:"
        '
        'lbyTopPip1
        '
        Me.lbyTopPip1.AutoSize = True
        Me.lbyTopPip1.Location = New System.Drawing.Point(370, 138)
        Me.lbyTopPip1.Name = "lbyTopPip1"
        Me.lbyTopPip1.Size = New System.Drawing.Size(2, 13)
        Me.lbyTopPip1.TabIndex = 23
        Me.lbyTopPip1.Text = ""
        '
        'Label74
        '
        Me.Label74.AutoSize = True
        Me.Label74.Location = New System.Drawing.Point(270, 160)
        Me.Label74.Name = "Label74"
        Me.Label74.Size = New System.Drawing.Size(89, 13)
        Me.Label74.TabIndex = 24
        Me.Label74.Text = "PIP1 X bottom:"
        '
        'lbxBotPip1
        '
        Me.lbxBotPip1.AutoSize = True
        Me.lbxBotPip1.Location = New System.Drawing.Point(370, 160)
        Me.lbxBotPip1.Name = "lbxBotPip1"
        Me.lbxBotPip1.Size = New System.Drawing.Size(2, 13)
        Me.lbxBotPip1.TabIndex = 25
        Me.lbxBotPip1.Text = ""
        '
        'Label66
        '
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(270, 182)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(89, 13)
        Me.Label66.TabIndex = 26
        Me.Label66.Text = "PIP1 Y bottom:"
        '
        'lbyBotPip1
        '
        Me.lbyBotPip1.AutoSize = True
        Me.lbyBotPip1.Location = New System.Drawing.Point(370, 182)
        Me.lbyBotPip1.Name = "lbyBotPip1"
        Me.lbyBotPip1.Size = New System.Drawing.Size(2, 13)
        Me.lbyBotPip1.TabIndex = 27
        Me.lbyBotPip1.Text = ""
        '
        'Label95
        '
        Me.Label95.AutoSize = True
        Me.Label95.Location = New System.Drawing.Point(8, 240)
        Me.Label95.Name = "Label95"
        Me.Label95.Size = New System.Drawing.Size(33, 13)
        Me.Label95.TabIndex = 1
        Me.Label95.Text = "UART:"
        '
        'lblUart0
        '
        Me.lblUart0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart0.Location = New System.Drawing.Point(50, 236)
        Me.lblUart0.Name = "lblUart0"
        Me.lblUart0.Size = New System.Drawing.Size(20, 20)
        Me.lblUart0.TabIndex = 2
        Me.lblUart0.Text = ""
        Me.lblUart0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart1
        '
        Me.lblUart1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart1.Location = New System.Drawing.Point(72, 236)
        Me.lblUart1.Name = "lblUart1"
        Me.lblUart1.Size = New System.Drawing.Size(20, 20)
        Me.lblUart1.TabIndex = 3
        Me.lblUart1.Text = ""
        Me.lblUart1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart2
        '
        Me.lblUart2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart2.Location = New System.Drawing.Point(94, 236)
        Me.lblUart2.Name = "lblUart2"
        Me.lblUart2.Size = New System.Drawing.Size(20, 20)
        Me.lblUart2.TabIndex = 4
        Me.lblUart2.Text = ""
        Me.lblUart2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart3
        '
        Me.lblUart3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart3.Location = New System.Drawing.Point(116, 236)
        Me.lblUart3.Name = "lblUart3"
        Me.lblUart3.Size = New System.Drawing.Size(20, 20)
        Me.lblUart3.TabIndex = 5
        Me.lblUart3.Text = ""
        Me.lblUart3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart4
        '
        Me.lblUart4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart4.Location = New System.Drawing.Point(138, 236)
        Me.lblUart4.Name = "lblUart4"
        Me.lblUart4.Size = New System.Drawing.Size(20, 20)
        Me.lblUart4.TabIndex = 6
        Me.lblUart4.Text = ""
        Me.lblUart4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart5
        '
        Me.lblUart5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart5.Location = New System.Drawing.Point(160, 236)
        Me.lblUart5.Name = "lblUart5"
        Me.lblUart5.Size = New System.Drawing.Size(20, 20)
        Me.lblUart5.TabIndex = 7
        Me.lblUart5.Text = ""
        Me.lblUart5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart6
        '
        Me.lblUart6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart6.Location = New System.Drawing.Point(182, 236)
        Me.lblUart6.Name = "lblUart6"
        Me.lblUart6.Size = New System.Drawing.Size(20, 20)
        Me.lblUart6.TabIndex = 8
        Me.lblUart6.Text = ""
        Me.lblUart6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart7
        '
        Me.lblUart7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart7.Location = New System.Drawing.Point(204, 236)
        Me.lblUart7.Name = "lblUart7"
        Me.lblUart7.Size = New System.Drawing.Size(20, 20)
        Me.lblUart7.TabIndex = 9
        Me.lblUart7.Text = ""
        Me.lblUart7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart8
        '
        Me.lblUart8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart8.Location = New System.Drawing.Point(226, 236)
        Me.lblUart8.Name = "lblUart8"
        Me.lblUart8.Size = New System.Drawing.Size(20, 20)
        Me.lblUart8.TabIndex = 10
        Me.lblUart8.Text = ""
        Me.lblUart8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart9
        '
        Me.lblUart9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart9.Location = New System.Drawing.Point(248, 236)
        Me.lblUart9.Name = "lblUart9"
        Me.lblUart9.Size = New System.Drawing.Size(20, 20)
        Me.lblUart9.TabIndex = 11
        Me.lblUart9.Text = ""
        Me.lblUart9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart10
        '
        Me.lblUart10.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart10.Location = New System.Drawing.Point(270, 236)
        Me.lblUart10.Name = "lblUart10"
        Me.lblUart10.Size = New System.Drawing.Size(20, 20)
        Me.lblUart10.TabIndex = 12
        Me.lblUart10.Text = ""
        Me.lblUart10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart11
        '
        Me.lblUart11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart11.Location = New System.Drawing.Point(292, 236)
        Me.lblUart11.Name = "lblUart11"
        Me.lblUart11.Size = New System.Drawing.Size(20, 20)
        Me.lblUart11.TabIndex = 13
        Me.lblUart11.Text = ""
        Me.lblUart11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart12
        '
        Me.lblUart12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart12.Location = New System.Drawing.Point(314, 236)
        Me.lblUart12.Name = "lblUart12"
        Me.lblUart12.Size = New System.Drawing.Size(20, 20)
        Me.lblUart12.TabIndex = 14
        Me.lblUart12.Text = ""
        Me.lblUart12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart13
        '
        Me.lblUart13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart13.Location = New System.Drawing.Point(336, 236)
        Me.lblUart13.Name = "lblUart13"
        Me.lblUart13.Size = New System.Drawing.Size(20, 20)
        Me.lblUart13.TabIndex = 15
        Me.lblUart13.Text = ""
        Me.lblUart13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart14
        '
        Me.lblUart14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart14.Location = New System.Drawing.Point(358, 236)
        Me.lblUart14.Name = "lblUart14"
        Me.lblUart14.Size = New System.Drawing.Size(20, 20)
        Me.lblUart14.TabIndex = 16
        Me.lblUart14.Text = ""
        Me.lblUart14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUart15
        '
        Me.lblUart15.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblUart15.Location = New System.Drawing.Point(380, 236)
        Me.lblUart15.Name = "lblUart15"
        Me.lblUart15.Size = New System.Drawing.Size(20, 20)
        Me.lblUart15.TabIndex = 17
        Me.lblUart15.Text = ""
        Me.lblUart15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox21
        '
        Me.GroupBox21.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox21.Controls.Add(Me.btnSetFactory)
        Me.GroupBox21.Controls.Add(Me.btnEraseFactory)
        Me.GroupBox21.Location = New System.Drawing.Point(542, 6)
        Me.GroupBox21.Name = "GroupBox21"
        Me.GroupBox21.Size = New System.Drawing.Size(300, 176)
        Me.GroupBox21.TabIndex = 18
        Me.GroupBox21.TabStop = False
        Me.GroupBox21.Text = "Factory settings"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label82, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.txtMacId, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label86, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.txtUsbId, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label87, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtPcbRev, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label88, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.txtBomRev, 1, 3)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(8, 19)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(284, 112)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Label82
        '
        Me.Label82.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label82.AutoSize = True
        Me.Label82.Location = New System.Drawing.Point(3, 0)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(83, 13)
        Me.Label82.TabIndex = 0
        Me.Label82.Text = "MAC ID (hex):"
        '
        'txtMacId
        '
        Me.txtMacId.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtMacId.Location = New System.Drawing.Point(3, 0)
        Me.txtMacId.MaxLength = 3
        Me.txtMacId.Name = "txtMacId"
        Me.txtMacId.Size = New System.Drawing.Size(100, 20)
        Me.txtMacId.TabIndex = 1
        '
        'Label86
        '
        Me.Label86.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label86.AutoSize = True
        Me.Label86.Location = New System.Drawing.Point(3, 0)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(45, 13)
        Me.Label86.TabIndex = 2
        Me.Label86.Text = "USB ID:"
        '
        'txtUsbId
        '
        Me.txtUsbId.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtUsbId.Location = New System.Drawing.Point(3, 0)
        Me.txtUsbId.Name = "txtUsbId"
        Me.txtUsbId.Size = New System.Drawing.Size(100, 20)
        Me.txtUsbId.TabIndex = 3
        '
        'Label87
        '
        Me.Label87.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label87.AutoSize = True
        Me.Label87.Location = New System.Drawing.Point(3, 0)
        Me.Label87.Name = "Label87"
        Me.Label87.Size = New System.Drawing.Size(52, 13)
        Me.Label87.TabIndex = 4
        Me.Label87.Text = "PCB rev:"
        '
        'txtPcbRev
        '
        Me.txtPcbRev.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtPcbRev.Location = New System.Drawing.Point(3, 0)
        Me.txtPcbRev.Name = "txtPcbRev"
        Me.txtPcbRev.Size = New System.Drawing.Size(100, 20)
        Me.txtPcbRev.TabIndex = 5
        '
        'Label88
        '
        Me.Label88.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label88.AutoSize = True
        Me.Label88.Location = New System.Drawing.Point(3, 0)
        Me.Label88.Name = "Label88"
        Me.Label88.Size = New System.Drawing.Size(52, 13)
        Me.Label88.TabIndex = 6
        Me.Label88.Text = "BOM rev:"
        '
        'txtBomRev
        '
        Me.txtBomRev.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtBomRev.Location = New System.Drawing.Point(3, 0)
        Me.txtBomRev.Name = "txtBomRev"
        Me.txtBomRev.Size = New System.Drawing.Size(100, 20)
        Me.txtBomRev.TabIndex = 7
        '
        'btnSetFactory
        '
        Me.btnSetFactory.Location = New System.Drawing.Point(8, 140)
        Me.btnSetFactory.Name = "btnSetFactory"
        Me.btnSetFactory.Size = New System.Drawing.Size(100, 23)
        Me.btnSetFactory.TabIndex = 1
        Me.btnSetFactory.Text = "Set factory"
        Me.btnSetFactory.UseVisualStyleBackColor = True
        '
        'btnEraseFactory
        '
        Me.btnEraseFactory.Location = New System.Drawing.Point(114, 140)
        Me.btnEraseFactory.Name = "btnEraseFactory"
        Me.btnEraseFactory.Size = New System.Drawing.Size(100, 23)
        Me.btnEraseFactory.TabIndex = 2
        Me.btnEraseFactory.Text = "Erase factory"
        Me.btnEraseFactory.UseVisualStyleBackColor = True
        '
        'GroupBox23
        '
        Me.GroupBox23.Controls.Add(Me.btnProgramApp)
        Me.GroupBox23.Controls.Add(Me.lblStreamerApp)
        Me.GroupBox23.Controls.Add(Me.pgsAppUpdate)
        Me.GroupBox23.Location = New System.Drawing.Point(542, 188)
        Me.GroupBox23.Name = "GroupBox23"
        Me.GroupBox23.Size = New System.Drawing.Size(300, 72)
        Me.GroupBox23.TabIndex = 19
        Me.GroupBox23.TabStop = False
        Me.GroupBox23.Text = "Streamer application"
        '
        'btnProgramApp
        '
        Me.btnProgramApp.Location = New System.Drawing.Point(8, 19)
        Me.btnProgramApp.Name = "btnProgramApp"
        Me.btnProgramApp.Size = New System.Drawing.Size(100, 23)
        Me.btnProgramApp.TabIndex = 0
        Me.btnProgramApp.Text = "Program app"
        Me.btnProgramApp.UseVisualStyleBackColor = True
        '
        'lblStreamerApp
        '
        Me.lblStreamerApp.AutoSize = True
        Me.lblStreamerApp.Location = New System.Drawing.Point(116, 23)
        Me.lblStreamerApp.Name = "lblStreamerApp"
        Me.lblStreamerApp.Size = New System.Drawing.Size(2, 13)
        Me.lblStreamerApp.TabIndex = 1
        Me.lblStreamerApp.Text = ""
        '
        'pgsAppUpdate
        '
        Me.pgsAppUpdate.Location = New System.Drawing.Point(116, 42)
        Me.pgsAppUpdate.Name = "pgsAppUpdate"
        Me.pgsAppUpdate.Size = New System.Drawing.Size(176, 20)
        Me.pgsAppUpdate.TabIndex = 2
        Me.pgsAppUpdate.Visible = False
        '
        'gbxFlashModule
        '
        Me.gbxFlashModule.Controls.Add(Me.btnFlashModule)
        Me.gbxFlashModule.Controls.Add(Me.lblFlashUpdate)
        Me.gbxFlashModule.Controls.Add(Me.pggFlashUpdate)
        Me.gbxFlashModule.Location = New System.Drawing.Point(542, 266)
        Me.gbxFlashModule.Name = "gbxFlashModule"
        Me.gbxFlashModule.Size = New System.Drawing.Size(300, 72)
        Me.gbxFlashModule.TabIndex = 20
        Me.gbxFlashModule.TabStop = False
        Me.gbxFlashModule.Text = "Flash module"
        '
        'btnFlashModule
        '
        Me.btnFlashModule.Location = New System.Drawing.Point(8, 19)
        Me.btnFlashModule.Name = "btnFlashModule"
        Me.btnFlashModule.Size = New System.Drawing.Size(100, 23)
        Me.btnFlashModule.TabIndex = 0
        Me.btnFlashModule.Text = "Flash module"
        Me.btnFlashModule.UseVisualStyleBackColor = True
        '
        'lblFlashUpdate
        '
        Me.lblFlashUpdate.AutoSize = True
        Me.lblFlashUpdate.Location = New System.Drawing.Point(116, 23)
        Me.lblFlashUpdate.Name = "lblFlashUpdate"
        Me.lblFlashUpdate.Size = New System.Drawing.Size(2, 13)
        Me.lblFlashUpdate.TabIndex = 1
        Me.lblFlashUpdate.Text = ""
        '
        'pggFlashUpdate
        '
        Me.pggFlashUpdate.Location = New System.Drawing.Point(116, 42)
        Me.pggFlashUpdate.Name = "pggFlashUpdate"
        Me.pggFlashUpdate.Size = New System.Drawing.Size(176, 20)
        Me.pggFlashUpdate.TabIndex = 2
        Me.pggFlashUpdate.Visible = False
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.gbxUSBInfo)
        Me.TabPage7.Controls.Add(Me.cbxAutoProgHD)
        Me.TabPage7.Controls.Add(Me.btnCvrtHD)
        Me.TabPage7.Controls.Add(Me.btnCvrt4k)
        Me.TabPage7.Controls.Add(Me.rtbTerminal)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(1082, 634)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "HD2USB3 / USB"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'gbxUSBInfo
        '
        Me.gbxUSBInfo.Controls.Add(Me.lbPHY)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink)
        Me.gbxUSBInfo.Controls.Add(Me.Label7)
        Me.gbxUSBInfo.Controls.Add(Me.lbPhyTrainErrs)
        Me.gbxUSBInfo.Controls.Add(Me.Label8)
        Me.gbxUSBInfo.Controls.Add(Me.lbPhyCrc32Errs)
        Me.gbxUSBInfo.Controls.Add(Me.Label9)
        Me.gbxUSBInfo.Controls.Add(Me.lbPhyCrc16Errs)
        Me.gbxUSBInfo.Controls.Add(Me.Label34)
        Me.gbxUSBInfo.Controls.Add(Me.lbPhyCrc5Errs)
        Me.gbxUSBInfo.Controls.Add(Me.Label35)
        Me.gbxUSBInfo.Controls.Add(Me.lbPhyDispErrs)
        Me.gbxUSBInfo.Controls.Add(Me.Label36)
        Me.gbxUSBInfo.Controls.Add(Me.lbPhyUfwErrs)
        Me.gbxUSBInfo.Controls.Add(Me.Label37)
        Me.gbxUSBInfo.Controls.Add(Me.lbPhyOfwErrs)
        Me.gbxUSBInfo.Controls.Add(Me.Label38)
        Me.gbxUSBInfo.Controls.Add(Me.lbPhyDecErrs)
        Me.gbxUSBInfo.Controls.Add(Me.Label62)
        Me.gbxUSBInfo.Controls.Add(Me.lblTotalPhyErr)
        Me.gbxUSBInfo.Controls.Add(Me.Label39)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink0)
        Me.gbxUSBInfo.Controls.Add(Me.Label40)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink1)
        Me.gbxUSBInfo.Controls.Add(Me.Label41)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink2)
        Me.gbxUSBInfo.Controls.Add(Me.Label42)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink3)
        Me.gbxUSBInfo.Controls.Add(Me.Label43)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink4)
        Me.gbxUSBInfo.Controls.Add(Me.Label44)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink5)
        Me.gbxUSBInfo.Controls.Add(Me.Label45)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink6)
        Me.gbxUSBInfo.Controls.Add(Me.Label46)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink7)
        Me.gbxUSBInfo.Controls.Add(Me.Label47)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink8)
        Me.gbxUSBInfo.Controls.Add(Me.Label48)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink9)
        Me.gbxUSBInfo.Controls.Add(Me.Label49)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink10)
        Me.gbxUSBInfo.Controls.Add(Me.Label50)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink11)
        Me.gbxUSBInfo.Controls.Add(Me.Label51)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink12)
        Me.gbxUSBInfo.Controls.Add(Me.Label52)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink13)
        Me.gbxUSBInfo.Controls.Add(Me.Label53)
        Me.gbxUSBInfo.Controls.Add(Me.lbLink14)
        Me.gbxUSBInfo.Controls.Add(Me.Label70)
        Me.gbxUSBInfo.Controls.Add(Me.lblTotalLinkErr)
        Me.gbxUSBInfo.Location = New System.Drawing.Point(6, 6)
        Me.gbxUSBInfo.Name = "gbxUSBInfo"
        Me.gbxUSBInfo.Size = New System.Drawing.Size(480, 380)
        Me.gbxUSBInfo.TabIndex = 0
        Me.gbxUSBInfo.TabStop = False
        Me.gbxUSBInfo.Text = "USB link errors"
        '
        'lbPHY
        '
        Me.lbPHY.AutoSize = True
        Me.lbPHY.Location = New System.Drawing.Point(8, 20)
        Me.lbPHY.Name = "lbPHY"
        Me.lbPHY.Size = New System.Drawing.Size(64, 13)
        Me.lbPHY.TabIndex = 0
        Me.lbPHY.Text = "PHY errors"
        '
        'lbLink
        '
        Me.lbLink.AutoSize = True
        Me.lbLink.Location = New System.Drawing.Point(240, 20)
        Me.lbLink.Name = "lbLink"
        Me.lbLink.Size = New System.Drawing.Size(70, 13)
        Me.lbLink.TabIndex = 1
        Me.lbLink.Text = "Link errors"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 44)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(101, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Training errors:"
        '
        'lbPhyTrainErrs
        '
        Me.lbPhyTrainErrs.AutoSize = True
        Me.lbPhyTrainErrs.Location = New System.Drawing.Point(128, 44)
        Me.lbPhyTrainErrs.Name = "lbPhyTrainErrs"
        Me.lbPhyTrainErrs.Size = New System.Drawing.Size(8, 13)
        Me.lbPhyTrainErrs.TabIndex = 3
        Me.lbPhyTrainErrs.Text = "0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(83, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "CRC32 errors:"
        '
        'lbPhyCrc32Errs
        '
        Me.lbPhyCrc32Errs.AutoSize = True
        Me.lbPhyCrc32Errs.Location = New System.Drawing.Point(128, 64)
        Me.lbPhyCrc32Errs.Name = "lbPhyCrc32Errs"
        Me.lbPhyCrc32Errs.Size = New System.Drawing.Size(8, 13)
        Me.lbPhyCrc32Errs.TabIndex = 5
        Me.lbPhyCrc32Errs.Text = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 84)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(83, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "CRC16 errors:"
        '
        'lbPhyCrc16Errs
        '
        Me.lbPhyCrc16Errs.AutoSize = True
        Me.lbPhyCrc16Errs.Location = New System.Drawing.Point(128, 84)
        Me.lbPhyCrc16Errs.Name = "lbPhyCrc16Errs"
        Me.lbPhyCrc16Errs.Size = New System.Drawing.Size(8, 13)
        Me.lbPhyCrc16Errs.TabIndex = 7
        Me.lbPhyCrc16Errs.Text = "0"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(8, 104)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(76, 13)
        Me.Label34.TabIndex = 8
        Me.Label34.Text = "CRC5 errors:"
        '
        'lbPhyCrc5Errs
        '
        Me.lbPhyCrc5Errs.AutoSize = True
        Me.lbPhyCrc5Errs.Location = New System.Drawing.Point(128, 104)
        Me.lbPhyCrc5Errs.Name = "lbPhyCrc5Errs"
        Me.lbPhyCrc5Errs.Size = New System.Drawing.Size(8, 13)
        Me.lbPhyCrc5Errs.TabIndex = 9
        Me.lbPhyCrc5Errs.Text = "0"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(8, 124)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(107, 13)
        Me.Label35.TabIndex = 10
        Me.Label35.Text = "Disparity errors:"
        '
        'lbPhyDispErrs
        '
        Me.lbPhyDispErrs.AutoSize = True
        Me.lbPhyDispErrs.Location = New System.Drawing.Point(128, 124)
        Me.lbPhyDispErrs.Name = "lbPhyDispErrs"
        Me.lbPhyDispErrs.Size = New System.Drawing.Size(8, 13)
        Me.lbPhyDispErrs.TabIndex = 11
        Me.lbPhyDispErrs.Text = "0"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(8, 144)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(107, 13)
        Me.Label36.TabIndex = 12
        Me.Label36.Text = "Underflow errors:"
        '
        'lbPhyUfwErrs
        '
        Me.lbPhyUfwErrs.AutoSize = True
        Me.lbPhyUfwErrs.Location = New System.Drawing.Point(128, 144)
        Me.lbPhyUfwErrs.Name = "lbPhyUfwErrs"
        Me.lbPhyUfwErrs.Size = New System.Drawing.Size(8, 13)
        Me.lbPhyUfwErrs.TabIndex = 13
        Me.lbPhyUfwErrs.Text = "0"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(8, 164)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(101, 13)
        Me.Label37.TabIndex = 14
        Me.Label37.Text = "Overflow errors:"
        '
        'lbPhyOfwErrs
        '
        Me.lbPhyOfwErrs.AutoSize = True
        Me.lbPhyOfwErrs.Location = New System.Drawing.Point(128, 164)
        Me.lbPhyOfwErrs.Name = "lbPhyOfwErrs"
        Me.lbPhyOfwErrs.Size = New System.Drawing.Size(8, 13)
        Me.lbPhyOfwErrs.TabIndex = 15
        Me.lbPhyOfwErrs.Text = "0"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(8, 184)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(89, 13)
        Me.Label38.TabIndex = 16
        Me.Label38.Text = "Decode errors:"
        '
        'lbPhyDecErrs
        '
        Me.lbPhyDecErrs.AutoSize = True
        Me.lbPhyDecErrs.Location = New System.Drawing.Point(128, 184)
        Me.lbPhyDecErrs.Name = "lbPhyDecErrs"
        Me.lbPhyDecErrs.Size = New System.Drawing.Size(8, 13)
        Me.lbPhyDecErrs.TabIndex = 17
        Me.lbPhyDecErrs.Text = "0"
        '
        'Label62
        '
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(8, 224)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(107, 13)
        Me.Label62.TabIndex = 18
        Me.Label62.Text = "Total PHY errors:"
        '
        'lblTotalPhyErr
        '
        Me.lblTotalPhyErr.AutoSize = True
        Me.lblTotalPhyErr.Location = New System.Drawing.Point(128, 224)
        Me.lblTotalPhyErr.Name = "lblTotalPhyErr"
        Me.lblTotalPhyErr.Size = New System.Drawing.Size(8, 13)
        Me.lblTotalPhyErr.TabIndex = 19
        Me.lblTotalPhyErr.Text = "0"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(240, 44)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(83, 13)
        Me.Label39.TabIndex = 20
        Me.Label39.Text = "Link error 0:"
        '
        'lbLink0
        '
        Me.lbLink0.AutoSize = True
        Me.lbLink0.Location = New System.Drawing.Point(360, 44)
        Me.lbLink0.Name = "lbLink0"
        Me.lbLink0.Size = New System.Drawing.Size(8, 13)
        Me.lbLink0.TabIndex = 21
        Me.lbLink0.Text = "0"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(240, 64)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(83, 13)
        Me.Label40.TabIndex = 22
        Me.Label40.Text = "Link error 1:"
        '
        'lbLink1
        '
        Me.lbLink1.AutoSize = True
        Me.lbLink1.Location = New System.Drawing.Point(360, 64)
        Me.lbLink1.Name = "lbLink1"
        Me.lbLink1.Size = New System.Drawing.Size(8, 13)
        Me.lbLink1.TabIndex = 23
        Me.lbLink1.Text = "0"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(240, 84)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(83, 13)
        Me.Label41.TabIndex = 24
        Me.Label41.Text = "Link error 2:"
        '
        'lbLink2
        '
        Me.lbLink2.AutoSize = True
        Me.lbLink2.Location = New System.Drawing.Point(360, 84)
        Me.lbLink2.Name = "lbLink2"
        Me.lbLink2.Size = New System.Drawing.Size(8, 13)
        Me.lbLink2.TabIndex = 25
        Me.lbLink2.Text = "0"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(240, 104)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(83, 13)
        Me.Label42.TabIndex = 26
        Me.Label42.Text = "Link error 3:"
        '
        'lbLink3
        '
        Me.lbLink3.AutoSize = True
        Me.lbLink3.Location = New System.Drawing.Point(360, 104)
        Me.lbLink3.Name = "lbLink3"
        Me.lbLink3.Size = New System.Drawing.Size(8, 13)
        Me.lbLink3.TabIndex = 27
        Me.lbLink3.Text = "0"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(240, 124)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(83, 13)
        Me.Label43.TabIndex = 28
        Me.Label43.Text = "Link error 4:"
        '
        'lbLink4
        '
        Me.lbLink4.AutoSize = True
        Me.lbLink4.Location = New System.Drawing.Point(360, 124)
        Me.lbLink4.Name = "lbLink4"
        Me.lbLink4.Size = New System.Drawing.Size(8, 13)
        Me.lbLink4.TabIndex = 29
        Me.lbLink4.Text = "0"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(240, 144)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(83, 13)
        Me.Label44.TabIndex = 30
        Me.Label44.Text = "Link error 5:"
        '
        'lbLink5
        '
        Me.lbLink5.AutoSize = True
        Me.lbLink5.Location = New System.Drawing.Point(360, 144)
        Me.lbLink5.Name = "lbLink5"
        Me.lbLink5.Size = New System.Drawing.Size(8, 13)
        Me.lbLink5.TabIndex = 31
        Me.lbLink5.Text = "0"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(240, 164)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(83, 13)
        Me.Label45.TabIndex = 32
        Me.Label45.Text = "Link error 6:"
        '
        'lbLink6
        '
        Me.lbLink6.AutoSize = True
        Me.lbLink6.Location = New System.Drawing.Point(360, 164)
        Me.lbLink6.Name = "lbLink6"
        Me.lbLink6.Size = New System.Drawing.Size(8, 13)
        Me.lbLink6.TabIndex = 33
        Me.lbLink6.Text = "0"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(240, 184)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(83, 13)
        Me.Label46.TabIndex = 34
        Me.Label46.Text = "Link error 7:"
        '
        'lbLink7
        '
        Me.lbLink7.AutoSize = True
        Me.lbLink7.Location = New System.Drawing.Point(360, 184)
        Me.lbLink7.Name = "lbLink7"
        Me.lbLink7.Size = New System.Drawing.Size(8, 13)
        Me.lbLink7.TabIndex = 35
        Me.lbLink7.Text = "0"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(240, 204)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(83, 13)
        Me.Label47.TabIndex = 36
        Me.Label47.Text = "Link error 8:"
        '
        'lbLink8
        '
        Me.lbLink8.AutoSize = True
        Me.lbLink8.Location = New System.Drawing.Point(360, 204)
        Me.lbLink8.Name = "lbLink8"
        Me.lbLink8.Size = New System.Drawing.Size(8, 13)
        Me.lbLink8.TabIndex = 37
        Me.lbLink8.Text = "0"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(240, 224)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(83, 13)
        Me.Label48.TabIndex = 38
        Me.Label48.Text = "Link error 9:"
        '
        'lbLink9
        '
        Me.lbLink9.AutoSize = True
        Me.lbLink9.Location = New System.Drawing.Point(360, 224)
        Me.lbLink9.Name = "lbLink9"
        Me.lbLink9.Size = New System.Drawing.Size(8, 13)
        Me.lbLink9.TabIndex = 39
        Me.lbLink9.Text = "0"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(240, 244)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(89, 13)
        Me.Label49.TabIndex = 40
        Me.Label49.Text = "Link error 10:"
        '
        'lbLink10
        '
        Me.lbLink10.AutoSize = True
        Me.lbLink10.Location = New System.Drawing.Point(360, 244)
        Me.lbLink10.Name = "lbLink10"
        Me.lbLink10.Size = New System.Drawing.Size(8, 13)
        Me.lbLink10.TabIndex = 41
        Me.lbLink10.Text = "0"
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(240, 264)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(89, 13)
        Me.Label50.TabIndex = 42
        Me.Label50.Text = "Link error 11:"
        '
        'lbLink11
        '
        Me.lbLink11.AutoSize = True
        Me.lbLink11.Location = New System.Drawing.Point(360, 264)
        Me.lbLink11.Name = "lbLink11"
        Me.lbLink11.Size = New System.Drawing.Size(8, 13)
        Me.lbLink11.TabIndex = 43
        Me.lbLink11.Text = "0"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(240, 284)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(89, 13)
        Me.Label51.TabIndex = 44
        Me.Label51.Text = "Link error 12:"
        '
        'lbLink12
        '
        Me.lbLink12.AutoSize = True
        Me.lbLink12.Location = New System.Drawing.Point(360, 284)
        Me.lbLink12.Name = "lbLink12"
        Me.lbLink12.Size = New System.Drawing.Size(8, 13)
        Me.lbLink12.TabIndex = 45
        Me.lbLink12.Text = "0"
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(240, 304)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(89, 13)
        Me.Label52.TabIndex = 46
        Me.Label52.Text = "Link error 13:"
        '
        'lbLink13
        '
        Me.lbLink13.AutoSize = True
        Me.lbLink13.Location = New System.Drawing.Point(360, 304)
        Me.lbLink13.Name = "lbLink13"
        Me.lbLink13.Size = New System.Drawing.Size(8, 13)
        Me.lbLink13.TabIndex = 47
        Me.lbLink13.Text = "0"
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(240, 324)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(89, 13)
        Me.Label53.TabIndex = 48
        Me.Label53.Text = "Link error 14:"
        '
        'lbLink14
        '
        Me.lbLink14.AutoSize = True
        Me.lbLink14.Location = New System.Drawing.Point(360, 324)
        Me.lbLink14.Name = "lbLink14"
        Me.lbLink14.Size = New System.Drawing.Size(8, 13)
        Me.lbLink14.TabIndex = 49
        Me.lbLink14.Text = "0"
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(240, 350)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(114, 13)
        Me.Label70.TabIndex = 50
        Me.Label70.Text = "Total link errors:"
        '
        'lblTotalLinkErr
        '
        Me.lblTotalLinkErr.AutoSize = True
        Me.lblTotalLinkErr.Location = New System.Drawing.Point(360, 350)
        Me.lblTotalLinkErr.Name = "lblTotalLinkErr"
        Me.lblTotalLinkErr.Size = New System.Drawing.Size(8, 13)
        Me.lblTotalLinkErr.TabIndex = 51
        Me.lblTotalLinkErr.Text = "0"
        '
        'cbxAutoProgHD
        '
        Me.cbxAutoProgHD.AutoSize = True
        Me.cbxAutoProgHD.Location = New System.Drawing.Point(494, 10)
        Me.cbxAutoProgHD.Name = "cbxAutoProgHD"
        Me.cbxAutoProgHD.Size = New System.Drawing.Size(146, 17)
        Me.cbxAutoProgHD.TabIndex = 1
        Me.cbxAutoProgHD.Text = "Auto program HD2USB3"
        Me.cbxAutoProgHD.UseVisualStyleBackColor = True
        '
        'btnCvrtHD
        '
        Me.btnCvrtHD.Enabled = False
        Me.btnCvrtHD.Location = New System.Drawing.Point(660, 6)
        Me.btnCvrtHD.Name = "btnCvrtHD"
        Me.btnCvrtHD.Size = New System.Drawing.Size(100, 23)
        Me.btnCvrtHD.TabIndex = 2
        Me.btnCvrtHD.Text = "Convert to HD"
        Me.btnCvrtHD.UseVisualStyleBackColor = True
        '
        'btnCvrt4k
        '
        Me.btnCvrt4k.Enabled = False
        Me.btnCvrt4k.Location = New System.Drawing.Point(766, 6)
        Me.btnCvrt4k.Name = "btnCvrt4k"
        Me.btnCvrt4k.Size = New System.Drawing.Size(100, 23)
        Me.btnCvrt4k.TabIndex = 3
        Me.btnCvrt4k.Text = "Convert to 4K"
        Me.btnCvrt4k.UseVisualStyleBackColor = True
        '
        'rtbTerminal
        '
        Me.rtbTerminal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbTerminal.Location = New System.Drawing.Point(492, 35)
        Me.rtbTerminal.Name = "rtbTerminal"
        Me.rtbTerminal.Size = New System.Drawing.Size(584, 593)
        Me.rtbTerminal.TabIndex = 4
        Me.rtbTerminal.Text = ""
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000
        '
        'Timer3
        '
        Me.Timer3.Interval = 1000
        '
        'Timer4
        '
        Me.Timer4.Interval = 250
        '
        'Label96
        '
        Me.Label96.Name = "Label96"
        '
        'Label97
        '
        Me.Label97.Name = "Label97"
        '
        'Label98
        '
        Me.Label98.Name = "Label98"
        '
        'Label99
        '
        Me.Label99.Name = "Label99"
        '
        'Label100
        '
        Me.Label100.Name = "Label100"
        '
        'Label101
        '
        Me.Label101.Name = "Label101"
        '
        'Label102
        '
        Me.Label102.Name = "Label102"
        '
        'Label103
        '
        Me.Label103.Name = "Label103"
        '
        'Label104
        '
        Me.Label104.Name = "Label104"
        '
        'Label105
        '
        Me.Label105.Name = "Label105"
        '
        'Label106
        '
        Me.Label106.Name = "Label106"
        '
        'lblPhyRate
        '
        Me.lblPhyRate.Name = "lblPhyRate"
        '
        'Button3
        '
        Me.Button3.Name = "Button3"
        '
        'Button5
        '
        Me.Button5.Name = "Button5"
        '
        'Button6
        '
        Me.Button6.Name = "Button6"
        '
        'RadioButton1
        '
        Me.RadioButton1.Name = "RadioButton1"
        '
        'RadioButton2
        '
        Me.RadioButton2.Name = "RadioButton2"
        '
        'RadioButton3
        '
        Me.RadioButton3.Name = "RadioButton3"
        '
        'RadioButton4
        '
        Me.RadioButton4.Name = "RadioButton4"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1090, 660)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FrmMain"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox14.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.GroupBox24.ResumeLayout(False)
        Me.GroupBox24.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        CType(Me.pbxCapture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.pbxCapture2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox18.ResumeLayout(False)
        Me.GroupBox18.PerformLayout()
        Me.GroupBox19.ResumeLayout(False)
        Me.GroupBox19.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox20.ResumeLayout(False)
        Me.GroupBox20.PerformLayout()
        Me.GroupBox22.ResumeLayout(False)
        Me.GroupBox22.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.GroupBox15.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        Me.gbxMixer.ResumeLayout(False)
        Me.gbxMixer.PerformLayout()
        Me.GroupBox21.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.GroupBox23.ResumeLayout(False)
        Me.GroupBox23.PerformLayout()
        Me.gbxFlashModule.ResumeLayout(False)
        Me.gbxFlashModule.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        Me.gbxUSBInfo.ResumeLayout(False)
        Me.gbxUSBInfo.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
