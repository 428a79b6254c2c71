' Stand-in for the SerialPort.DataReceived event source that .NET has on Windows and Mono lacks:
' Mono's SerialPort never raises DataReceived (its internal OnDataReceived has no caller). This
' host loads the built DataView.exe, creates its own Form1, raises SerialPort1's DataReceived
' from a background thread whenever the open port has bytes waiting, and runs the form.
' Usage: EventSource.exe PATH_TO_DataView.exe
Module EventSource

    Sub Main(ByVal args As String())
        Dim program = Assembly.LoadFrom(args(0))
        Dim folder = System.IO.Path.GetDirectoryName(program.Location)

        ' DataView's own dependencies, and the versions its .exe.config redirects to, lie beside it.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender, e)
                Dim file = System.IO.Path.Combine(folder, New AssemblyName(e.Name).Name & ".dll")
                Return If(System.IO.File.Exists(file), Assembly.LoadFrom(file), Nothing)
            End Function

        Dim form = CType(Activator.CreateInstance(program.GetType("DataView.Form1")), System.Windows.Forms.Form)
        Dim port = CType(form.GetType().GetProperty("SerialPort1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), SerialPort)
        Dim raise = GetType(SerialPort).GetMethod("OnDataReceived", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(SerialDataReceivedEventArgs)}, Nothing)
        Dim chars = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {SerialData.Chars}, Nothing)

        Dim watcher As New System.Threading.Thread(
            Sub()
                Do
                    Try
                        If port.IsOpen AndAlso port.BytesToRead > 0 Then raise.Invoke(port, {chars})
                    Catch ex As Exception When Not port.IsOpen
                        ' The form closed the port between the check and the read.
                    End Try
                    System.Threading.Thread.Sleep(5)
                Loop
            End Sub)
        watcher.IsBackground = True
        watcher.Start()

        System.Windows.Forms.Application.Run(form)
    End Sub

End Module
