Imports System.Threading
Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program once per test run as its startup object does (Application.Run of a new
''' FrmMain on its own UI thread) and answers it as a user would: the password at the login form,
''' the file names of the file dialogs (queued by a test) and the message boxes, whose texts are kept.
''' </summary>
Friend Class App
    Public Shared Form As USB3Debugger.FrmMain
    Public Shared ReadOnly Messages As New List(Of String)
    Public Shared ReadOnly Files As New Queue(Of String)
    Public Shared Password As String = USB3Debugger.FrmMain.SOFT_PW
    Private Shared Context As SynchronizationContext

    Public Shared Function Start() As USB3Debugger.FrmMain
        SyncLock Messages
            If Form Is Nothing Then
                Dim loaded As New ManualResetEvent(False)
                RunProgram(Sub(f)
                               Form = f
                               AddHandler f.Load, Sub() loaded.Set()
                           End Sub)
                Assert.True(loaded.WaitOne(60000), "the main window did not open")
            End If
        End SyncLock
        Return Form
    End Function

    ''' <summary>
    ''' Runs a new FrmMain on its own UI thread as the startup object does. A Load handler added by
    ''' created runs after the form's own frmMain_Load.
    ''' </summary>
    Public Shared Function RunProgram(created As Action(Of USB3Debugger.FrmMain)) As Thread
        Dim ui As New Thread(Sub()
                                 Dim t As New System.Windows.Forms.Timer With {.Interval = 20}
                                 AddHandler t.Tick, AddressOf Answer
                                 t.Start()
                                 Dim f As New USB3Debugger.FrmMain
                                 Context = SynchronizationContext.Current
                                 created(f)
                                 Application.Run(f)
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        Return ui
    End Function

    ''' <summary>Starts the program and connects to the module with the Connect button.</summary>
    Public Shared Function Connected() As USB3Debugger.FrmMain
        Start()
        If Not Ui(Function() Form.lblVendorPRoductID.Text).StartsWith("2997") Then Click(Form.btnConnect)
        Assert.Equal("2997-0F SYRILIA SHARE2", Ui(Function() Form.lblVendorPRoductID.Text))
        Return Form
    End Function

    ' The form's own handle is made anew while it loads, so calls go through its thread's context.
    Public Shared Function Ui(Of T)(f As Func(Of T)) As T
        Dim result As T
        Context.Send(Sub(o) result = f(), Nothing)
        Return result
    End Function

    Public Shared Sub Ui(a As Action)
        Context.Send(Sub(o) a(), Nothing)
    End Sub

    ''' <summary>Brings the control's tab page to the front, as a user does, and clicks it.</summary>
    Public Shared Sub Click(b As Control)
        Ui(Sub()
               Dim p = b.Parent
               While p IsNot Nothing
                   If TypeOf p Is TabPage Then CType(p.Parent, TabControl).SelectedTab = CType(p, TabPage)
                   p = p.Parent
               End While
               Messages.Clear()
               If TypeOf b Is CheckBox Then
                   CType(b, CheckBox).Checked = Not CType(b, CheckBox).Checked
               Else
                   CType(b, Button).PerformClick()
               End If
           End Sub)
    End Sub

    ''' <summary>The log as the user reads it.</summary>
    Public Shared Function Log() As String
        Return Ui(Function() Form.RichTextBox1.Text)
    End Function

    Public Shared Sub ClearLog()
        Ui(Sub() Form.RichTextBox1.Text = "")
    End Sub

    Public Shared Function TempFile(name As String, Optional data As Byte() = Nothing) As String
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), "usb3debugger-tests")
        IO.Directory.CreateDirectory(dir)
        Dim path = IO.Path.Combine(dir, name)
        If IO.File.Exists(path) Then IO.File.Delete(path)
        If data IsNot Nothing Then IO.File.WriteAllBytes(path, data)
        Return path
    End Function

    ' Runs on the UI thread, also inside the program's modal loops and its DoEvents.
    Private Shared Sub Answer(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf f Is USB3Debugger.frmLogin AndAlso f.Visible Then
                Dim login = CType(f, USB3Debugger.frmLogin)
                If Password Is Nothing Then
                    login.btnCancel.PerformClick()
                ElseIf login.GetSerialNumber <> Password Then
                    login.txtPassword.Text = Password
                    login.btnOK.PerformClick()
                End If
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                f.DialogResult = DialogResult.OK
                f.Close()
            ElseIf f.GetType().Name = "DialogForm" AndAlso TypeOf f.AcceptButton Is Button Then
                Dim name = If(Files.Count > 0, Files.Dequeue(), Nothing)
                If name Is Nothing Then
                    f.CancelButton.PerformClick()
                Else
                    Dim box = AllControls(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox))
                    box.Text = name
                    CType(f.AcceptButton, Button).PerformClick()
                End If
            End If
        Next
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function
End Class
