' Gives the form a public send button whose events can be handled.
Partial Friend Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets Handles clauses bind this button's events.
    ''' </summary>
    Public WithEvents btnSend As System.Windows.Forms.Button

End Class
