''' <summary>
''' Hosts a video graph's output in the form's client area. The graph is given the current client
''' size when it is assigned, on every resize and whenever it raises a size request, and it sees
''' each window message before the form handles it. SetVideoSize requests a client size capped to
''' the primary screen.
''' </summary>
Public Class frmVideo

    ''' <summary>
    ''' WithEvents lets graph_OnWindowSizeRequested receive the graph's size requests. Assigning a
    ''' new graph moves that handler to the new graph.
    ''' </summary>
    Private WithEvents graph As USB3Debugger.GENIE1080P.DSVideoGraph
    Private _name As String

    Public Property DSGraph() As USB3Debugger.GENIE1080P.DSVideoGraph
        Get
            Return graph
        End Get
        Set(ByVal Value As USB3Debugger.GENIE1080P.DSVideoGraph)
            graph = Value
            If Not graph Is Nothing Then
                graph.VideoWindowResized(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
            End If
        End Set
    End Property

    Public Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            _name = Value
            Me.Text = _name
        End Set
    End Property


    ''' <summary>
    ''' A close request is cancelled and the form hidden, so it can be shown again; only the
    ''' application's exit and Windows shutdown close it.
    ''' </summary>
    Private Sub frmVideo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason <> CloseReason.ApplicationExitCall AndAlso e.CloseReason <> CloseReason.WindowsShutDown Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub frmVideo_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If Not graph Is Nothing Then
            graph.VideoWindowResized(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
        End If
    End Sub

    Protected Overrides Sub WndProc(ByRef m As Message)
        If Not graph Is Nothing Then
            ' The graph sees each message first, and the base handling still runs afterwards.
            graph.Notify(m)
        End If
        MyBase.WndProc(m)
    End Sub

    Public Sub SetVideoSize(ByVal Width As Long, ByVal Height As Long)
        Dim w As Long = Width
        Dim h As Long = Height
        ' Each dimension is capped on its own. For example, 2560x1440 on a 1920x1080 screen
        ' becomes 1920x1080, and 1280x2000 becomes 1280x1080.
        If Screen.PrimaryScreen.Bounds.Width < Width Then
            w = Screen.PrimaryScreen.Bounds.Width
        End If
        If Screen.PrimaryScreen.Bounds.Height < Height Then
            h = Screen.PrimaryScreen.Bounds.Height
        End If
        ' A size change here raises Resize, which passes the new size to the graph.
        Me.ClientSize = New System.Drawing.Size(CInt(w), CInt(h))
    End Sub

    Private Sub graph_OnWindowSizeRequested(ByVal Sender As Object) Handles graph.OnWindowSizeRequested
        If Not graph Is Nothing Then
            graph.VideoWindowResized(0, 0, Me.ClientSize.Width, Me.ClientSize.Height)
        End If
    End Sub
End Class
