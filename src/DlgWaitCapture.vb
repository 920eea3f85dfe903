''' <summary>
''' Modal box shown while a recording runs. Stop, Esc, Enter or the close box end the dialog;
''' the caller then stops the recording.
''' </summary>
Public Class DlgWaitCapture

End Class
