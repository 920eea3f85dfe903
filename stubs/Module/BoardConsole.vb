' Stand-in for the serial console of the module's i.MX6 board, which the module's UART reaches (HID commands 10/11).
' A plain console, not a shell: it echoes input unless "stty ... -echo" was sent; an empty or unknown line gets the
' prompt; "uname -a" names the board; "dd count=N bs=1 of=NAME" takes the next N raw bytes as the file NAME; "ls NAME"
' lists a received file; "echo TEXT > FILE" stores TEXT as FILE; running the received install_yocto.sh (with its
' install_yocto_emmc.sh) prints what that script prints on the board. Other commands are accepted with the prompt.
' What the board sends waits in the UART receive buffer until it is read. Part of the simulated module.

Namespace ModuleStandIn

    Friend Class BoardConsole

        Private Const Prompt As String = "root@var-som-mx6:~# "
        Private Const Kernel As String = "Linux var-som-mx6 4.9.88-2.0.0 #1 SMP PREEMPT Tue Mar 5 10:12:31 UTC 2019 armv7l GNU/Linux"
        ' Files in the root file system archive on the board's SD card.
        Private Const RootFileSystemFiles As Integer = 44211

        Private ReadOnly _output As New Queue(Of Byte)
        Private ReadOnly _ends As New Queue(Of Long) ' where a line or a prompt ends in the output
        Private _sent As Long
        Private _taken As Long
        Private ReadOnly _recent As New List(Of Byte)
        Private ReadOnly _line As New StringBuilder
        Private ReadOnly _files As New Dictionary(Of String, Byte())
        Private _echo As Boolean = True
        Private _afterCr As Boolean
        Private _receiving As String
        Private _receiveLeft As Long
        Private _received As MemoryStream

        ''' <summary>Bytes from the module's UART to the board.</summary>
        Public Sub Receive(data As Byte(), offset As Integer, count As Integer)
            For i As Integer = offset To offset + count - 1
                Dim b As Byte = data(i)
                If _receiveLeft > 0 Then
                    ' dd reads raw bytes.
                    _received.WriteByte(b)
                    If _echo Then Send(b)
                    _receiveLeft -= 1
                    If _receiveLeft = 0 Then
                        _files(FileName(_receiving)) = _received.ToArray()
                        _afterCr = False
                        SendPrompt()
                    End If
                    Continue For
                End If
                ' CR, LF and CR LF each end a line.
                If b = 10 AndAlso _afterCr Then
                    _afterCr = False
                    Continue For
                End If
                _afterCr = (b = 13)
                Select Case b
                    Case 10, 13
                        If _echo Then Send(vbCrLf)
                        Dim text As String = _line.ToString()
                        _line.Clear()
                        Execute(text)
                    Case 3 ' Ctrl-C drops the line
                        If _echo Then Send("^C" & vbCrLf)
                        _line.Clear()
                        SendPrompt()
                    Case 8, 127
                        If _line.Length > 0 Then
                            _line.Length -= 1
                            If _echo Then Send(vbBack & " " & vbBack)
                        End If
                    Case 9, Is >= 32
                        _line.Append(ChrW(b))
                        If _echo Then Send(b)
                    Case Else ' other control characters (STX, NUL, ...) echo as ^X, as a tty with echoctl shows them
                        If _echo Then Send("^" & ChrW(64 + b))
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Takes at most max bytes of what the board sent: the whole lines and prompts that fit, so that a line is not
        ''' cut in two unless it is longer than max; such a line fills up the rest of the read.
        ''' </summary>
        Public Function Read(max As Integer) As Byte()
            Dim count As Long = 0
            While _ends.Count > 0 AndAlso _ends.Peek() - _taken <= max
                count = _ends.Dequeue() - _taken
            End While
            If count = 0 OrElse If(_ends.Count > 0, _ends.Peek(), _sent) - _taken - count > max Then count = Math.Min(max, _output.Count)
            Dim bytes(CInt(count) - 1) As Byte
            For i As Integer = 0 To bytes.Length - 1
                bytes(i) = _output.Dequeue()
            Next
            _taken += count
            Return bytes
        End Function

        ''' <summary>The last (up to 16) bytes the board sent.</summary>
        Public ReadOnly Property Recent As Byte()
            Get
                Return _recent.ToArray()
            End Get
        End Property

        Private Sub Send(b As Byte)
            _output.Enqueue(b)
            _sent += 1
            If b = 10 Then _ends.Enqueue(_sent)
            _recent.Add(b)
            If _recent.Count > 16 Then _recent.RemoveAt(0)
        End Sub

        Private Sub Send(text As String)
            For Each c As Char In text
                Send(CByte(AscW(c) And &HFF))
            Next
        End Sub

        Private Sub SendPrompt()
            Send(Prompt)
            _ends.Enqueue(_sent)
        End Sub

        Private Sub SendLine(text As String)
            Send(text & vbCrLf)
        End Sub

        Private Shared Function FileName(path As String) As String
            Return path.Substring(path.LastIndexOf("/"c) + 1)
        End Function

        Private Sub Execute(line As String)
            Dim words As String() = line.Split(New Char() {" "c, ChrW(9)}, StringSplitOptions.RemoveEmptyEntries)
            If words.Length > 0 Then
                Select Case words(0)
                    Case "uname"
                        SendLine(If(Array.IndexOf(words, "-a") >= 0, Kernel, "Linux"))
                    Case "dd"
                        If StartReceive(words) Then Return
                    Case "ls"
                        List(words)
                    Case "echo"
                        Echo(line)
                    Case "stty"
                        If Array.IndexOf(words, "-echo") >= 0 Then _echo = False
                        If Array.IndexOf(words, "echo") >= 0 Then _echo = True
                    Case Else
                        If words(0).StartsWith("./") Then Run(words)
                End Select
            End If
            SendPrompt()
        End Sub

        ' dd count=N bs=B of=NAME: the next N*B bytes become the file NAME; the prompt comes when they are in.
        Private Function StartReceive(words As String()) As Boolean
            Dim count As Long = -1
            Dim blockSize As Long = 512
            Dim name As String = Nothing
            For Each word As String In words
                If word.StartsWith("count=") Then Long.TryParse(word.Substring(6), count)
                If word.StartsWith("bs=") Then Long.TryParse(word.Substring(3), blockSize)
                If word.StartsWith("of=") Then name = word.Substring(3)
            Next
            If count < 0 OrElse blockSize < 1 OrElse String.IsNullOrEmpty(name) Then Return False
            If count = 0 Then
                _files(FileName(name)) = New Byte() {}
                Return False
            End If
            _receiving = name
            _receiveLeft = count * blockSize
            _received = New MemoryStream
            Return True
        End Function

        Private Sub List(words As String())
            Dim names As New List(Of String)
            For i As Integer = 1 To words.Length - 1
                If Not words(i).StartsWith("-") Then names.Add(words(i))
            Next
            If names.Count = 0 Then
                Dim all As New List(Of String)(_files.Keys)
                all.Sort(StringComparer.Ordinal)
                If all.Count > 0 Then SendLine(String.Join("  ", all))
                Return
            End If
            For Each name As String In names
                If _files.ContainsKey(FileName(name)) Then
                    SendLine(name)
                Else
                    SendLine("ls: " & name & ": No such file or directory")
                End If
            Next
        End Sub

        ' echo TEXT > FILE stores TEXT (and a line feed) as FILE; echo TEXT prints it.
        Private Sub Echo(line As String)
            Dim rest As String = line.Substring(line.IndexOf("echo") + 4)
            Dim redirect As Integer = rest.IndexOf(">"c)
            If redirect < 0 Then
                SendLine(rest.Trim().Trim(""""c))
                Return
            End If
            Dim text As String = rest.Substring(0, redirect).Trim().Trim(""""c)
            Dim target As String = rest.Substring(redirect + 1).TrimStart(">"c).Trim()
            If target.Length > 0 Then _files(FileName(target)) = Encoding.ASCII.GetBytes(text & vbLf)
        End Sub

        ' ./NAME runs a received file. Only the Yocto installer says anything: install_yocto.sh checks its options and
        ' hands over to install_yocto_emmc.sh, which extracts the root file system of the SD card onto the eMMC.
        Private Sub Run(words As String())
            Dim name As String = FileName(words(0))
            If Not _files.ContainsKey(name) Then
                SendLine("-sh: " & words(0) & ": not found")
                Return
            End If
            If name <> "install_yocto.sh" Then Return

            Dim board As String = Nothing, type As String = Nothing, storage As String = Nothing
            For i As Integer = 1 To words.Length - 2
                If words(i) = "-b" Then board = words(i + 1)
                If words(i) = "-t" Then type = words(i + 1)
                If words(i) = "-r" Then storage = words(i + 1)
            Next
            If board Is Nothing OrElse type Is Nothing Then
                SendLine("Usage: " & words(0) & " -b <board> -t <type> -r emmc")
            ElseIf storage <> "emmc" Then
                SendLine("Unsupported root device: " & storage)
            ElseIf Not _files.ContainsKey("install_yocto_emmc.sh") Then
                SendLine("sh: can't open 'install_yocto_emmc.sh': No such file or directory")
            Else
                SendLine("Installing Yocto on /dev/mmcblk2")
                For extracted As Integer = 1000 To RootFileSystemFiles Step 1000
                    SendLine(extracted & " files extracted")
                Next
                SendLine(RootFileSystemFiles & " files extracted")
                SendLine("Yocto installed successfully")
            End If
        End Sub

    End Class

End Namespace
