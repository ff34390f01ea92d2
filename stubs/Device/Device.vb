''' <summary>
''' Stand-in for a flow meter on the serial line, for trying the program without one. It reads
''' frames up to CR from its end of the line, looks the command up in a reply table that the person
''' running it writes (one "command=reply" line each), and answers with the frame's own "!NN,"
''' prefix (none for an RS-232 frame). A command missing from the table gets no answer, as a silent
''' meter would. Usage: Device LINE TABLE
''' </summary>
Module Device

    Sub Main(ByVal args() As String)
        Dim replies As New Dictionary(Of String, String)
        For Each entry As String In IO.File.ReadAllLines(args(1))
            Dim eq As Integer = entry.IndexOf("="c)
            If eq > 0 Then replies(entry.Substring(0, eq)) = entry.Substring(eq + 1)
        Next

        ' Buffer size 1: every byte is read and written as it comes.
        Using reader As New IO.FileStream(args(0), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite, 1),
              writer As New IO.FileStream(args(0), IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite, 1)
            Dim frame As New Text.StringBuilder
            Dim b As Integer = reader.ReadByte()
            Do While b >= 0
                If b = 13 Then
                    Answer(frame.ToString(), replies, writer)
                    frame.Clear()
                Else
                    frame.Append(ChrW(b))
                End If
                b = reader.ReadByte()
            Loop
        End Using
    End Sub

    Private Sub Answer(ByVal frame As String, ByVal replies As Dictionary(Of String, String), ByVal writer As IO.Stream)
        Dim prefix As String = ""
        Dim reply As String = Nothing
        If frame.StartsWith("!") AndAlso frame.IndexOf(","c) > 0 Then
            prefix = frame.Substring(0, frame.IndexOf(","c) + 1)
        End If
        If replies.TryGetValue(frame.Substring(prefix.Length), reply) Then
            Dim bytes() As Byte = Text.Encoding.ASCII.GetBytes(prefix & reply & vbCr)
            writer.Write(bytes, 0, bytes.Length)
            writer.Flush()
        End If
    End Sub

End Module
