' Stand-in for the serial device that DataView reads. It reads a text file of samples, one line of
' eight values (channels 1 to 8, 0 to 1024) per sample, and writes each sample as one frame the
' way Form1 reads it (channel n: low byte, high byte; then 255, 255) to the device end of the
' virtual port, one frame every 10 ms, going round the file again at its end.
' Usage: Device.exe SAMPLE_FILE DEVICE_END
Module Device

    Sub Main(ByVal args As String())
        Dim frames As New List(Of Byte())
        For Each sample In System.IO.File.ReadAllLines(args(0)).Where(Function(line) line.Trim() <> "")
            Dim frame As New List(Of Byte)
            For Each value In sample.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                frame.Add(CByte(CInt(value) Mod 256))
                frame.Add(CByte(CInt(value) \ 256))
            Next
            frame.Add(255)
            frame.Add(255)
            frames.Add(frame.ToArray())
        Next

        Using port As New System.IO.FileStream(args(1), System.IO.FileMode.Open, System.IO.FileAccess.Write)
            Do
                For Each frame In frames
                    port.Write(frame, 0, frame.Length)
                    port.Flush()
                    System.Threading.Thread.Sleep(10)
                Next
            Loop
        End Using
    End Sub

End Module
