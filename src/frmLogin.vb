''' <summary>
''' Password prompt shown by frmMain_Load. The form does not check the password itself: FrmMain
''' polls GetSerialNumber and GetCancelEvent and closes the form.
''' </summary>
Public Class frmLogin

    Private _serialNumber As String = ""
    Private _cancelEvent As Boolean = False

    ''' <summary>
    ''' The text last confirmed with OK (Enter works too); "" until then.
    ''' </summary>
    Public ReadOnly Property GetSerialNumber() As String
        Get
            Return _serialNumber
        End Get
    End Property

    ''' <summary>
    ''' True once Cancel (or Esc) was pressed or the form was closed.
    ''' </summary>
    Public ReadOnly Property GetCancelEvent() As Boolean
        Get
            Return _cancelEvent
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        _serialNumber = txtPassword.Text
        ' The box is emptied so a rejected entry can be typed again.
        txtPassword.Clear()
        txtPassword.Focus()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        _cancelEvent = True
    End Sub

    ' The close box counts as Cancel; otherwise FrmMain would go on polling a closed form.
    Private Sub frmLogin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        _cancelEvent = True
    End Sub

End Class
